' Stand-in for the command bars of Visual Studio .NET 2003 (Microsoft.Office.Core): the toolbars
' the host shows, with only the members the add-in calls and Execute, which a click does.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.Office.Core

    ''' <summary>
    ''' Keeps bars and controls in lists; each one holds its owner so Delete removes it from that
    ''' list.
    ''' </summary>
    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    Public Enum MsoButtonStyle
        msoButtonIcon = 1
    End Enum

    Public Enum MsoBarPosition
        msoBarTop = 1
        msoBarFloating = 4
    End Enum

    Public Class CommandBars
        Implements IEnumerable

        Private ReadOnly list As New List(Of CommandBar)()

        ''' <summary>
        ''' MenuBar and Temporary are ignored, while Office can make the bar the menu bar or discard
        ''' it when the host closes.
        ''' </summary>
        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, _
                            Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            Dim bar As New CommandBar(Me, CStr(Name))
            If Position IsNot Nothing Then bar.Position = CType(Position, MsoBarPosition)
            list.Add(bar)
            Return bar
        End Function

        Friend Sub Remove(ByVal bar As CommandBar)
            list.Remove(bar)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Private ReadOnly owner As CommandBars

        Friend Sub New(ByVal owner As CommandBars, ByVal name As String)
            Me.owner = owner
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Controls As New CommandBarControls()
        Public Property Visible As Boolean
        Public Property Position As MsoBarPosition
        Public Property RowIndex As Integer
        Public Property Top As Integer
        Public Property Left As Integer

        Public Sub Delete()
            owner.Remove(Me)
        End Sub
    End Class

    Public Class CommandBarControls
        Implements IEnumerable

        Private ReadOnly list As New List(Of CommandBarControl)()

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        ' Before is 1-based; past the end the control goes last.
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, _
                            Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            ' Type, Id, Parameter and Temporary are ignored; Office instead creates the kind of
            ' control that Type and Id name.
            Dim control As New CommandBarControl(Me)
            list.Insert(If(Before Is Nothing, list.Count, Math.Min(CInt(Before) - 1, list.Count)), control)
            Return control
        End Function

        Friend Sub Remove(ByVal control As CommandBarControl)
            list.Remove(control)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Private ReadOnly owner As CommandBarControls

        Friend Event Executed()

        Friend Sub New(ByVal owner As CommandBarControls)
            Me.owner = owner
        End Sub

        Public Property Caption As String
        Public Property Enabled As Boolean = True
        Public Property BeginGroup As Boolean
        Public Property Style As MsoButtonStyle
        ' The button's face.
        Public Property Picture As Image

        ' Takes the face from the image on the clipboard.
        Public Sub PasteFace()
            Picture = Clipboard.GetImage()
        End Sub

        Public Sub Delete()
            owner.Remove(Me)
        End Sub

        ' What a click on the button does: a disabled button does nothing.
        Public Sub Execute()
            If Enabled Then RaiseEvent Executed()
        End Sub
    End Class

End Namespace
