Imports Microsoft.Win32
Imports Microsoft.VisualStudio.VCProjectEngine

''' <summary>
''' The integration's environment, as its installer leaves it in the registry: the integration key
''' holds QANetPath, and its QAC and QACPP subkeys hold each installed product's environment
''' (VERSION, QACPATH, QACBIN, QACOUTPATH, ...). A missing subkey is a product that is not
''' installed.
''' </summary>
Public Class PrlEnv
    Private Const IntegrationKey As String = "SOFTWARE\PR:QA\VS .Net 2003 Integration\"

    ''' <summary>
    ''' The integration's folder; it ends with a separator.
    ''' </summary>
    Public Shared ReadOnly Property QANetPath() As String
        Get
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(IntegrationKey)
                Return CStr(key.GetValue("QANetPath"))
            End Using
        End Get
    End Property

    Public Shared ReadOnly Property QACVersion() As String
        Get
            Return QACVar("VERSION")
        End Get
    End Property

    Public Shared ReadOnly Property QACPPVersion() As String
        Get
            Return QACPPVar("VERSION")
        End Get
    End Property

    Public Shared Function QACVar(ByVal name As String) As String
        Return ProductVar("QAC", name)
    End Function

    Public Shared Function QACPPVar(ByVal name As String) As String
        Return ProductVar("QACPP", name)
    End Function

    ''' <summary>
    ''' The product's folder, such as QACPATH; it ends with a separator.
    ''' </summary>
    Public Shared Function getProductPath(ByVal product As String) As String
        Return ProductVar(product, product & "PATH")
    End Function

    ''' <summary>
    ''' Where the product's projects and results go, such as QACOUTPATH.
    ''' </summary>
    Public Shared Function getOutPath(ByVal product As String) As String
        Return ProductVar(product, product & "OUTPATH")
    End Function

    Public Shared Function isProduct(ByVal product As String) As Boolean
        Using key As RegistryKey = ProductKey(product)
            Return key IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' The product's source extensions (its header extensions when hdr is True) from its
    ''' qanet.cfg: with their dot and separated by ';', as the converter's --ext takes them.
    ''' </summary>
    Public Shared Function getSrcFilter(ByVal product As String, ByVal hdr As Boolean) As String
        Dim settings As New MySettings
        settings.DocumentName = QANetPath & product & "\qanet.cfg"
        If hdr Then Return settings.MyGet("TBHdrExt.Text")
        Return settings.MyGet("TBSrcExt.Text")
    End Function

    Public Shared Function extInSrcFilter(ByVal extension As String, ByVal filter As String) As Boolean
        If extension Is Nothing Or filter Is Nothing Then Return False
        For Each entry As String In filter.Split(";"c)
            If String.Compare(entry.Trim(), extension, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The product that checks the selected file, or the active project when item is Nothing, by
    ''' the compiler tool's CompileAs (the file's own over the active configuration's):
    ''' compileAsC is QAC and compileAsCPlusPlus QACPP when that product is installed;
    ''' compileAsDefault is, for a file, the installed product whose source filter holds its
    ''' extension, and for the project the only installed product. With hdr True it is the
    ''' product named for headers when that one is installed. Otherwise Nothing.
    ''' </summary>
    Public Shared Function getProduct(ByVal item As EnvDTE.SelectedItem, ByVal hdr As Boolean) As String
        Try
            If hdr Then
                Dim headers As String = Utills.getProductHeaders()
                If headers <> Nothing AndAlso isProduct(headers) Then Return headers
                Return Nothing
            End If
            Dim configName As String = Utills.getActiveProject().ConfigurationManager.ActiveConfiguration.ConfigurationName
            Dim tool As VCCLCompilerTool = Utills.getActiveVCProject().Configurations.Item(configName).Tools("VCCLCompilerTool")
            Dim extension As String = Nothing
            If item IsNot Nothing Then
                Dim file As VCFile = CType(item.ProjectItem.ContainingProject.Object, VCProject).Files.Item(item.Name)
                extension = file.Extension
                tool = file.FileConfigurations.Item(configName).Tool
            End If
            Select Case tool.CompileAs
                Case compileAsOptions.compileAsC
                    If isProduct("QAC") Then Return "QAC"
                Case compileAsOptions.compileAsCPlusPlus
                    If isProduct("QACPP") Then Return "QACPP"
                Case compileAsOptions.compileAsDefault
                    If item Is Nothing Then
                        If isProduct("QAC") Xor isProduct("QACPP") Then Return If(isProduct("QAC"), "QAC", "QACPP")
                    ElseIf isProduct("QAC") AndAlso extInSrcFilter(extension, getSrcFilter("QAC", False)) Then
                        Return "QAC"
                    ElseIf isProduct("QACPP") AndAlso extInSrcFilter(extension, getSrcFilter("QACPP", False)) Then
                        Return "QACPP"
                    End If
            End Select
        Catch ex As Exception
            WriteLog("getProduct: " & ex.ToString)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the process the product's environment; False when the product is not installed.
    ''' </summary>
    Public Shared Function setPrlEnv(ByVal process As Process, ByVal product As String) As Boolean
        Using key As RegistryKey = ProductKey(product)
            If key Is Nothing Then Return False
            For Each name As String In key.GetValueNames()
                process.StartInfo.EnvironmentVariables(name) = CStr(key.GetValue(name))
            Next
        End Using
        Return True
    End Function

    Private Shared Function ProductKey(ByVal product As String) As RegistryKey
        If product = Nothing Then Return Nothing
        Return Registry.LocalMachine.OpenSubKey(IntegrationKey & product)
    End Function

    Private Shared Function ProductVar(ByVal product As String, ByVal name As String) As String
        Using key As RegistryKey = ProductKey(product)
            If key Is Nothing Then Return Nothing
            Return CStr(key.GetValue(name))
        End Using
    End Function
End Class
