''' <summary>
''' A settings file in .NET's config form: &lt;configuration&gt;&lt;appSettings&gt; with one
''' &lt;add key="" value=""/&gt; per setting. A file that cannot be read or written throws.
''' </summary>
Public Class MySettings
    Public DocumentName As String

    ''' <summary>
    ''' The value stored under the key, Nothing when there is no entry.
    ''' </summary>
    Public Function MyGet(ByVal key As String) As String
        Dim doc As New XmlDocument
        doc.Load(DocumentName)
        Dim entry As XmlElement = FindEntry(doc, key)
        If entry Is Nothing Then Return Nothing
        Return entry.GetAttribute("value")
    End Function

    Public Function MyPut(ByVal key As String, ByVal value As String) As String
        Return Save_Config_Parameter(key, value, DocumentName)
    End Function

    ''' <summary>
    ''' Stores the value in the file given, adding the entry when it is missing, and returns it.
    ''' </summary>
    Public Function Save_Config_Parameter(ByVal key As String, ByVal value As String, ByVal file As String) As String
        Dim doc As New XmlDocument
        doc.Load(file)
        Dim entry As XmlElement = FindEntry(doc, key)
        If entry Is Nothing Then
            Dim appSettings As XmlNode = doc.SelectSingleNode("/configuration/appSettings")
            If appSettings Is Nothing Then
                appSettings = doc.DocumentElement.AppendChild(doc.CreateElement("appSettings"))
            End If
            entry = CType(appSettings.AppendChild(doc.CreateElement("add")), XmlElement)
            entry.SetAttribute("key", key)
        End If
        entry.SetAttribute("value", value)
        doc.Save(file)
        Return value
    End Function

    Private Shared Function FindEntry(ByVal doc As XmlDocument, ByVal key As String) As XmlElement
        For Each entry As XmlElement In doc.SelectNodes("/configuration/appSettings/add")
            If entry.GetAttribute("key") = key Then Return entry
        Next
        Return Nothing
    End Function
End Class
