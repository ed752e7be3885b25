Imports EnvDTE
Imports Microsoft.Win32
Imports QANetAddin

' The add-in's commands, through Connect as the example host joins it: it loads the sample, selects,
' clicks and answers the add-in's message boxes. The layout's settings files are put back after each.
Public Class AddinTests
    Implements IDisposable

    Public Const IntegrationKey As String = "SOFTWARE\PR:QA\VS .Net 2003 Integration"
    ' As Connect opens it: Mono keeps the values of a key in memory per spelling of its name.
    Private Const ConnectKey As String = "SOFTWARE\\PR:QA\\VS .Net 2003 Integration\\"
    Private ReadOnly host As New Example.Host()
    ''' <summary>
    ''' The original bytes of each settings file, keyed by path; New takes them and Dispose writes
    ''' them back, so settings that a test or the add-in changes never reach the next test.
    ''' </summary>
    Private ReadOnly saved As New Dictionary(Of String, Byte())()
    ''' <summary>
    ''' The log's length when the test began, or 0 when there is no log yet; Log reads only what
    ''' comes after it, so lines from earlier tests are not matched.
    ''' </summary>
    Private ReadOnly logStart As Long

    Public Sub New()
        ' Each of these files must already exist: ReadAllBytes throws otherwise, and the test
        ' fails before it starts.
        For Each f As String In {Path.Combine(Root, "QAC", "qanet.cfg"), Path.Combine(Root, "QACPP", "qanet.cfg"), Bin("QANetConfig.exe.config")}
            saved(f) = File.ReadAllBytes(f)
        Next
        Dim output As String = Path.Combine(Root, "qaout")
        ' The output tree is emptied for every test, so each assertion sees only what that test's
        ' clicks made. AnalyseProject, for example, depends on the .prj being missing.
        If Directory.Exists(output) Then Directory.Delete(output, True)
        Directory.CreateDirectory(output)
        logStart = If(File.Exists(Bin("AddInn.log")), New FileInfo(Bin("AddInn.log")).Length, 0)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Unload runs before the files are restored, so anything the add-in saves while unloading
        ' is overwritten too.
        If host.Toolbar IsNot Nothing Then host.Unload()
        For Each f As KeyValuePair(Of String, Byte()) In saved
            File.WriteAllBytes(f.Key, f.Value)
        Next
    End Sub

    Private Sub Start(ByVal item As String, Optional ByVal project As String = Nothing)
        ' With no project given, the example sample is loaded. The selection that follows is what
        ' the add-in reads to decide which buttons are enabled and which product a file belongs
        ' to.
        host.Load(If(project, Example.Host.Sample))
        host.Dte.SelectedItems.SelectByName(item)
    End Sub

    ' What the add-in logged during this test.
    Private Function Log() As String
        ' FileShare.ReadWrite lets the log be opened while the add-in still holds it for writing.
        Using s As New FileStream(Bin("AddInn.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            s.Seek(logStart, SeekOrigin.Begin)
            Return New StreamReader(s).ReadToEnd()
        End Using
    End Function

    Private Shared Function OutputFile(ByVal ParamArray parts As String()) As String
        ' Path.Combine(parts) joins the pieces first. ("DemoQACPP", "DemoQACPP.prj") becomes
        ' Root/qaout/DemoQACPP/DemoQACPP.prj.
        Return Path.Combine(Root, "qaout", Path.Combine(parts))
    End Function

    Private Function Enabled() As String()
        ' Captions are trimmed and kept in toolbar order, and Assert.Equal compares arrays by
        ' position, so expected lists must follow that order too.
        Return host.Toolbar.Controls.Cast(Of Microsoft.Office.Core.CommandBarControl)().Where(Function(c) c.Enabled).Select(Function(c) c.Caption.Trim()).ToArray()
    End Function

    <Fact>
    Public Sub LoadingShowsTheToolbarWithTheFirstTimeDefaultsAndUnloadingSavesItsPlace()
        Registry.LocalMachine.OpenSubKey(ConnectKey, True).SetValue("FirstTime", 1)
        Start("Demo")
        Assert.Equal({"Analyse File(s)", "Results File(s)", "Analyse Project", "Results Build", "Stop Analysis", "Configure QA C/C++", _
                      "Start QAC/ QAC++ GUI", "Generate QA C/C++ project", "Release FlexLM"}, _
                     host.Toolbar.Controls.Cast(Of Microsoft.Office.Core.CommandBarControl)().Select(Function(c) c.Caption.Trim()).ToArray())
        Assert.Equal(0, Registry.LocalMachine.OpenSubKey(ConnectKey).GetValue("FirstTime"))
        ' The first-time path writes a default compiler and message personality into each
        ' product's qanet.cfg; these are read back here with a fresh MySettings.
        Dim settings As New MySettings()
        settings.DocumentName = Path.Combine(Root, "QAC", "qanet.cfg")
        Assert.EndsWith("msvc_net_2003.p_c", settings.MyGet("TBCompiler.Text"))
        Assert.EndsWith("qanet.p_s", settings.MyGet("TBMessage.Text"))
        settings.DocumentName = Path.Combine(Root, "QACPP", "qanet.cfg")
        Assert.EndsWith("personalities\VC++NET_2003.p_c", settings.MyGet("TBCompiler.Text"))
        ' Moving the toolbar, unloading and loading again checks that its position is saved on
        ' unload and restored on load.
        host.Toolbar.Top = 40
        host.Unload()
        Assert.Null(host.Toolbar)
        host.Load(Example.Host.Sample)
        Assert.Equal(40, host.Toolbar.Top)
    End Sub

    Public Shared ReadOnly Property Selections As IEnumerable(Of Object())
        Get
            ' "Stop Analysis" is left out because nothing is running. build skips the two file
            ' commands, which leaves the six from "Analyse Project" onward; the solution and the
            ' header stdafx.h get only the release command.
            Dim all As String() = {"Analyse File(s)", "Results File(s)", "Analyse Project", "Results Build", "Configure QA C/C++", _
                                   "Start QAC/ QAC++ GUI", "Generate QA C/C++ project", "Release FlexLM"}
            Dim build As String() = all.Skip(2).ToArray()
            Dim release As String() = {"Release FlexLM"}
            Return {New Object() {"Solution", release}, New Object() {"Demo", build}, New Object() {"Legacy", build}, _
                    New Object() {"crc.c", all}, New Object() {"main.cpp", all}, New Object() {"stdafx.h", release}}
        End Get
    End Property

    <Theory>
    <MemberData(NameOf(Selections))>
    Public Sub ButtonStatesFollowTheSelection(ByVal item As String, ByVal expected As String())
        ' Each row selects an item and compares the enabled captions; after the solution closes,
        ' no button may stay enabled, whatever was selected.
        Start(item)
        Assert.Equal(expected, Enabled())
        host.Dte.Solution.Close()
        Assert.Empty(Enabled())
    End Sub

    <Fact>
    Public Sub AnalyseFileWritesTheFileListAndViaFileThenMeetsTheLicence()
        Start("crc.c")
        host.Click("Analyse File(s)")
        Dim outputFolder As String = OutputFile("DemoQAC", "DemoQAC_output", "Demo_Win32Debug", "Source Files", "Legacy")
        Assert.True(Directory.Exists(outputFolder))
        ' Each line loses a byte-order mark and has backslashes turned into slashes, so the
        ' comparison does not depend on how the add-in separates path parts.
        Dim list As String() = File.ReadAllLines(Path.Combine(Path.GetTempPath(), "_QACnet.lst")).Select(Function(l) l.Trim(ChrW(&HFEFF)).Replace("\", "/")).ToArray()
        Assert.Equal({"-op """ & outputFolder & "/""", """" & Path.Combine(Root, "example", "Demo", "legacy", "crc.c") & """"}, list)
        Dim via As String = File.ReadAllText(Path.Combine(Path.GetTempPath(), "_QAConfigNET.temp.via"))
        Assert.Contains("-via """ & Path.Combine(Path.GetTempPath(), "_qanet.temp.p_a") & """", via)
        ' The via file is compared raw, so the mixed separators here must match the add-in's
        ' output exactly.
        Assert.Contains("-via """ & Root & "/QAC\additionalOptions.via""", via)
        Assert.Contains("-n 1599", via)
        Assert.True(File.Exists(Path.Combine(Path.GetTempPath(), "_qanet.temp.p_a")))
        ' host.Dialogs gathers the add-in's message boxes in order; the licence failure must be
        ' the only one.
        Assert.Equal({"QA C/C++ VS .NET Integration: Unable to obtain the license for: QAC 7.2!"}, host.Dialogs)
        ' A list that cannot be written leaves its product without files.
        Dim lst As String = Path.Combine(Path.GetTempPath(), "_QACnet.lst")
        ' Putting a directory where the list file goes makes writing the list fail.
        File.Delete(lst)
        Directory.CreateDirectory(lst)
        Try
            ' The Finally removes the directory even if the click throws, so later tests can write
            ' the list again.
            host.Click("Analyse File(s)")
        Finally
            Directory.Delete(lst)
        End Try
        Assert.Equal("QA C/C++ VS .NET Integration: Select a file to analyse!", host.Dialogs.Last())
    End Sub

    <Fact>
    Public Sub ResultsFileListsTheCppFileForQacppThenMeetsTheLicence()
        Start("main.cpp")
        host.Click("Results File(s)")
        ' Contains with a predicate passes if any line ends with the quoted file name; a .cpp file
        ' is listed under QACPP, not QAC.
        Assert.Contains(File.ReadAllLines(Path.Combine(Path.GetTempPath(), "_QACPPnet.lst")), Function(l) l.EndsWith("main.cpp"""))
        Assert.True(Directory.Exists(OutputFile("DemoQACPP", "DemoQACPP_output", "Demo_Win32Debug", "Source Files")))
        Assert.Equal({"QA C/C++ VS .NET Integration: Unable to obtain the license for: QACPP 2.2!"}, host.Dialogs)
    End Sub

    <Fact>
    Public Sub AnalyseProjectGeneratesTheMissingProjectThenMeetsTheLicence()
        Start("Demo")
        host.Click("Analyse Project")
        ' The first box says the QAC++ project is missing, which leads to generation; the licence
        ' failure still comes last.
        Assert.StartsWith("QA C/C++ Visual Studio .NET 2003 Integration: Cannot find corresponding QAC\QAC++ project.", host.Dialogs(0))
        Assert.Equal("QA C/C++ VS .NET Integration: Unable to obtain the license for: QACPP 2.2!", host.Dialogs.Last())
        ' The generated project's first line, with any byte-order mark trimmed, must be this tag.
        Assert.Equal("VersionTag45", File.ReadAllLines(OutputFile("DemoQACPP", "DemoQACPP.prj"))(0).Trim(ChrW(&HFEFF)))
        Assert.StartsWith("----- QACPP analysis started: Project: Demo, Configuration: Debug Win32 -----", host.Pane("QACPP Output"))
    End Sub

    <Fact>
    Public Sub ResultsBuildRegeneratesTheProjectWhenTheSettingsAreNewer()
        Start("Demo")
        host.Click("Generate QA C/C++ project")
        ' Dating the project an hour back makes the settings look newer, which is the case Results
        ' Build regenerates for.
        File.SetLastWriteTime(OutputFile("DemoQACPP", "DemoQACPP.prj"), Now.AddHours(-1))
        host.Click("Results Build")
        Assert.StartsWith("QA C/C++ Visual Studio .NET 2003 Integration: The configuration for ", host.Dialogs(1))
        ' A write time within the last five minutes shows that the file was rewritten.
        Assert.True(File.GetLastWriteTime(OutputFile("DemoQACPP", "DemoQACPP.prj")) > Now.AddMinutes(-5))
        Assert.Equal("QA C/C++ VS .NET Integration: Unable to obtain the license for: QACPP 2.2!", host.Dialogs.Last())
        Assert.Contains("-mode none", Log())
    End Sub

    <Fact>
    Public Sub StopAnalysisSaysSoInThePane()
        Start("main.cpp")
        host.Click("Analyse File(s)")
        ' Stop follows a file analysis started on main.cpp, so it reports in the QACPP pane, and
        ' afterwards the project commands are enabled again.
        host.Click("Stop Analysis")
        Assert.Contains("QA C++ Analysis was stopped!!", host.Pane("QACPP Output"))
        Assert.Contains("Analyse Project", Enabled())
    End Sub

    <Fact>
    Public Sub ConfigureStartsTheSettingsDialogForTheProduct()
        Start("crc.c")
        ' Window ids are taken before the click so that Shown can tell the new dialog from any
        ' already open.
        Dim before As String() = Windows("QA C\+\+ Configuration")
        host.Click("Configure QA C/C++")
        Assert.Contains("Configuration: " & Root & "/bin\QANetConfig.exe QACPP", Log())
        ' The dialog shows with the title from QACPP's settings; then it is ended, as closing the
        ' solution would end it.
        Assert.NotNull(Shown("QA C\+\+ Configuration", before))
        ' Every process whose /proc command line names QANetConfig.exe is killed, so the dialog
        ' does not outlive the test.
        For Each proc As String In Directory.GetDirectories("/proc")
            If File.Exists(proc & "/cmdline") AndAlso File.ReadAllText(proc & "/cmdline").Contains("QANetConfig.exe") Then
                Diagnostics.Process.GetProcessById(CInt(Path.GetFileName(proc))).Kill()
            End If
        Next
    End Sub

    ' Run as a user runs the example host, which shows what the checker's GUI says: the project
    ' it is given is generated first.
    <Fact>
    Public Sub StartGuiStartsTheCheckerWithTheProject()
        ' Item2 is the host's captured output. The arguments name the project and the button to
        ' press.
        Dim output As String = Run("ExampleHost.exe", "Demo ""Start QAC/ QAC++ GUI""").Item2
        ' The log holds the product and, on the next line after a CR LF, the quoted .prj path with
        ' mixed separators.
        Assert.Contains("QA GUI started for: QACPP" & vbCrLf & """" & Root & "/qaout/DemoQACPP\DemoQACPP.prj""", Log())
        Assert.Contains("qacppanl.exe (stand-in): project " & Root & "/qaout/DemoQACPP\DemoQACPP.prj", output)
        Assert.DoesNotContain("(not there)", output)
    End Sub

    <Fact>
    Public Sub GenerateRunsTheConverterAndReportsTheProject()
        Start("Demo")
        host.Click("Generate QA C/C++ project")
        Assert.Equal({"QA C/C++ VS .NET Integration: Project File '" & Root & "/qaout/DemoQACPP\DemoQACPP.prj' created."}, host.Dialogs)
        Assert.Contains("FolderName=Demo_Win32Debug", File.ReadAllLines(OutputFile("DemoQACPP", "DemoQACPP.prj")))
    End Sub

    <Fact>
    Public Sub ReleaseFlexLMSaysNoLicenceIsHeld()
        Start("Solution")
        host.Click("Release FlexLM")
        Assert.Contains("Cannot release license: license server not started.", Log())
    End Sub

    ' The product of a file goes by its CompileAs, then by the products' source filters; the
    ' project's, with the default CompileAs, is the only installed product.
    <Fact>
    Public Sub GetProductGoesByCompileAsThenTheFilters()
        ' The project holds one .c, one .cpp, one header and an upper-case .C.
        Dim folder As String = WriteProject({"Src/a.c", "b.cpp", "c.h", "d.C"}, "")
        Start("App", Path.Combine(folder, "App.vcproj"))
        ' Selecting before each call matters because getProduct reads the selection; for "App" it
        ' is passed Nothing, as for the project itself.
        Dim productOf = Function(item As String) As String
                            host.Dte.SelectedItems.SelectByName(item)
                            Return PrlEnv.getProduct(If(item = "App", Nothing, host.Dte.SelectedItems.Item(1)), False)
                        End Function
        ' d.C maps to QAC like a.c, so the extension test ignores case; c.h and the project map to
        ' no product.
        Assert.Equal({Nothing, "QAC", "QACPP", Nothing, "QAC"}, {"App", "a.c", "b.cpp", "c.h", "d.C"}.Select(productOf).ToArray())
        ' For headers: the product named in the dialog's settings.
        Assert.Null(PrlEnv.getProduct(Nothing, True))
        Dim dialogSettings As New MySettings()
        dialogSettings.DocumentName = Bin("QANetConfig.exe.config")
        ' This change to the dialog's file is undone by Dispose, which restores that file.
        dialogSettings.MyPut("ProductForHeaders.Text", "QACPP")
        Assert.Equal("QACPP", PrlEnv.getProduct(Nothing, True))
        ' The names and data of QACPP's subkey are copied first, so the Finally can rebuild it
        ' after the deletion.
        Dim qacpp As RegistryKey = Registry.LocalMachine.OpenSubKey(IntegrationKey & "\QACPP")
        Dim values As String() = qacpp.GetValueNames()
        Dim data As Object() = values.Select(Function(v) qacpp.GetValue(v)).ToArray()
        Registry.LocalMachine.DeleteSubKeyTree(IntegrationKey & "\QACPP")
        Try
            ' With QACPP gone, b.cpp has no product and the project falls back to QAC.
            Assert.Equal({"QAC", "QAC", Nothing}, {"App", "a.c", "b.cpp"}.Select(productOf).ToArray())
        Finally
            qacpp = Registry.LocalMachine.CreateSubKey(IntegrationKey & "\QACPP")
            For i As Integer = 0 To values.Length - 1
                qacpp.SetValue(values(i), data(i))
            Next
        End Try
    End Sub

    ' Which output lines are messages, how a message splits into its task, and how a task item
    ' opens its file at its line and column.
    <Fact>
    Public Sub CheckerMessagesParseIntoTasksThatOpenTheirPlace()
        Start("crc.c")
        ' Each of the four lines must give the number listed for it: 5, 11, 6 and 0 in order.
        Assert.Equal({5, 11, 6, 0}, {"a.c warning Q1", "a.c(1,2): error Q2", "ctx: context Q3", "error in a.c"}.Select(AddressOf CommandsQA.LinePutTaskList).ToArray())
        ' SetTaskMessage is private and shared, so it is reached through reflection; fields are
        ' read by name from whatever it returns.
        Dim parse As Reflection.MethodInfo = GetType(CommandsQA).GetMethod("SetTaskMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim task As Object = parse.Invoke(Nothing, {"QAC Analysis", "a.c(12,5): error Q0017: First parameter"})
        Dim field = Function(name As String) CStr(task.GetType().GetField(name).GetValue(task))
        ' The file name keeps its "(12,5)" while the line is taken out on its own, and an error
        ' maps to high priority.
        Assert.Equal({"a.c(12,5)", "12", "error Q0017: First parameter", CStr(vsTaskPriority.vsTaskPriorityHigh)}, {field("fileName"), field("line"), field("descrip"), field("priority")})
        task = parse.Invoke(Nothing, {"QAC Analysis", "c.c(3,1): warning Q0288: text"})
        Assert.Equal(CStr(vsTaskPriority.vsTaskPriorityMedium), field("priority"))
        task = parse.Invoke(Nothing, {"QAC Analysis", "no message here"})
        ' A line that is not a message leaves the file name and text empty.
        Assert.Equal({"", ""}, {field("fileName"), field("text")})

        ' Setting the add-in's taskListEvents ties its navigate handler to this host's QAC
        ' Analysis task list.
        GetType(CommandsQA).GetProperty("taskListEvents", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static) _
            .SetValue(Nothing, host.Dte.Events.TaskListEvents("QAC Analysis"))
        Dim items As TaskItems = CType(host.Dte.Windows.Item(Constants.vsWindowKindTaskList).Object, TaskList).TaskItems
        items.Add("QAC Analysis", " ", "error Q0017: First parameter", vsTaskPriority.vsTaskPriorityHigh, Nothing, True, "a.c(12,5)", 12).Navigate()
        Dim opened As Document = host.Dte.Documents.Item(1)
        Assert.Equal({"a.c", "12", "5"}, {opened.Selection.FileName, CStr(opened.Selection.Line), CStr(opened.Selection.Column)})
        ' A folder's name may hold parentheses too.
        items.Add("QAC Analysis", " ", "error Q0017: First parameter", vsTaskPriority.vsTaskPriorityHigh, Nothing, True, "old (2003)\a.c(12,5)", 12).Navigate()
        opened = host.Dte.Documents.Item(2)
        Assert.Equal({"old (2003)\a.c", "12", "5"}, {opened.Selection.FileName, CStr(opened.Selection.Line), CStr(opened.Selection.Column)})
    End Sub

End Class

' The settings files of the add-in and the dialog.
Public Class SettingsTests

    <Fact>
    Public Sub SettingsAreReadAddedAndStored()
        Dim file As String = Path.Combine(NewFolder(), "s.config")
        IO.File.WriteAllText(file, "<configuration><appSettings><add key=""a"" value=""1""/></appSettings></configuration>")
        Dim settings As New QANetAddin.MySettings()
        settings.DocumentName = file
        Assert.Equal("1", settings.MyGet("a"))
        Assert.Null(settings.MyGet("b"))
        ' MyPut returns the value it stores, and Save_Config_Parameter adds the missing key b and
        ' returns its value.
        Assert.Equal("2", settings.MyPut("a", "2"))
        Assert.Equal("3", settings.Save_Config_Parameter("b", "3", file))
        Assert.Equal({"2", "3"}, {settings.MyGet("a"), settings.MyGet("b")})
        ' Once the document points to a missing file, both reading and writing throw an
        ' IOException or a subclass of it.
        settings.DocumentName = file & ".missing"
        Assert.ThrowsAny(Of IOException)(Function() settings.MyGet("a"))
        Assert.ThrowsAny(Of IOException)(Function() settings.MyPut("a", "1"))
    End Sub

    <Fact>
    Public Sub SetAboutBoxStoresTheIconUnderTheAddinsKey()
        Dim icon As String = Path.Combine(NewFolder(), "about.ico")
        Dim bytes As Byte() = {0, 0, 1, 0, 255, 16}
        File.WriteAllBytes(icon, bytes)
        Assert.Equal(0, Run("SetAboutBox.exe", """" & icon & """").Item1)
        Dim key As String = "SOFTWARE\Microsoft\VisualStudio\7.1\AddIns\QANetAddin.Connect"
        ' The registry value must match the icon file's bytes exactly.
        Assert.Equal(bytes, CType(Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key).GetValue("AboutBoxIcon"), Byte()))
        ' Run without an argument, the tool reports an IndexOutOfRangeException in its output.
        Assert.Contains("IndexOutOfRangeException", Run("SetAboutBox.exe", "").Item2)
    End Sub

End Class
