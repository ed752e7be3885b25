' The example host does Visual Studio's part for the add-in, and no more: it opens a .vcproj as the
' solution in the stand-in DTE, creates the add-in by its ProgId and connects it, selects an item,
' clicks toolbar buttons (each once the work of the one before is over), prints what Visual Studio
' shows, and disconnects the add-in. It answers the add-in's message boxes as a user would (Yes, or
' OK) and prints them.
' Start: ExampleHost.exe ITEM [BUTTON ...], where ITEM is a file, a filter, the project or Solution.
Imports EnvDTE
Imports Microsoft.Office.Core

Public Class Host
    Public ReadOnly Dte As New DTE()
    Public ReadOnly Dialogs As New List(Of String)()
    Private addIn As Extensibility.IDTExtensibility2
    Private answering As Boolean

    Public Shared ReadOnly Property Sample As String
        Get
            Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "example", "Demo", "Demo.vcproj"))
        End Get
    End Property

    ' Opens the project, unless a solution is open, and loads the add-in.
    Public Sub Load(ByVal project As String)
        If Not Dte.Solution.IsOpen Then Dte.Solution.Open(project)
        If Not AppDomain.CurrentDomain.GetAssemblies().Any(Function(a) a.GetName().Name = "QANetAddin") Then
            Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QANetAddin.dll"))
        End If
        addIn = CType(CreateObject("QANetAddin.Connect"), Extensibility.IDTExtensibility2)
        answering = True
        Dim answerer As New Thread(AddressOf AnswerDialogs)
        answerer.IsBackground = True
        answerer.Start()
        Dim custom As Array = New Object() {}
        addIn.OnConnection(Dte, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
    End Sub

    ' Lets the work still going end, then disconnects the add-in.
    Public Sub Unload()
        WaitIdle()
        Dim custom As Array = New Object() {}
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        answering = False
    End Sub

    Public ReadOnly Property Toolbar As CommandBar
        Get
            Return CType(Dte.CommandBars, CommandBars).Cast(Of CommandBar)().FirstOrDefault(Function(b) b.Name = "QAC/++")
        End Get
    End Property

    Public Function Button(ByVal caption As String) As CommandBarControl
        Return Toolbar.Controls.Cast(Of CommandBarControl)().First(Function(c) c.Caption.Trim() = caption.Trim())
    End Function

    ' Clicks the button and waits until the work it started is over; a disabled one does nothing.
    Public Sub Click(ByVal caption As String)
        Console.WriteLine("Click: " & caption & If(Button(caption).Enabled, "", " (disabled)"))
        Button(caption).Execute()
        WaitIdle()
    End Sub

    Public Function Pane(ByVal name As String) As String
        Dim output As OutputWindow = CType(Dte.Windows.Item(Constants.vsWindowKindOutput).Object, OutputWindow)
        Return output.OutputWindowPanes.Cast(Of OutputWindowPane)().Where(Function(p) p.Name = name).Select(Function(p) p.Text).FirstOrDefault()
    End Function

    ' Waits until no process the add-in started runs (but the settings dialog, which is the user's
    ' to close), no message box is open and the add-in's log stands still, for a second on end.
    Public Sub WaitIdle()
        Dim log As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AddInn.log")
        Dim quiet As Integer = 0
        Dim size As Long = -1
        Dim deadline As Date = Now.AddMinutes(2)
        Do While quiet < 4 AndAlso Now < deadline
            Thread.Sleep(250)
            Dim logSize As Long = If(IO.File.Exists(log), New FileInfo(log).Length, 0)
            quiet = If(Busy() OrElse logSize <> size, 0, quiet + 1)
            size = logSize
        Loop
    End Sub

    Private Shared Function Busy() As Boolean
        Dim self As String = Diagnostics.Process.GetCurrentProcess().Id.ToString()
        For Each proc As String In Directory.GetDirectories("/proc")
            ' The fields after the name: state, parent.
            Dim stat As String() = ReadProc(proc & "/stat").Split(")"c).Last().Trim().Split(" "c)
            If stat.Length > 1 AndAlso stat(1) = self AndAlso stat(0) <> "Z" AndAlso Not ReadProc(proc & "/cmdline").Contains("QANetConfig.exe") Then Return True
        Next
        Return OpenDialogs().Any()
    End Function

    Private Shared Function ReadProc(ByVal file As String) As String
        Try
            Return IO.File.ReadAllText(file)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ' The message boxes on the screen (Mono's own message box form).
    Private Shared Function OpenDialogs() As Form()
        Try
            Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToArray()
        Catch ex As InvalidOperationException
            Return New Form() {}
        End Try
    End Function

    Private Sub AnswerDialogs()
        Dim answered As New HashSet(Of Form)()
        Do While answering
            For Each box As Form In OpenDialogs().Where(Function(f) Not answered.Contains(f))
                answered.Add(box)
                Dim text As Object = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                Dim buttons As Object = box.GetType().GetField("msgbox_buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                Dim answer As DialogResult = If(CType(buttons, MessageBoxButtons) = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
                SyncLock Dialogs
                    Dialogs.Add(box.Text & ": " & CStr(text))
                End SyncLock
                Console.WriteLine("[dialog] " & box.Text & ": " & CStr(text) & " -> " & answer.ToString())
                box.BeginInvoke(Sub() box.DialogResult = answer)
            Next
            Thread.Sleep(200)
        Loop
    End Sub

    ' What Visual Studio shows: the status bar, the output panes, the task list and the buttons.
    Public Function Report() As String
        Dim text As New Text.StringBuilder()
        text.AppendLine("Status bar: " & Dte.StatusBar.Text)
        Dim output As OutputWindow = CType(Dte.Windows.Item(Constants.vsWindowKindOutput).Object, OutputWindow)
        For Each p As OutputWindowPane In output.OutputWindowPanes
            text.AppendLine("Output pane " & p.Name & ":").AppendLine(p.Text)
        Next
        text.AppendLine("Task list:")
        For Each t As TaskItem In CType(Dte.Windows.Item(Constants.vsWindowKindTaskList).Object, TaskList).TaskItems
            text.AppendLine("  " & t.Category & ": " & t.FileName & " " & t.Description)
        Next
        text.AppendLine("Buttons:")
        If Toolbar IsNot Nothing Then
            For Each c As CommandBarControl In Toolbar.Controls
                text.AppendLine("  " & c.Caption.Trim() & ": " & If(c.Enabled, "enabled", "disabled"))
            Next
        End If
        Return text.ToString()
    End Function

    <STAThread()>
    Public Shared Sub Main(ByVal args As String())
        If args.Length = 0 Then
            Console.WriteLine("Usage: ExampleHost ITEM [BUTTON ...]  (ITEM: a file, a filter, the project or Solution)")
            Environment.Exit(1)
        End If
        Dim host As New Host()
        host.Load(Sample)
        host.Dte.SelectedItems.SelectByName(args(0))
        For Each caption As String In args.Skip(1)
            host.Click(caption)
        Next
        Console.Write(host.Report())
        host.Unload()
        Environment.Exit(0)
    End Sub
End Class
