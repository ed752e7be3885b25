' Stand-in for Visual Studio .NET 2003's automation model (EnvDTE), the host program that loads the
' add-in. It holds one solution made from a .vcproj that the project engine stand-in loads, and
' raises the events a user's actions raise in Visual Studio. Only the members the add-in calls are
' here, and the few a host needs to act as the user (select, click, read the panes).
Imports Microsoft.VisualStudio.VCProjectEngine

Namespace EnvDTE

    Public Enum vsTaskPriority
        vsTaskPriorityMedium = 2
        vsTaskPriorityHigh = 3
    End Enum

    Public Enum vsTaskIcon
        vsTaskIconCompile = 1
        vsTaskIconUser = 5
    End Enum

    Public Enum vsSaveChanges
        vsSaveChangesPrompt = 3
    End Enum

    Public Class Constants
        Public Const vsWindowKindOutput As String = "{34E76E81-EE4A-11D0-AE2E-00A0C90FFFC3}"
        Public Const vsWindowKindTaskList As String = "{4A9B7E51-AA16-11D0-A8C5-00A0C921A4D2}"
    End Class

    Public Class AddIn
    End Class

    Public Class DTE
        Public ReadOnly Property Solution As New Solution(Me)
        Public ReadOnly Property StatusBar As New StatusBar()
        Public ReadOnly Property SelectedItems As New SelectedItems(Me)
        Public ReadOnly Property Windows As New ToolWindows()
        Public ReadOnly Property Events As New Events()
        Public ReadOnly Property Commands As New Commands(Me)
        Public ReadOnly Property CommandBars As Object = New Microsoft.Office.Core.CommandBars()
        Public ReadOnly Property Documents As New Documents()
        Public ReadOnly Property ItemOperations As New ItemOperations(Documents)

        ' The projects of the open solution.
        Public ReadOnly Property ActiveSolutionProjects As Object
            Get
                Return If(Solution.IsOpen, New Object() {Solution.Project}, New Object() {})
            End Get
        End Property

        ' Tools, Options: "TextEditor", "C/C++" has the tab and indent sizes (4 by default).
        Public ReadOnly Property Properties(ByVal category As String, ByVal page As String) As Properties
            Get
                ' Category and page are ignored, so any pair gives these two values of 4. In
                ' Visual Studio the values come from the named options page, and an unknown pair
                ' throws. These Properties can also only be enumerated; EnvDTE's Properties can
                ' also be read by name through Item.
                Return New Properties(New [Property]("TabSize", 4), New [Property]("IndentSize", 4))
            End Get
        End Property

        Public Sub ExecuteCommand(ByVal commandName As String, Optional ByVal commandArgs As String = "")
            ' Only "File.SaveAll" has an effect, and commandArgs are ignored. Visual Studio runs
            ' any available command and throws for a name it cannot run, but here every other name
            ' passes silently.
            If commandName = "File.SaveAll" Then Documents.SaveAll()
        End Sub
    End Class

    Public Class StatusBar
        Public Property Text As String = ""
    End Class

    Public Class Commands
        Private ReadOnly dte As DTE

        Friend Sub New(ByVal dte As DTE)
            Me.dte = dte
        End Sub

        Public Sub RemoveCommandBar(ByVal commandBar As Object)
            CType(dte.CommandBars, Microsoft.Office.Core.CommandBars).Remove(CType(commandBar, Microsoft.Office.Core.CommandBar))
        End Sub
    End Class

    Public Class Solution
        Private ReadOnly dte As DTE
        Friend Project As Project

        Friend Sub New(ByVal dte As DTE)
            Me.dte = dte
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return Project IsNot Nothing
            End Get
        End Property

        ' Opens a .vcproj as the solution; the solution node is selected, as after opening.
        Public Sub Open(ByVal fileName As String)
            Project = New Project(CType(New VCProjectEngineObject().LoadProject(fileName), VCProject))
            dte.SelectedItems.SelectSolution()
            dte.Events.SolutionEvents.RaiseOpened()
        End Sub

        ''' <summary>
        ''' saveFirst is ignored here, and nothing is saved before the project is dropped.
        ''' </summary>
        Public Sub Close(Optional ByVal saveFirst As Boolean = False)
            Project = Nothing
            dte.Events.SolutionEvents.RaiseAfterClosing()
        End Sub
    End Class

    Public Class Configuration
        Friend Sub New(ByVal config As VCConfiguration)
            ConfigurationName = config.ConfigurationName
            PlatformName = config.Platform.Name
        End Sub

        Public ReadOnly Property ConfigurationName As String
        Public ReadOnly Property PlatformName As String
    End Class

    ' The first configuration of the project is the active one.
    Public Class ConfigurationManager
        Friend Sub New(ByVal project As VCProject)
            ' The active configuration is always the project's first one, fixed when the project
            ' is opened. In Visual Studio it follows the solution's active configuration and can
            ' change.
            ActiveConfiguration = New Configuration(CType(project.Configurations(1), VCConfiguration))
        End Sub

        Public ReadOnly Property ActiveConfiguration As Configuration
    End Class

    Public Class Project
        Friend Sub New(ByVal vcProject As VCProject)
            [Object] = vcProject
            ConfigurationManager = New ConfigurationManager(vcProject)
            ProjectItems = New ProjectItems(vcProject.Items, Me)
        End Sub

        Public ReadOnly Property [Object] As Object
        Public ReadOnly Property ConfigurationManager As ConfigurationManager
        Public ReadOnly Property ProjectItems As ProjectItems
        ' Nothing in the stand-in is ever left unsaved.
        Public ReadOnly Property Saved As Boolean = True

        Public ReadOnly Property Name As String
            Get
                Return CType([Object], VCProject).Name
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return CType([Object], VCProject).ProjectFile
            End Get
        End Property
    End Class

    Public Class ProjectItems
        Implements IEnumerable

        Private ReadOnly list As New ArrayList()

        Friend Sub New(ByVal items As IVCCollection, ByVal project As Project)
            For Each item As VCProjectItem In items
                list.Add(New ProjectItem(item, project))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    ' A filter or a file; a file has a ConfigurationManager and a filter has none, a filter has
    ' ProjectItems and a file has none.
    Public Class ProjectItem
        Private ReadOnly item As VCProjectItem

        Friend Sub New(ByVal item As VCProjectItem, ByVal project As Project)
            Me.item = item
            ContainingProject = project
            If TypeOf item Is VCFile Then
                ConfigurationManager = project.ConfigurationManager
            Else
                ProjectItems = New ProjectItems(item.Items, project)
            End If
        End Sub

        Public ReadOnly Property ContainingProject As Project
        Public ReadOnly Property ConfigurationManager As ConfigurationManager
        Public ReadOnly Property ProjectItems As ProjectItems

        Public ReadOnly Property Name As String
            Get
                Return item.Name
            End Get
        End Property

        ' A file's full path; a filter gives its name.
        Public ReadOnly Property FileNames(ByVal index As Short) As String
            Get
                ' The index is ignored, so every index gives the same string.
                Return If(TypeOf item Is VCFile, CType(item, VCFile).FullPath, item.Name)
            End Get
        End Property
    End Class

    Public Class SelectedItem
        Friend Sub New(ByVal name As String, ByVal project As Project, ByVal projectItem As ProjectItem)
            Me.Name = name
            Me.Project = project
            Me.ProjectItem = projectItem
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Project As Project
        Public ReadOnly Property ProjectItem As ProjectItem
    End Class

    Public Class SelectedItems
        Implements IEnumerable

        Private ReadOnly dte As DTE
        Private ReadOnly list As New ArrayList()

        Friend Sub New(ByVal dte As DTE)
            Me.dte = dte
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        ' 1-based, as in Visual Studio.
        Public ReadOnly Property Item(ByVal index As Object) As SelectedItem
            Get
                Return CType(list(CInt(index) - 1), SelectedItem)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function

        Friend Sub SelectSolution()
            SetSelection(New SelectedItem(dte.Solution.Project.Name, Nothing, Nothing))
        End Sub

        ' What a click in the Solution Explorer does: "Solution" selects the solution node, the
        ' project's name the project, any other name the filter or file of that name.
        Public Sub SelectByName(ByVal name As String)
            Dim project As Project = dte.Solution.Project
            If name = "Solution" Then
                SelectSolution()
            ElseIf name = project.Name Then
                SetSelection(New SelectedItem(name, project, Nothing))
            Else
                SetSelection(New SelectedItem(name, Nothing, Find(project.ProjectItems, name)))
            End If
        End Sub

        Private Shared Function Find(ByVal items As ProjectItems, ByVal name As String) As ProjectItem
            If items Is Nothing Then Return Nothing
            For Each i As ProjectItem In items
                Dim found As ProjectItem = If(i.Name = name, i, Find(i.ProjectItems, name))
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Private Sub SetSelection(ByVal selected As SelectedItem)
            If selected.Project Is Nothing AndAlso selected.ProjectItem Is Nothing AndAlso selected.Name <> dte.Solution.Project.Name Then
                Throw New ArgumentException("No item is named " & selected.Name)
            End If
            list.Clear()
            list.Add(selected)
            dte.Events.SelectionEvents.RaiseOnChange()
        End Sub
    End Class

    Public Class Document
        Friend Sub New(ByVal window As Window)
            Me.Window = window
        End Sub

        Public Property Saved As Boolean = True
        Public ReadOnly Property Window As Window

        Public ReadOnly Property Selection As TextSelection
            Get
                Return CType(Window.Object, TextWindow).ActivePane.Selection
            End Get
        End Property
    End Class

    Public Class Documents
        Private ReadOnly list As New List(Of Document)()

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Object) As Document
            Get
                ' Only a number is accepted here; EnvDTE's Documents.Item also takes a document
                ' name.
                Return list(CInt(index) - 1)
            End Get
        End Property

        Friend Sub Add(ByVal document As Document)
            SyncLock list
                list.Add(document)
            End SyncLock
        End Sub

        ''' <summary>
        ''' This only sets each Saved flag, and no file is written, unlike Visual Studio, which
        ''' saves every changed document to disk.
        ''' </summary>
        Public Sub SaveAll()
            For Each d As Document In list
                d.Saved = True
            Next
        End Sub
    End Class

    Public Class [Property]
        Friend Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object
    End Class

    Public Class Properties
        Implements IEnumerable

        Private ReadOnly list As [Property]()

        Friend Sub New(ByVal ParamArray list As [Property]())
            Me.list = list
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Window
        Friend Sub New(ByVal content As Object)
            [Object] = content
        End Sub

        Public ReadOnly Property [Object] As Object

        ' The stand-in's tool windows are always there: showing and closing them change nothing.
        Public Sub Activate()
        End Sub

        Public Sub Close(Optional ByVal saveChanges As vsSaveChanges = vsSaveChanges.vsSaveChangesPrompt)
        End Sub
    End Class

    ' DTE.Windows: the Output window and the Task List (not named Windows, which would hide
    ' System.Windows from the add-in's files that import EnvDTE).
    Public Class ToolWindows
        Private ReadOnly output As New Window(New OutputWindow())
        Private ReadOnly tasks As New Window(New TaskList())

        Public ReadOnly Property Item(ByVal index As Object) As Window
            Get
                Select Case CStr(index)
                    Case Constants.vsWindowKindOutput
                        Return output
                    Case Constants.vsWindowKindTaskList
                        Return tasks
                End Select
                Throw New ArgumentException("No window " & CStr(index))
            End Get
        End Property
    End Class

    Public Class OutputWindow
        Public ReadOnly Property OutputWindowPanes As New OutputWindowPanes()
    End Class

    Public Class OutputWindowPanes
        Implements IEnumerable

        Private ReadOnly list As New List(Of OutputWindowPane)()

        ' Throws when no pane has that name, as Visual Studio does.
        Public ReadOnly Property Item(ByVal index As Object) As OutputWindowPane
            Get
                SyncLock list
                    Return list.First(Function(p) p.Name = CStr(index))
                End SyncLock
            End Get
        End Property

        Public Function Add(ByVal name As String) As OutputWindowPane
            SyncLock list
                list.Add(New OutputWindowPane(name))
                Return list(list.Count - 1)
            End SyncLock
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            SyncLock list
                Return list.ToArray().GetEnumerator()
            End SyncLock
        End Function
    End Class

    Public Class OutputWindowPane
        Private ReadOnly content As New Text.StringBuilder()

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

        ' What the pane shows.
        Public ReadOnly Property Text As String
            Get
                SyncLock content
                    Return content.ToString()
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' This does nothing in this stub; in Visual Studio it brings the pane to the front of the
        ''' Output window.
        ''' </summary>
        Public Sub Activate()
        End Sub

        Public Sub Clear()
            SyncLock content
                content.Clear()
            End SyncLock
        End Sub

        Public Sub OutputString(ByVal text As String)
            SyncLock content
                content.Append(text)
            End SyncLock
            OutputWindowEvents.RaisePaneUpdated(Me)
        End Sub
    End Class

    Public Class TaskItem
        Private ReadOnly owner As TaskItems

        Friend Sub New(ByVal owner As TaskItems, ByVal category As String, ByVal description As String, ByVal fileName As String, ByVal line As Integer)
            Me.owner = owner
            Me.Category = category
            Me.Description = description
            Me.FileName = fileName
            Me.Line = line
        End Sub

        Public ReadOnly Property Category As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property FileName As String
        Public ReadOnly Property Line As Integer

        Public Sub Delete()
            owner.Remove(Me)
        End Sub

        ' What a double click on the item does.
        Public Sub Navigate()
            TaskListEvents.RaiseTaskNavigated(Me)
        End Sub
    End Class

    Public Class TaskItems
        Implements IEnumerable

        Private ReadOnly list As New List(Of TaskItem)()

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Object) As TaskItem
            Get
                Return list(CInt(index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' subCategory, priority, icon, checkable, canUserDelete and flushItem are all dropped, so
        ''' only category, description, file and line are kept on the item. Every item is listed at
        ''' once, whatever flushItem says.
        ''' </summary>
        Public Function Add(ByVal category As String, ByVal subCategory As String, ByVal description As String, _
                            Optional ByVal priority As vsTaskPriority = vsTaskPriority.vsTaskPriorityMedium, _
                            Optional ByVal icon As Object = Nothing, Optional ByVal checkable As Boolean = False, _
                            Optional ByVal file As String = "", Optional ByVal line As Integer = -1, _
                            Optional ByVal canUserDelete As Boolean = True, Optional ByVal flushItem As Boolean = True) As TaskItem
            Dim item As New TaskItem(Me, category, description, file, line)
            SyncLock list
                list.Add(item)
            End SyncLock
            Return item
        End Function

        Friend Sub Remove(ByVal item As TaskItem)
            SyncLock list
                list.Remove(item)
            End SyncLock
        End Sub

        ''' <summary>
        ''' This is empty because items are never held back in this stub. In Visual Studio it lists
        ''' the items that were added with flushItem False.
        ''' </summary>
        Public Sub ForceItemsToTaskList()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            SyncLock list
                Return list.ToArray().GetEnumerator()
            End SyncLock
        End Function
    End Class

    Public Class TaskList
        Public ReadOnly Property TaskItems As New TaskItems()
        Public ReadOnly Property DefaultCommentToken As String = "TODO"
    End Class

    ' Opening a file adds its document, shown in a text window whose selection is where the caret goes.
    Public Class ItemOperations
        Private ReadOnly documents As Documents

        Friend Sub New(ByVal documents As Documents)
            Me.documents = documents
        End Sub

        ''' <summary>
        ''' viewKind is ignored and the file is not checked. Each call adds a new document even for
        ''' a file already open, whereas Visual Studio fails on a missing file.
        ''' </summary>
        Public Function OpenFile(ByVal fileName As String, Optional ByVal viewKind As String = "") As Window
            Dim window As New Window(New TextWindow(fileName))
            documents.Add(New Document(window))
            Return window
        End Function
    End Class

    Public Class TextWindow
        Friend Sub New(ByVal fileName As String)
            ActivePane = New TextPane(fileName)
        End Sub

        Public ReadOnly Property ActivePane As TextPane
    End Class

    Public Class TextPane
        Friend Sub New(ByVal fileName As String)
            Selection = New TextSelection(fileName)
        End Sub

        Public ReadOnly Property Selection As TextSelection
    End Class

    Public Class TextSelection
        Friend Sub New(ByVal fileName As String)
            Me.FileName = fileName
        End Sub

        Public ReadOnly Property FileName As String
        Public Property Line As Integer
        Public Property Column As Integer

        ''' <summary>
        ''' extend is ignored, so nothing is ever selected, and line and offset are stored without
        ''' any range check.
        ''' </summary>
        Public Sub MoveToLineAndOffset(ByVal line As Integer, ByVal offset As Integer, Optional ByVal extend As Boolean = False)
            Me.Line = line
            Column = offset
        End Sub

        ''' <summary>
        ''' This is empty here, and nothing is collapsed; in Visual Studio it hides the selected
        ''' text as a collapsible section.
        ''' </summary>
        Public Sub OutlineSection()
        End Sub
    End Class

    Public Class Events
        Public ReadOnly Property SelectionEvents As New SelectionEvents()
        Public ReadOnly Property SolutionEvents As New SolutionEvents()

        Public ReadOnly Property CommandBarEvents(ByVal commandBarControl As Object) As CommandBarEvents
            Get
                ' Each read wraps the control in a new event object. Its Click handler always gets
                ' handled and CancelDefault as False, and whatever the handler sets them to is
                ' thrown away.
                Return New CommandBarEvents(CType(commandBarControl, Microsoft.Office.Core.CommandBarControl))
            End Get
        End Property

        ' The events of the pane of that name.
        Public ReadOnly Property OutputWindowEvents(Optional ByVal pane As String = "") As OutputWindowEvents
            Get
                Return New OutputWindowEvents(pane)
            End Get
        End Property

        ' The events of the task items of that category.
        Public ReadOnly Property TaskListEvents(Optional ByVal filter As String = "") As TaskListEvents
            Get
                ' An empty filter hears the navigation of task items of every category, as the
                ' check in RaiseTaskNavigated shows.
                Return New TaskListEvents(filter)
            End Get
        End Property
    End Class

    Public Class SelectionEvents
        Public Event OnChange()

        Friend Sub RaiseOnChange()
            RaiseEvent OnChange()
        End Sub
    End Class

    Public Class SolutionEvents
        Public Event Opened()
        Public Event AfterClosing()

        Friend Sub RaiseOpened()
            RaiseEvent Opened()
        End Sub

        Friend Sub RaiseAfterClosing()
            RaiseEvent AfterClosing()
        End Sub
    End Class

    ' Raised when the control it was made for is clicked.
    Public Class CommandBarEvents
        Public Event Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean)

        Friend Sub New(ByVal control As Microsoft.Office.Core.CommandBarControl)
            ' The handler is attached to the control itself, so the control keeps this event
            ' object alive after the caller drops it.
            AddHandler control.Executed, Sub()
                                             Dim handled, cancel As Boolean
                                             RaiseEvent Click(control, handled, cancel)
                                         End Sub
        End Sub
    End Class

    ' The event objects made for a pane or a category of task items: each hears its events while
    ' something holds it, as in Visual Studio; weak references let the others go.
    Friend Class Listeners(Of T As Class)
        Private ReadOnly list As New List(Of WeakReference)()

        Public Sub Add(ByVal listener As T)
            SyncLock list
                list.RemoveAll(Function(w) Not w.IsAlive)
                list.Add(New WeakReference(listener))
            End SyncLock
        End Sub

        Public Function Live() As List(Of T)
            ' This also holds the listeners strongly for the length of the raise, so none can be
            ' collected between the check and the call.
            SyncLock list
                Return list.Select(Function(w) CType(w.Target, T)).Where(Function(l) l IsNot Nothing).ToList()
            End SyncLock
        End Function
    End Class

    Public Class OutputWindowEvents
        ''' <summary>
        ''' The list is shared by all panes and held only weakly. A caller that does not keep its
        ''' OutputWindowEvents object stops getting PaneUpdated once that object is collected.
        ''' </summary>
        Private Shared ReadOnly listeners As New Listeners(Of OutputWindowEvents)()
        Private ReadOnly pane As String

        Public Event PaneUpdated(ByVal pPane As OutputWindowPane)

        Friend Sub New(ByVal pane As String)
            Me.pane = pane
            listeners.Add(Me)
        End Sub

        Friend Shared Sub RaisePaneUpdated(ByVal updated As OutputWindowPane)
            For Each e As OutputWindowEvents In listeners.Live()
                If e.pane = "" OrElse e.pane = updated.Name Then e.Raise(updated)
            Next
        End Sub

        Private Sub Raise(ByVal updated As OutputWindowPane)
            RaiseEvent PaneUpdated(updated)
        End Sub
    End Class

    Public Class TaskListEvents
        Private Shared ReadOnly listeners As New Listeners(Of TaskListEvents)()
        Private ReadOnly filter As String

        Public Event TaskNavigated(ByVal TaskItem As TaskItem, ByRef NavigateHandled As Boolean)

        Friend Sub New(ByVal filter As String)
            Me.filter = filter
            listeners.Add(Me)
        End Sub

        Friend Shared Sub RaiseTaskNavigated(ByVal item As TaskItem)
            For Each e As TaskListEvents In listeners.Live()
                If e.filter = "" OrElse e.filter = item.Category Then e.Raise(item)
            Next
        End Sub

        Private Sub Raise(ByVal item As TaskItem)
            Dim handled As Boolean
            RaiseEvent TaskNavigated(item, handled)
        End Sub
    End Class

End Namespace

' Stand-in for the add-in interface of Visual Studio (Extensibility).
Namespace Extensibility

    Public Enum ext_ConnectMode
        ext_cm_Startup = 1
    End Enum

    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown = 0
    End Enum

    Public Interface IDTExtensibility2
        ''' <summary>
        ''' Only the startup mode and host-shutdown mode are defined in this stub, so an add-in can
        ''' be connected and disconnected in just these two ways.
        ''' </summary>
        Sub OnConnection(ByVal application As Object, ByVal connectMode As ext_ConnectMode, ByVal addInInst As Object, ByRef custom As Array)
        Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As Array)
        Sub OnAddInsUpdate(ByRef custom As Array)
        Sub OnStartupComplete(ByRef custom As Array)
        Sub OnBeginShutdown(ByRef custom As Array)
    End Interface

End Namespace
