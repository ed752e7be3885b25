' Builds and uses an external project file for the active Visual C++ project, driven by the
' add-in's menu commands. StartAction is the entry point: it calls GenerateQAProject, which
' compares the project file with the product's qanet.cfg, asks the user when needed, and runs
' StartCreateQAProject to build the file synchronously; the answer left in dlgRes then decides
' whether StartAction goes on to show results, analyse or open the GUI. ProjectDisplay launches
' qaw.exe under a licence lock, streams its output into an Output window pane and the task list,
' and pauses the background timers for the run. Both launched processes report to OnProcessExit,
' which uses the shared prodOnExit and qawFileName to recover the product and tell the two
' processes apart. All state is Shared, so every call reads and overwrites the same values.
Imports Microsoft.VisualStudio.VCProjectEngine
Imports EnvDTE
Imports System.Windows.Forms
Imports System.IO
Imports System.Threading


Public Class GenerateProject

    ''' <summary>
    ''' Set to True only for AnalyseProject runs in ProjectDisplay, passed to Licence.Lock, and
    ''' cleared both after the output loop and in OnProcessExit.
    ''' </summary>
    Public Shared isAnalysing As Boolean = False

    ''' <summary>
    ''' WithEvents field: each assignment rewires outWinEvents_PaneUpdated to the events of the pane
    ''' just assigned.
    ''' </summary>
    Private Shared WithEvents outWinEvents As OutputWindowEvents
    ''' <summary>
    ''' Copy of DoAction, refreshed at the start of GenerateQAProject, StartAction and
    ''' OnProcessExit, so it reflects the command current at each of those moments.
    ''' </summary>
    Private Shared action As String
    ''' <summary>
    ''' Assigned by the prompt shown when no project file exists, and set back to Yes at each
    ''' GenerateQAProject. StartAction reads it after GenerateQAProject to decide whether to run the
    ''' follow-up action.
    ''' </summary>
    Private Shared dlgRes As DialogResult = DialogResult.Yes

    ''' <summary>
    ''' Product of the most recently launched process, set just before Start and reset to "" at the
    ''' end of OnProcessExit; it lets the exit handler find the product when no active project
    ''' supplies one.
    ''' </summary>
    Private Shared prodOnExit As String = ""
    ''' <summary>
    ''' Quoted path of qaw.exe, kept so OnProcessExit can recognise the analyser's exit by comparing
    ''' StartInfo.FileName.
    ''' </summary>
    Private Shared qawFileName As String

    ''' <summary>
    ''' Decides whether the project file must be (re)built for the current command, prompting the
    ''' user as needed, and runs the converter synchronously when it must. Any failure is logged and
    ''' shown rather than thrown.
    ''' </summary>
    Public Shared Sub GenerateQAProject()
        Dim ActSln As Solution = oVB.Solution
        Dim ActPrj As Project = Utills.getActiveProject
        Dim prod As String = PrlEnv.getProduct(Nothing, False)
        If prod Is Nothing Then
            WriteLog("GenerateProject: Product is Nothing")
            Exit Sub
        End If
        ' The path comes from the active VC project name and the product, e.g.
        ' "C:\out\FooP\FooP.prj".
        Dim prjFile As String = getQAPrjName(prod)
        ' Read before the save below, so a project that had unsaved edits still forces
        ' regeneration after it has been saved.
        Dim saved As Boolean = ActPrj.Saved

        action = DoAction
        ' Reset so that only the missing-file prompt of this call can turn it to No.
        dlgRes = DialogResult.Yes
        Try
            If PrlEnv.isProduct(prod) Then
                WriteLog("Start generate QA project for product: " & prod)
                If Not saved Then
                    Utills.SaveActiveProject(ActPrj)
                    WriteLog("Generate Project: save modified VC project")
                End If
                If File.Exists(prjFile) Then
                    WriteLog("File exists: " & prjFile)
                    Dim modified As Boolean = ModifiedQAConfig(prjFile, prod)
                    ' Unsaved changes in the VC project count the same as a newer qanet.cfg here,
                    ' so either one leads to regeneration.
                    If modified Or Not saved Then
                        WriteLog("File exists, new configuration, analysing mode " & prjFile)
                        ' For commands other than GenerateProject the user is asked; a No keeps
                        ' the old file and leaves dlgRes at Yes, so StartAction still runs its
                        ' follow-up against the existing project.
                        If Not action.Equals("GenerateProject") Then
                            If MessageBox.Show("The configuration for " & prjFile & " project has changed." & vbCrLf & _
                            "Do you want to update the QA project?", "QA C/C++ Visual Studio .NET 2003 Integration", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                                WriteLog("File exists, new configuration, Yes - update project" & prjFile)
                                StartCreateQAProject()
                            Else
                                WriteLog("File exists, new configuration, No - don't update project" & prjFile)
                            End If
                        Else
                            WriteLog("Generate Project: action GenerateProject, new configuration.")
                            StartCreateQAProject()
                        End If
                    Else
                        ' An up-to-date file is only questioned for GenerateProject; for the other
                        ' commands nothing is rebuilt and StartAction's follow-up uses the file as
                        ' it is.
                        If action.Equals("GenerateProject") Then
                            If MessageBox.Show("The project file " & prjFile & " already exists and is up to date." & vbCrLf & _
                            "Do you want to overwrite it?", "QA C/C++ Visual Studio .NET 2003 Integration", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                                WriteLog("File exists, NO new configuration: " & prjFile)
                                StartCreateQAProject()
                            End If
                        End If
                    End If
                Else
                    WriteLog("Generate Project: brand new: " & prjFile)
                    ' A missing file is created without asking when the command itself is
                    ' GenerateProject.
                    If action.Equals("GenerateProject") Then
                        StartCreateQAProject()
                    Else
                        ' This is the only place dlgRes takes the user's answer; a No makes
                        ' StartAction skip its follow-up, and the cases below end each command
                        ' instead.
                        dlgRes = MessageBox.Show("Cannot find corresponding QAC\QAC++ project." & vbCrLf & _
                        "Do you want to generate one for this Project?", "QA C/C++ Visual Studio .NET 2003 Integration", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If dlgRes = DialogResult.Yes Then
                            StartCreateQAProject()
                        Else
                            Select Case action
                                Case "ResultsBuild"
                                    WriteLog("ResultsBuild: No Project Available.")
                                    MessageBox.Show("View results build action stopped: No QA project available.", _
                                    "QA C/C++ Visual Studio .NET 2003 Integration", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' The command stops here without launching anything, so its
                                    ' menu button is re-enabled directly.
                                    Connect.mcbResultsBuild.Enabled = True
                                    Exit Sub
                                Case "StartQA"
                                    WriteLog("QA GUI started with no project.")
                                    ' StartQA without a path starts the GUI with no arguments.
                                    StartQA() 'start QA with no project
                                Case "AnalyseProject"
                                    WriteLog("AnalyseProject: No Project Available.")
                                    MessageBox.Show("Analyse Project action stopped: No QA project available.", _
                                    "QA C/C++ Visual Studio .NET 2003 Integration", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Connect.mcbAnalyseBuild.Enabled = True
                                    Exit Sub
                            End Select
                        End If
                    End If
                End If
            Else
                ' PrlEnv.isProduct rejected the product string, so nothing is saved or generated.
                MessageBox.Show("Cannot find product " & prod & "!", "QA C/C++ Visual Studio .NET 2003 Integration", MessageBoxButtons.OK, MessageBoxIcon.Information)
                WriteLog("Generate Project: There is no " & prod)
                Exit Sub
            End If
        Catch ex As IOException
            WriteLog(ex.ToString)
            MessageBox.Show("The process cannot access the file " & """" & prjFile & """" & " because it is being used by another process.", "QA C/C++ Visual Studio .NET 2003 Integration", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Catch ex As Exception
            WriteLog(ex.ToString)
            MessageBox.Show("An error occured while trying to create a QA project! " & vbCrLf & _
            "Please send ..\ELRIFEN\Visual Studio .NET 2003 Integration\bin\Addin.log file to support.", "QA C/C++ Visual Studio .NET 2003 Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the product's qanet.cfg was modified later than the project file.
    ''' </summary>
    Private Shared Function ModifiedQAConfig(ByVal prjFile As String, ByVal product As String) As Boolean
        Try
            Dim cfgFile As String = PrlEnv.QANetPath & product & "\qanet.cfg"
            ' FileSystem.FileDateTime gives each file's creation or last-modified time.
            Dim qanetCfgDate As DateTime = FileSystem.FileDateTime(cfgFile)
            Dim qaPrjDate As DateTime = FileSystem.FileDateTime(prjFile)

            ' Example: qanet.cfg at 10:00:05 and the project at 10:00:00 give +5 seconds and True;
            ' equal times give 0 and False.
            Dim timeSpan As TimeSpan = qanetCfgDate.Subtract(qaPrjDate)
            WriteLog("Project Time Span: " & timeSpan.TotalSeconds)
            If timeSpan.TotalSeconds > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            MessageBox.Show(ex.ToString, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Runs the converter and waits for it, so the project is there for the action that follows;
    ''' OnProcessExit also reports its end. When onlyNETPers is True, NetPers is passed with --file.
    ''' </summary>
    Public Shared Sub StartCreateQAProject(Optional ByVal onlyNETPers As Boolean = False, Optional ByVal NetPers As String = Nothing)
        Dim ActSln As Solution = oVB.Solution
        Dim ActPrj As Project = Utills.getActiveProject
        Dim vcActPrj As VCProject = Utills.getActiveVCProject
        Dim prod As String = PrlEnv.getProduct(Nothing, False)
        If prod Is Nothing Then
            WriteLog("StartCreateQAProject: " & prod)
            Exit Sub
        End If
        Dim AcPrjCfg As Configuration = ActPrj.ConfigurationManager.ActiveConfiguration
        Dim actVCPrjConfig As VCConfiguration = vcActPrj.Configurations.Item(AcPrjCfg.ConfigurationName)
        Dim prjFile As String = vcActPrj.ProjectFile
        Dim srcFilter As String = PrlEnv.getSrcFilter(prod, False)
        Dim outPath As String = PrlEnv.getOutPath(prod)
        Dim tabSng As String = getTab()
        Dim tabID As String = getIndent()
        Dim cfgSng As String = actVCPrjConfig.Name
        Dim mpSng As String = Nothing
        Dim cpSng As String = Nothing
        Dim pcfSng As String = Nothing
        Dim qaSettings As New MySettings
        Dim snginc As String = ""
        Dim vsincSng As String = Nothing
        Try
            ' DocumentName must be set before MyGet so the settings are read from this product's
            ' qanet.cfg.
            qaSettings.DocumentName = PrlEnv.QANetPath & prod & "\qanet.cfg"
            ' In VB a String compared with Nothing by <> is compared with "", so an empty setting
            ' also leaves the variable Nothing and its option off the command line.
            If qaSettings.MyGet("TBCompiler.Text") <> Nothing Then
                cpSng = qaSettings.MyGet("TBCompiler.Text")
            End If
            WriteLog("Project Compiler Personality: " & cpSng)
            If qaSettings.MyGet("TBMessage.Text") <> Nothing Then
                mpSng = qaSettings.MyGet("TBMessage.Text")
            End If
            WriteLog("Project Msg Personality: " & mpSng)

            If qaSettings.MyGet("TBAdditionalVia.Text") <> Nothing Then
                pcfSng = qaSettings.MyGet("TBAdditionalVia.Text")
            End If
            ' Include directories are read from the Win32 platform only.
            Dim win32Platform As VCPlatform = vcActPrj.Platforms("Win32")
            snginc = win32Platform.IncludeDirectories
        Catch ex As Exception
            WriteLog(ex.ToString)
            MessageBox.Show(ex.ToString, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Example: product X, project "C:\a\b.vcproj", filter "*.c", out path "C:\out\" give X
        ' --vc "C:\a\b.vcproj" --ext "*.c" --op "C:\out". The trailing backslash is trimmed
        ' because a backslash before a closing quote would escape that quote in Windows
        ' command-line parsing.
        Dim argSng As String = prod & " --vc " & """" & prjFile & """" & " --ext " & """" & srcFilter & """" & " --op " & """" & outPath.TrimEnd("\"c) & """" & " "
        If mpSng <> Nothing Then
            argSng = argSng + " --mp" & " " & """" & mpSng & """" & " "
        End If
        If cpSng <> Nothing Then
            argSng = argSng + " --cp" & " " & """" & cpSng & """" & " "
        End If

        ' --pretok and --pcf are exclusive: a pretok product never gets the additional via file.
        If Utills.isPretok(prod) Then
            argSng = argSng + " --pretok "
        ElseIf pcfSng <> Nothing Then
            argSng = argSng + " --pcf" & " " & """" & pcfSng & """"
        End If
        ' Tab and indent sizes come from the C/C++ text editor settings and are not quoted; if a
        ' setting is absent, Nothing concatenates as "" and the option has no value.
        argSng = argSng + " --tab " & tabSng & " --id " & tabID & " --cfg " & """" & cfgSng & """"
        ' The same trailing-backslash trim as --op keeps the closing quote intact.
        argSng += " --sysinclude " & """" & snginc.TrimEnd("\"c) & """"

        ' --file with NetPers is added only when onlyNETPers is True.
        If onlyNETPers Then
            argSng = argSng + " --file " & """" & NetPers & """" & " "
        End If

        WriteLog("StartCreateQAProject: " & argSng)
        Dim gpProc As New System.Diagnostics.Process
        Dim exe As String = PrlEnv.QANetPath & "bin\ProjectConverterNET.exe"

        ' Nothing is launched unless setPrlEnv returns True for this process and product;
        ' otherwise the method ends without writing a project file or showing a message.
        If PrlEnv.setPrlEnv(gpProc, prod) Then
            ' Set before Start so OnProcessExit can still resolve the product if the active
            ' project changes meanwhile.
            prodOnExit = prod
            WriteLog("ProdOnExit generate prj: " & prodOnExit)
            gpProc.StartInfo.FileName = exe
            gpProc.StartInfo.Arguments = argSng
            gpProc.StartInfo.UseShellExecute = False
            gpProc.StartInfo.CreateNoWindow = True
            gpProc.StartInfo.RedirectStandardOutput = True
            gpProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' Exited is raised on a thread-pool thread, so OnProcessExit can run while this method
            ' is still logging.
            gpProc.EnableRaisingEvents = True
            AddHandler gpProc.Exited, AddressOf OnProcessExit
            WriteLog("Create project: " & gpProc.StartInfo.FileName & " " & gpProc.StartInfo.Arguments)
            gpProc.Start()
            ' Standard output is drained to the end before WaitForExit; waiting first could block
            ' both sides once the pipe buffer fills.
            WriteLog(gpProc.StandardOutput.ReadToEnd())
            gpProc.WaitForExit()
            WriteLog("Create project OK.")
        End If

    End Sub

    ''' <summary>
    ''' Returns the first TabSize value of the C/C++ text editor settings as text, or Nothing when
    ''' that property is not found.
    ''' </summary>
    Private Shared Function getTab() As String
        Dim tabSng As String = Nothing
        Dim OutProps As EnvDTE.Properties = oVB.Properties("TextEditor", "C/C++")
        For Each prp As EnvDTE.Property In OutProps
            If prp.Name = "TabSize" Then
                tabSng = prp.Value.ToString
                Return tabSng
            End If
        Next
        WriteLog("getTab: Tab added")
        Return tabSng
    End Function

    ''' <summary>
    ''' Same lookup as getTab, for IndentSize.
    ''' </summary>
    Private Shared Function getIndent() As String
        Dim tabIDSng As String = Nothing
        Dim OutProps As EnvDTE.Properties = oVB.Properties("TextEditor", "C/C++")
        Dim prp As EnvDTE.Property
        For Each prp In OutProps
            If prp.Name = "IndentSize" Then
                tabIDSng = prp.Value.ToString
                Return tabIDSng
            End If
        Next
        WriteLog("getIndent: Indent added")
        Return tabIDSng
    End Function

    ''' <summary>
    ''' Example: project "Foo", product "P", out path "C:\out\" give "C:\out\FooP\FooP_output\".
    ''' </summary>
    Private Shared Function getQAPrjOutPath(ByVal product As String) As String
        Dim vcAP As VCProject = Utills.getActiveVCProject
        Dim prjName As String = vcAP.Name & product
        Dim sngPath As String
        ' getOutPath's result is joined without a separator, so it must end in a backslash.
        sngPath = PrlEnv.getOutPath(product) & prjName & "\" & prjName & "_output\"
        WriteLog("getQAPrjOutPath(): " & sngPath)
        Return sngPath
    End Function

    ''' <summary>
    ''' Same folder scheme as getQAPrjOutPath; the file is "&lt;project&gt;&lt;product&gt;.prj"
    ''' inside "&lt;project&gt;&lt;product&gt;".
    ''' </summary>
    Public Shared Function getQAPrjName(ByVal product As String) As String
        Dim vcAP As VCProject = Utills.getActiveVCProject
        Dim prjName As String = vcAP.Name & product
        Dim sngPath As String
        sngPath = PrlEnv.getOutPath(product) & prjName & "\" & prjName & ".prj"
        WriteLog("getQAPrjName: " & sngPath)
        Return sngPath
    End Function

    ''' <summary>
    ''' Entry point for the ResultsBuild, StartQA and AnalyseProject commands: makes sure a project
    ''' file exists, then dispatches on action if dlgRes is still Yes.
    ''' </summary>
    Public Shared Sub StartAction()
        action = DoAction
        Dim prod As String = PrlEnv.getProduct(Nothing, False)
        ' With no product every command button is disabled except ReleaseFlexlm, and the status
        ' bar is cleared.
        If prod Is Nothing Then
            Connect.mcbAnalyseBuild.Enabled = False
            Connect.mcbConfigureQA.Enabled = False
            Connect.mcbGenerateProject.Enabled = False
            Connect.mcbReleaseFlexlm.Enabled = True
            Connect.mcbResultsBuild.Enabled = False
            Connect.mcbStartQA.Enabled = False
            Connect.mcbStopAnalysis.Enabled = False
            Connect.mcbAnalyseFile.Enabled = False
            Connect.mcbResultsFile.Enabled = False
            Dim statusBar As EnvDTE.StatusBar = oVB.StatusBar
            statusBar.Text = ""

            WriteLog("StartAction: " & action & " No product.")
        Else
            ' modeView and projQA are taken before GenerateQAProject, from the same active project
            ' and product.
            Dim modeView As String = Utills.getModeView(prod)
            Dim actProj As Project = Utills.getActiveProject
            Dim projQA As String = getQAPrjName(prod)
            GenerateQAProject()
            ' dlgRes is No only when the user declined to create a missing project file.
            If dlgRes = DialogResult.Yes Then
                Select Case action
                    Case "ResultsBuild"
                        ProjectDisplay(modeView)
                    Case "StartQA"
                        StartQA(projQA)
                    Case "AnalyseProject"
                        ProjectDisplay(modeView, "AnalyseProject")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs qaw.exe on the project file, feeds its output to the Output pane and task list, and
    ''' returns after the process ends. Inside this method action names the optional parameter,
    ''' which shadows the shared field.
    ''' </summary>
    Private Shared Sub ProjectDisplay(ByVal modeView As String, Optional ByVal action As String = Nothing)
        Dim prjDspProc As New System.Diagnostics.Process

        Dim SngProd As String = PrlEnv.getProduct(Nothing, False)
        If SngProd Is Nothing Then
            WriteLog("ProjectDisplay: Cannot get product!" & SngProd)
            Exit Sub
        End If

        ' The result is only checked after open documents are saved, so they are saved even when
        ' the environment cannot be set.
        Dim EnvCheck As Boolean = PrlEnv.setPrlEnv(prjDspProc, SngProd)
        ' Example: "C:\out\FooP\FooP_output\PrjdspResult.html"; OnProcessExit builds the same path
        ' to link it.
        Dim LogFile As String = getQAPrjOutPath(SngProd) & "PrjdspResult.html"
        Dim newOutWin As Boolean = False

        Utills.SaveOpenDocuments(oVB)
        WriteLog(modeView & " for " & SngProd)
        WriteLog("Set PRl Environment")
        If EnvCheck Then
            WriteLog("Environment set OK")
            Utills.ClearOutputWindow(SngProd)
            WriteLog("Clear Output Window for: " & SngProd)
            Dim isThread As Boolean = False
            Try
                Dim BasePath As String = PrlEnv.QANetPath
                Dim viaFile As String = """" & BasePath & SngProd & "\additionalOptions.via"""
                Dim prjdspExe As String = """" & BasePath & "bin\qaw.exe"""
                ' Stored with its quotes exactly as given to StartInfo.FileName, so
                ' OnProcessExit's string comparison matches.
                qawFileName = prjdspExe
                Dim prjdspPath As String = PrlEnv.getProductPath(SngProd) & "bin\prjdsp"

                prjDspProc.StartInfo.FileName = prjdspExe

                ' StopTimer is queued on the thread pool, so it may run after this method has
                ' moved on.
                ThreadPool.QueueUserWorkItem(New WaitCallback( _
                AddressOf Timers.StopTimer), SngProd)
                WriteLog("Analyse File: stop timer")

                ' This overwrites the parameter, not the shared field, so the value passed in is
                ' replaced by DoAction before it is tested.
                action = DoAction
                Dim qaOptions As String
                ' AnalyseProject runs qaw with -mode depend and flags isAnalysing for
                ' Licence.Lock; every other action uses -mode none.
                If action = "AnalyseProject" Then
                    qaOptions = " -mode depend "
                    isAnalysing = True
                Else
                    qaOptions = " -mode none "
                    isAnalysing = False
                End If
                WriteLog("Action: " & action)

                Dim prjDspModeRes As String
                Dim prjdspArgs As String
                ' Only the -disp view writes an HTML report and sets newOutWin, which turns on
                ' task-list parsing of the output.
                If modeView = " -disp " Then
                    prjDspModeRes = " -ehtml "
                    ' Spaces in the report path are escaped with a backslash by EmbededSpaces so
                    ' the -glob value keeps it as one path.
                    Dim tmpHtml As String = " -glob " & """" & prjdspPath & "#%Q -html+ %P+ %L+  > " & EmbededSpaces(LogFile) & """"
                    prjdspArgs = SngProd + " -plog  " & tmpHtml & qaOptions & prjDspModeRes & " -disp -m+  " & """" & getQAPrjName(SngProd) & """"
                    newOutWin = True
                Else
                    ' Other views pass modeView itself as the option.
                    prjdspArgs = SngProd + " -plog  " & modeView & qaOptions & " " & """" & getQAPrjName(SngProd) & """"
                End If
                ' TempVia, the product's additionalOptions.via and the CMA option are appended to
                ' both forms.
                prjdspArgs = prjdspArgs & Utills.TempVia(SngProd, True) & " -via " & viaFile
                prjdspArgs = prjdspArgs + Utills.getCmaOption(SngProd)
                WriteLog("qaw args: " & prjdspArgs)
                prjDspProc.StartInfo.Arguments = prjdspArgs
                prjDspProc.StartInfo.UseShellExecute = False
                prjDspProc.StartInfo.CreateNoWindow = True
                prjDspProc.StartInfo.RedirectStandardOutput = True
                prjDspProc.StartInfo.RedirectStandardError = True
                prjDspProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                prjDspProc.EnableRaisingEvents = True
                ' The same handler as the converter; OnProcessExit uses qawFileName to tell them
                ' apart.
                AddHandler prjDspProc.Exited, AddressOf OnProcessExit

                WriteLog("Analysing Project process: " & prjDspProc.StartInfo.FileName & " " & prjDspProc.StartInfo.Arguments)

                'create output window
                AddQAPane(SngProd & " Output", False)
                Dim acSln As Solution = oVB.Solution
                Dim acPrj As Project = Utills.getActiveProject
                Dim prjCfg As String = "----- " & SngProd & " analysis started: Project: "
                prjCfg = prjCfg & acPrj.Name & ", Configuration: "
                prjCfg = prjCfg & acPrj.ConfigurationManager.ActiveConfiguration.ConfigurationName
                prjCfg = prjCfg & " " & acPrj.ConfigurationManager.ActiveConfiguration.PlatformName & " -----" & vbCrLf
                WriteToQAPane(SngProd & " Output", prjCfg)

                ' Unlock gets the isAnalysing value that Lock got: OnProcessExit may clear the shared
                ' flag before Unlock.
                Dim lockedAnalysing As Boolean = isAnalysing
                ' qaw.exe is started only if the licence can be locked; otherwise the timers are
                ' restarted without running anything.
                If Licence.Lock(SngProd, isAnalysing) Then
                    WriteLog("Licence is locked, start analysing")
                    prodOnExit = SngProd
                    WriteLog("ProdOnExit analysing: " & prodOnExit)
                    prjDspProc.Start()
                    WriteLog("Analyse Process started.")
                    ' Old task-list items are deleted only once the process has started.
                    DeleteTaskListItems(SngProd)
                    WriteLog("Delete task List Items")

                    Dim prjDspOutput As StreamReader = prjDspProc.StandardOutput
                    Dim prjDspError As StreamReader = prjDspProc.StandardError
                    Dim errRead As Tasks.Task(Of String) = prjDspError.ReadToEndAsync()
                    Dim tskId As Integer = 0
                    ' Reset so the tskNo > 0 test after the loop reflects only this run.
                    tskNo = 0
                    Dim line As String = prjDspOutput.ReadLine
                    WriteLog("Reading output...")
                    ' Reading stops at end of output or when thrRunning turns False; And evaluates
                    ' both sides on each pass.
                    While Not line Is Nothing And thrRunning
                        WriteToQAPane(SngProd & " Output", line)
                        If newOutWin Then
                            line = LTrim(line)
                            ' Leading spaces are removed so LinePutTaskList sees the message text;
                            ' a positive id marks a line that becomes a task.
                            tskId = LinePutTaskList(line)
                            If line <> "" And tskId > 0 Then
                                WriteTLPane(SngProd, line)
                                ' Each task line reassigns the WithEvents field, so PaneUpdated
                                ' then calls AddTLIcon for this pane.
                                outWinEvents = oVB.Events.OutputWindowEvents(SngProd & " Output")
                            End If
                        End If
                        line = prjDspOutput.ReadLine
                    End While

                    ' Standard error is read meanwhile, so that neither pipe fills and stalls qaw.exe.
                    Dim stdErr As String = errRead.Result
                    If stdErr <> Nothing Then
                        WriteToQAPane(SngProd & " Output", vbCrLf & stdErr)
                    End If
                    prjDspError.Close()
                    prjDspOutput.Close()
                    WriteLog("Analyse Prj: Messages from standard error: " & stdErr)

                    ' Flushing happens only when the loop produced at least one task.
                    If newOutWin And tskNo > 0 Then
                        FlushTaskListItems()
                    End If

                    ' The licence is unlocked before the timers restart and before WaitForExit,
                    ' once the output has ended.
                    Licence.Unlock(SngProd, lockedAnalysing)
                    WriteLog("Licence unlocked")
                    isAnalysing = False
                    ThreadPool.QueueUserWorkItem(New WaitCallback( _
                       AddressOf Timers.RunTimer), SngProd)

                    WriteLog("Restart Timer")
                    ' Standard output is already at its end, so this only waits for the process to
                    ' finish; ExitCode can be read only afterwards.
                    prjDspProc.WaitForExit()
                    WriteLog("Analyse Project exit code: " & prjDspProc.ExitCode)
                Else
                    ' {0:n1} shows the version with one decimal, e.g. 7 gives "7.0".
                    MessageBox.Show("Unable to obtain the license for: " & SngProd & " " & String.Format("{0:n1}", Licence.verSng) & "!", _
                    "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Connect.mcbAnalyseBuild.Enabled = True
                    DeleteTaskListItems(SngProd)
                    ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf Timers.RunTimer), SngProd)
                End If
            Catch ex As InvalidOperationException
                WriteLog(ex.ToString)
                MessageBox.Show(ex.Message, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Connect.mcbAnalyseBuild.Enabled = True
            End Try
        Else
            WriteLog("Cannot initialise tool: env var could not be set.")
            MessageBox.Show("Cannot initialise tool: env var could not be set.", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Connect.mcbAnalyseBuild.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Handles the exit of both the converter and qaw.exe on a thread-pool thread, resetting
    ''' buttons and state for the finished run.
    ''' </summary>
    Private Shared Sub OnProcessExit(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myProcess As System.Diagnostics.Process = CType(sender, System.Diagnostics.Process)

        ' Reads the command current at exit time, which may differ from the one that launched the
        ' process.
        action = DoAction

        WriteLog("OnProcessExit>Action: " & action)
        WriteLog("OnProcessExit>Finish process: " & myProcess.StartInfo.FileName)
        Dim product As String = PrlEnv.getProduct(Nothing, False)
        WriteLog("ProdOnExit exit proc: " & prodOnExit)
        ' With no remembered product and none from the active project, only the buttons are reset.
        If prodOnExit.Equals("") And product Is Nothing Then
            WriteLog("OnProcessExit: " & product)
            Connect.mcbStopAnalysis.Enabled = False
            Connect.mcbAnalyseBuild.Enabled = True
            Connect.mcbResultsBuild.Enabled = True
            Exit Sub
        End If
        ' Falls back to the product recorded at launch when the active project yields none.
        If product Is Nothing Then
            product = prodOnExit
            WriteLog("OnProcessExit> produc is empty, use prodOnExit: " & prodOnExit)
        End If
        WriteLog("OnProcessExit: Project Wide Analysis: Action: " & action)

        If Not action.Equals("GenerateProject") Then
            ' A converter exit under a command other than GenerateProject matches none of the
            ' branches, and only prodOnExit is cleared below.
            If myProcess.StartInfo.FileName = qawFileName Then
                WriteLog(myProcess.StartInfo.FileName)
                Connect.mcbStopAnalysis.Enabled = False
                Connect.mcbAnalyseBuild.Enabled = True
                Connect.mcbResultsBuild.Enabled = True
                Dim modeView As String = Utills.getModeView(product)
                Dim logFile As String = getQAPrjOutPath(product) & "PrjdspResult.html"
                isAnalysing = False
                WriteLog("OnProcessExit> exit code: " & myProcess.ExitCode)
                ' The report link is written only for the -disp view, exit code 0 and an existing
                ' HTML file.
                If modeView = " -disp " And myProcess.ExitCode = 0 Then
                    If File.Exists(logFile) Then
                        WriteToQAPane(product & " Output", "Results in " & """" & "file://" & logFile & """")
                        WriteLog("OnProcessExit: Results in " & """" & "file://" & logFile & """")
                    End If
                End If
            End If
        Else
            ' Under GenerateProject this confirms creation, whichever process exited.
            MessageBox.Show("Project File " & "'" & getQAPrjName(product) & "' created.", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Cleared so the next exit without an active product takes the early return above.
        prodOnExit = ""

    End Sub

    ''' <summary>
    ''' Raised for the pane last assigned to outWinEvents in ProjectDisplay.
    ''' </summary>
    Public Shared Sub outWinEvents_PaneUpdated(ByVal op As OutputWindowPane) Handles outWinEvents.PaneUpdated
        AddTLIcon(op)
    End Sub

    ''' <summary>
    ''' Puts a backslash before each space, e.g. "C:\My Out\a b.html" becomes "C:\My\ Out\a\
    ''' b.html"; a string without spaces, including "", comes back unchanged.
    ''' </summary>
    Private Shared Function EmbededSpaces(ByVal str As String) As String
        Dim strArr As String() = str.Split(" "c)
        str = strArr(0)
        Dim i As Integer
        ' The loop runs once per space: Split gives one more part than there are spaces.
        For i = 0 To strArr.Length - 2
            str = str + "\ " + strArr(i + 1)
        Next
        Return str
    End Function

    ''' <summary>
    ''' Starts the product's GUI executable, with the project file as its argument when one is
    ''' given.
    ''' </summary>
    Private Shared Sub StartQA(Optional ByVal projQA As String = Nothing)
        Dim product As String = PrlEnv.getProduct(Nothing, False)
        Dim prodPath As String = PrlEnv.getProductPath(product)
        Dim qacExe As String = Nothing
        Dim qacAProc As New System.Diagnostics.Process
        ' Any product string other than "QAC" gets qacppanl.exe.
        If product = "QAC" Then
            qacExe = prodPath & "bin\qacanl.exe"
        Else
            qacExe = prodPath & "bin\qacppanl.exe"
        End If
        ' Quoted so a path with spaces stays one argument; Nothing or "" both skip this, since <>
        ' Nothing also matches "".
        If projQA <> Nothing Then
            projQA = """" & projQA & """"
        End If
        ' The GUI is started without an Exited handler and is not waited for.
        System.Diagnostics.Process.Start(qacExe, projQA)
        WriteLog("QA GUI started for: " & product & ControlChars.CrLf & projQA)
    End Sub
   
End Class
