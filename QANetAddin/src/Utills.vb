' Keeps the add-in's command bar buttons in step with what is selected in the IDE, and builds
' per-product command-line options and a temporary via file from the settings stored in each
' product's qanet.cfg. buttonsEnable must run first: it assigns the shared WithEvents fields,
' which hooks the solution and selection handlers. Each handler disables every button and then
' calls logicEnable, which turns buttons back on from the selection, the compiler tool's CompileAs
' setting and which product versions PrlEnv reports. The option helpers read settings through
' MySettings from paths built by joining PrlEnv.QANetPath directly with a product folder, so
' QANetPath has to end in a path separator. Failures are mostly logged through Connect.WriteLog
' and turned into False, "" or Nothing rather than thrown.
Imports System.Resources
Imports System.Reflection
Imports Microsoft.VisualStudio.VCProjectEngine
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports Extensibility
Imports EnvDTE

Public Class Utills


    ''' <summary>
    ''' Assigning this field in buttonsEnable is what attaches itemSelectionChanged_OnChange through
    ''' its Handles clause; until then selection changes are not seen.
    ''' </summary>
    Public Shared WithEvents itemSelectionChanged As EnvDTE.SelectionEvents
    ''' <summary>
    ''' buttonsEnable assigns the same SolutionEvents object to this field and to solClosed, so one
    ''' field serves the Opened handler and the other the AfterClosing handler.
    ''' </summary>
    Public Shared WithEvents solOpened As EnvDTE.SolutionEvents
    Public Shared WithEvents solClosed As EnvDTE.SolutionEvents


    ''' <summary>
    ''' Returns True only when a solution is open and the first active project is exposed as a
    ''' VCProject. As a side effect it enables or disables the toolbar to match, so callers do not
    ''' have to.
    ''' </summary>
    Public Shared Function CheckSolutionOpen(ByRef oVB As DTE, Optional ByVal save As Boolean = True) As Boolean
        Dim oSol As Solution
        Dim Project As EnvDTE.Project
        Dim VCProject As VCProject
        Dim res As Boolean


        oSol = oVB.Solution
        res = False
        If oSol.IsOpen Then
            Try
                Project = getActiveProject()
                ' getActiveVCProject returns Nothing both when no project is active and when the
                ' project is not a VC project, so both cases take the Else branch.
                VCProject = getActiveVCProject()
                If Not VCProject Is Nothing Then
                    Connect.WriteLog("CheckSolutionOpen: VC++ project open.")
                    res = True
                    ShowHideToolbar(True)
                Else
                    Connect.WriteLog("CheckSolutionOpen: This is not a VC++ project.")
                    ShowHideToolbar(False)
                    res = False
                End If

            Catch e As Exception
                ' Any exception from the IDE calls above is treated the same as a non-VC++
                ' project: buttons disabled, result False.
                Connect.WriteLog("CheckSolutionOpen: This is not a VC++ project." & vbCrLf & e.ToString())
                ShowHideToolbar(False)
                res = False
                Exit Function
            End Try
        Else
            Connect.WriteLog("CheckSolutionOpen:No solution is open.")
            ShowHideToolbar(False)
            res = False
            Exit Function
        End If
        Return res
    End Function


    ''' <summary>
    ''' Only changes Enabled; the buttons stay on the bar either way. The stop-analysis button is
    ''' set to disabled whatever show is. An exception stops the remaining assignments and is only
    ''' logged.
    ''' </summary>
    Public Shared Sub ShowHideToolbar(ByVal show As Boolean)
        Try
            Connect.mcbAnalyseFile.Enabled = show
            Connect.mcbAnalyseBuild.Enabled = show
            Connect.mcbResultsFile.Enabled = show
            Connect.mcbResultsBuild.Enabled = show
            Connect.mcbStopAnalysis.Enabled = False
            Connect.mcbConfigureQA.Enabled = show
            Connect.mcbStartQA.Enabled = show
            Connect.mcbGenerateProject.Enabled = show
            Connect.mcbReleaseFlexlm.Enabled = show
            If show Then
                Connect.WriteLog("The toolbar is displayed")
            Else : Connect.WriteLog("The toolbat is hidden")
            End If

        Catch e As Exception
            Connect.WriteLog("ShowHideToolbar: " & e.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Stops at the first unsaved document and asks the user once. Answering Yes saves every open
    ''' document through SaveAll, not only that one. The log line is reached only when no document
    ''' was unsaved. Documents is 1-based.
    ''' </summary>
    Public Shared Sub SaveOpenDocuments(ByRef oVB As DTE)
        Dim i As Integer
        Dim docSaved As Boolean = False
        For i = 1 To oVB.Documents.Count
            If Not oVB.Documents.Item(i).Saved Then
                docSaved = True
                If MessageBox.Show("Some files have been changed. Do you want to save them?", "QA C/C++ VS .NET Integration", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    oVB.Documents.SaveAll()
                End If
                Exit Sub
            End If
        Next i
        Connect.WriteLog("Saved open documents.")

    End Sub

    ''' <summary>
    ''' A project file marked read-only is never saved. The File.SaveAll command saves everything
    ''' open in the IDE, not only prj.
    ''' </summary>
    Public Shared Sub SaveActiveProject(ByRef prj As EnvDTE.Project)
        Try
            Dim attributes As FileAttributes
            Dim isReadOnly As Boolean = False
            attributes = File.GetAttributes(prj.FullName)
            ' The flag test yields a nonzero value when ReadOnly is set, and the conversion to
            ' Boolean makes any nonzero value True; e.g. Archive|ReadOnly (&H21) And ReadOnly
            ' (&H1) gives 1, so isReadOnly is True.
            isReadOnly = (attributes And System.IO.FileAttributes.ReadOnly)
            If Not prj.Saved And Not isReadOnly Then
                Connect.oVB.ExecuteCommand("File.SaveAll", "")
                Connect.WriteLog("Saved project.")
            End If
        Catch e As Exception
            Connect.WriteLog(e.ToString())
            MessageBox.Show(e.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Sets up event handling and the starting button state: hooks the three event fields, disables
    ''' every button, then lets logicEnable enable the ones that fit the current selection.
    ''' </summary>
    Public Shared Sub buttonsEnable()
        Try

            Dim SolEvents As EnvDTE.Events
            Dim SelItem As EnvDTE.SelectedItem
            Dim SelItems As EnvDTE.SelectedItems
            SolEvents = Connect.oVB.Events
            SelItems = Connect.oVB.SelectedItems
            ' SelectedItems is 1-based; only the first selected item is used to decide the button
            ' state.
            SelItem = SelItems.Item(1)
            ' Assigning the WithEvents fields attaches the methods in this class that declare
            ' Handles for them.
            itemSelectionChanged = SolEvents.SelectionEvents
            solClosed = SolEvents.SolutionEvents
            solOpened = SolEvents.SolutionEvents

            Connect.mcbAnalyseBuild.Enabled = False
            Connect.mcbAnalyseFile.Enabled = False
            Connect.mcbConfigureQA.Enabled = False
            Connect.mcbGenerateProject.Enabled = False
            Connect.mcbReleaseFlexlm.Enabled = False
            Connect.mcbResultsBuild.Enabled = False
            Connect.mcbResultsFile.Enabled = False
            Connect.mcbStartQA.Enabled = False
            Connect.mcbStopAnalysis.Enabled = False
            Connect.WriteLog("Buttons Enable")
            logicEnable(SelItems, SelItem)
        Catch ex As Exception
            Connect.WriteLog("Buttons Enable:" & ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the solution has closed: disables every button, removes both products' task list
    ''' items and output panes, and ends any running QANetConfig processes. All steps share one Try,
    ''' so an exception skips the steps after it.
    ''' </summary>
    Public Shared Sub solClosed_OnChange() Handles solClosed.AfterClosing
        Try
            Connect.mcbAnalyseBuild.Enabled = False
            Connect.mcbAnalyseFile.Enabled = False
            Connect.mcbConfigureQA.Enabled = False
            Connect.mcbGenerateProject.Enabled = False
            Connect.mcbReleaseFlexlm.Enabled = False
            Connect.mcbResultsBuild.Enabled = False
            Connect.mcbResultsFile.Enabled = False
            Connect.mcbStartQA.Enabled = False
            Connect.mcbStopAnalysis.Enabled = False
            CommandsQA.DeleteTaskListItems("QAC")
            CommandsQA.DeleteTaskListItems("QACPP")
            RemoveOutputWindow("QAC")
            RemoveOutputWindow("QACPP")
            Dim process As System.Diagnostics.Process
            Dim processes As System.Diagnostics.Process()

            ' GetProcessesByName takes the name without the .exe extension and returns an empty
            ' array when none are running, in which case the loop does nothing.
            processes = System.Diagnostics.Process.GetProcessesByName("QANetConfig")
            For Each process In processes
                process.Kill()
            Next process
        Catch ex As Exception
            Connect.WriteLog("solClosed_OnChange: " & ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The pane name is prod followed by " Output"; for example, prod "QAC" gives the pane "QAC
    ''' Output". The inner Try means a missing pane is only logged and does not reach the outer
    ''' handler.
    ''' </summary>
    Public Shared Sub ClearOutputWindow(ByVal prod As String)
        Try
            Dim outputWindow As OutputWindow
            Dim outputWindowPane As OutputWindowPane
            Dim outputWindowPanes As OutputWindowPanes
            Dim window As EnvDTE.Window

            window = Connect.oVB.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
            outputWindow = DirectCast(window.Object, OutputWindow)
            outputWindowPanes = outputWindow.OutputWindowPanes
            Try
                outputWindowPane = outputWindowPanes.Item(prod & " Output")
                outputWindowPane.Clear()
            Catch e As Exception
                Connect.WriteLog("Output Window not cleared")
            End Try

            Connect.WriteLog("ClearOutputWindow for " + prod)
        Catch ex As Exception
            Connect.WriteLog("ClearOutputWindow: " & ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Clears the product's pane and then closes the whole Output tool window, not only that pane.
    ''' The window lookup sits outside any Try, so failures there go to the caller.
    ''' </summary>
    Public Shared Sub RemoveOutputWindow(ByVal prod As String)
        Dim outputWindow As OutputWindow
        Dim outputWindowPane As OutputWindowPane
        Dim outputWindowPanes As OutputWindowPanes
        Dim window As EnvDTE.Window
        Dim line As String

        window = Connect.oVB.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
        outputWindow = DirectCast(window.Object, OutputWindow)
        outputWindowPanes = outputWindow.OutputWindowPanes
        line = prod & " Output"
        Try
            outputWindowPane = outputWindowPanes.Item(line)
            outputWindowPane.Clear()


        Catch ex As Reflection.TargetInvocationException
            ' Errors of this type go to the console and not to the add-in log.
            Console.WriteLine("RemoveOutputWindow: " & prod & vbCrLf & ex.ToString())

        Catch ex As Exception
            Connect.WriteLog("RemoveOutputWindow: " & ex.ToString())
        End Try
        ' Runs whether or not the pane was found, because it comes after the Try.
        window.Close(vsSaveChanges.vsSaveChangesPrompt)
        Connect.WriteLog("Remove output window: " & prod)
    End Sub
    ''' <summary>
    ''' Decides the button state after the caller has disabled everything. When CheckSolutionOpen
    ''' fails it has already disabled the toolbar, and nothing more is done. Otherwise the active
    ''' configuration's compiler tool and the two product versions are checked. Then one of four
    ''' selection cases applies: the solution node, the project root, a project folder, or a file.
    ''' Only the first item of the selection is considered.
    ''' </summary>
    Private Shared Sub logicEnable(ByVal SelItems As EnvDTE.SelectedItems, ByVal SelItemObj As EnvDTE.SelectedItem)
        If CheckSolutionOpen(Connect.oVB, False) Then
            Dim configuration As VCConfiguration
            Dim compileAs As String
            Dim cl As VCCLCompilerTool
            Dim activeConfig As EnvDTE.Configuration
            Dim productQAC As String
            Dim productQACPP As String
            ' A product version of Nothing is treated throughout this method as that product being
            ' unavailable.
            productQAC = PrlEnv.QACVersion
            productQACPP = PrlEnv.QACPPVersion
            Dim vcproject As VCProject
            Dim testCompile As String
            Dim srcFilterQAC As String
            Dim srcFilterQACPP As String
            Dim srcFilters As String
            Dim extension As String
            Dim project As EnvDTE.Project
            Dim vcfiles As IVCCollection
            Dim file As VCFile
            Dim vct As VCCLCompilerTool
            Dim fileConfig As VCFileConfiguration
            project = getActiveProject()
            vcproject = getActiveVCProject()
            activeConfig = project.ConfigurationManager.ActiveConfiguration
            ' The VC configuration is looked up by the name of the solution's active
            ' configuration, so the names must match.
            configuration = vcproject.Configurations.Item(activeConfig.ConfigurationName)
            cl = configuration.Tools("VCCLCompilerTool")
            ' No compiler tool covers projects without a C/C++ compile step. That case, or having
            ' neither product, leaves every button disabled.
            If cl Is Nothing Or (productQAC Is Nothing And productQACPP Is Nothing) Then
                Connect.WriteLog("Logic enable: case makefile/utils")
                ShowHideToolbar(False)
                Exit Sub
            Else
                ' The enum name as text, e.g. "compileAsDefault", "compileAsC" or
                ' "compileAsCPlusPlus", is compared as a string further down.
                compileAs = cl.CompileAs.ToString()
            End If
            ' With neither a project nor a project item, the solution node is selected, and only
            ' the release button is left usable.
            If (SelItemObj.Project Is Nothing And SelItemObj.ProjectItem Is Nothing) Then
                ShowHideToolbar(False)
                Connect.mcbReleaseFlexlm.Enabled = True
                Connect.WriteLog("Logic enable: case Solution is selected: " & compileAs & " qac=" & productQAC & " qacpp=" & productQACPP)
            ElseIf (SelItemObj.ProjectItem Is Nothing And Not SelItemObj.Project Is Nothing) AndAlso (Not SelItemObj.Project.ConfigurationManager Is Nothing) Then
                Connect.mcbAnalyseFile.Enabled = False
                Connect.mcbResultsFile.Enabled = False
                Connect.mcbAnalyseBuild.Enabled = True
                Connect.mcbResultsBuild.Enabled = True
                Connect.mcbConfigureQA.Enabled = True
                Connect.mcbGenerateProject.Enabled = True
                Connect.mcbReleaseFlexlm.Enabled = True
                Connect.mcbStartQA.Enabled = True
                Connect.mcbStopAnalysis.Enabled = False
                ' And binds tighter than Or, so this holds for default compilation with both
                ' products present, for C with the C product missing, or for C++ with the C++
                ' product missing. For example, compileAs "compileAsCPlusPlus" with a C++ version
                ' present fails the test, and the buttons set above stay enabled.
                If (compileAs = "compileAsDefault" And (Not productQAC = Nothing) And (Not productQACPP = Nothing) Or (compileAs = "compileAsC" And productQAC Is Nothing Or compileAs = "compileAsCPlusPlus" And productQACPP Is Nothing)) Then
                    Connect.mcbAnalyseFile.Enabled = False
                    Connect.mcbResultsFile.Enabled = False
                    Connect.mcbAnalyseBuild.Enabled = False
                    Connect.mcbResultsBuild.Enabled = False
                    Connect.mcbConfigureQA.Enabled = False
                    Connect.mcbGenerateProject.Enabled = False
                    Connect.mcbReleaseFlexlm.Enabled = True
                    Connect.mcbStartQA.Enabled = False
                    Connect.mcbStopAnalysis.Enabled = False
                End If
                Connect.WriteLog("Logic enable: project root is selected: " & compileAs & " qac=" & productQAC & " qacpp=" & productQACPP)
            ElseIf (SelItemObj.Project Is Nothing And Not SelItemObj.ProjectItem Is Nothing) AndAlso SelItemObj.ProjectItem.ConfigurationManager Is Nothing Then
                Connect.mcbAnalyseFile.Enabled = False
                Connect.mcbResultsFile.Enabled = False
                Connect.mcbAnalyseBuild.Enabled = True
                Connect.mcbResultsBuild.Enabled = True
                Connect.mcbConfigureQA.Enabled = True
                Connect.mcbGenerateProject.Enabled = True
                Connect.mcbReleaseFlexlm.Enabled = True
                Connect.mcbStartQA.Enabled = True
                Connect.mcbStopAnalysis.Enabled = False
                If (compileAs = "compileAsDefault" And (Not productQAC = Nothing) And (Not productQACPP = Nothing) Or (compileAs = "compileAsC" And productQAC Is Nothing Or compileAs = "compileAsCPlusPlus" And productQACPP Is Nothing)) Then
                    Connect.mcbAnalyseFile.Enabled = False
                    Connect.mcbResultsFile.Enabled = False
                    Connect.mcbAnalyseBuild.Enabled = False
                    Connect.mcbResultsBuild.Enabled = False
                    Connect.mcbConfigureQA.Enabled = False
                    Connect.mcbGenerateProject.Enabled = False
                    Connect.mcbReleaseFlexlm.Enabled = True
                    Connect.mcbStartQA.Enabled = False
                    Connect.mcbStopAnalysis.Enabled = False
                End If
                Connect.WriteLog("Logic enable: project folder is selected: " & compileAs & " qac=" & productQAC & " qacpp=" & productQACPP)
            ElseIf (SelItemObj.Project Is Nothing And Not SelItemObj.ProjectItem Is Nothing) AndAlso (Not SelItemObj.ProjectItem.ConfigurationManager Is Nothing) Then
                srcFilterQAC = PrlEnv.getSrcFilter("QAC", False)
                srcFilterQACPP = PrlEnv.getSrcFilter("QACPP", False)
                srcFilters = srcFilterQAC & ";" & srcFilterQACPP
                ' The VC project comes from the item's own containing project, not from the active
                ' project, so the file is found in the project that holds it.
                vcproject = SelItemObj.ProjectItem.ContainingProject.Object
                vcfiles = vcproject.Files
                file = vcfiles.Item(SelItemObj.Name)
                extension = file.Extension
                Try
                    ' A file whose configuration tool is not a compiler tool makes the cast or the
                    ' property access fail, and the catch keeps the project-level setting by
                    ' leaving testCompile as Nothing.
                    fileConfig = file.FileConfigurations.Item(activeConfig.ConfigurationName)
                    vct = CType(fileConfig.Tool, VCCLCompilerTool)
                    testCompile = vct.CompileAs.ToString()
                Catch ex As Exception
                    Connect.WriteLog("Logic enable:" & SelItemObj.Name & " cannot be compiled")
                    testCompile = Nothing
                End Try
                ' A per-file setting overrides the project's; e.g. a file set to
                ' compileAsCPlusPlus in a compileAsC project is judged by the C++ case.
                If Not testCompile Is Nothing And Not testCompile = compileAs Then compileAs = testCompile
                ' Everything except release is reset first, so when no Case matches or the
                ' extension fails the filter, the file commands stay disabled.
                Connect.mcbAnalyseBuild.Enabled = False
                Connect.mcbAnalyseFile.Enabled = False
                Connect.mcbConfigureQA.Enabled = False
                Connect.mcbGenerateProject.Enabled = False
                Connect.mcbResultsBuild.Enabled = False
                Connect.mcbResultsFile.Enabled = False
                Connect.mcbStartQA.Enabled = False
                Connect.mcbStopAnalysis.Enabled = False
                Connect.mcbReleaseFlexlm.Enabled = True
                Select Case (compileAs)

                    Case "compileAsDefault"
                        ' Either product is enough if it is present and its source filter accepts
                        ' the file's extension.
                        If (((Not productQAC Is Nothing) And PrlEnv.extInSrcFilter(extension, srcFilterQAC)) Or ((Not productQACPP Is Nothing) And PrlEnv.extInSrcFilter(extension, srcFilterQACPP))) Then
                            Connect.mcbAnalyseFile.Enabled = True
                            Connect.mcbResultsFile.Enabled = True
                            Connect.mcbAnalyseBuild.Enabled = True
                            Connect.mcbResultsBuild.Enabled = True
                            Connect.mcbConfigureQA.Enabled = True
                            Connect.mcbGenerateProject.Enabled = True
                            Connect.mcbReleaseFlexlm.Enabled = True
                            Connect.mcbStartQA.Enabled = True
                            Connect.mcbStopAnalysis.Enabled = False
                            Connect.WriteLog("Logic enable: " & SelItemObj.Name & " " & compileAs & " qac = " & productQAC & " qacpp = " & productQACPP)
                        End If
                    Case "compileAsC"
                        ' Only the C product and its filter are checked here; the C++ filter plays
                        ' no part.
                        If (Not productQAC Is Nothing) And PrlEnv.extInSrcFilter(extension, srcFilterQAC) Then
                            Connect.mcbAnalyseBuild.Enabled = True
                            Connect.mcbConfigureQA.Enabled = True
                            Connect.mcbGenerateProject.Enabled = True
                            Connect.mcbReleaseFlexlm.Enabled = True
                            Connect.mcbResultsBuild.Enabled = True
                            Connect.mcbStartQA.Enabled = True
                            Connect.mcbStopAnalysis.Enabled = False
                            Connect.mcbAnalyseFile.Enabled = True
                            Connect.mcbResultsFile.Enabled = True
                            Connect.WriteLog("Logic enable: " & SelItemObj.Name & " " & compileAs & " qac = " & productQAC & " qacpp = " & productQACPP)
                        End If
                    Case "compileAsCPlusPlus"
                        ' The mirror of the C case, using only the C++ product and its filter.
                        If (Not productQACPP Is Nothing) And PrlEnv.extInSrcFilter(extension, srcFilterQACPP) Then
                            Connect.mcbAnalyseBuild.Enabled = True
                            Connect.mcbConfigureQA.Enabled = True
                            Connect.mcbGenerateProject.Enabled = True
                            Connect.mcbReleaseFlexlm.Enabled = True
                            Connect.mcbResultsBuild.Enabled = True
                            Connect.mcbStartQA.Enabled = True
                            Connect.mcbStopAnalysis.Enabled = False
                            Connect.mcbAnalyseFile.Enabled = True
                            Connect.mcbResultsFile.Enabled = True
                            Connect.WriteLog("Logic enable: " & SelItemObj.Name & " " & compileAs & " qac = " & productQAC & " qacpp = " & productQACPP)
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty selection returns before the reset, leaving the buttons as they were. Otherwise all
    ''' buttons are disabled first, because some branches of logicEnable only turn buttons on and
    ''' would leave state from the previous selection.
    ''' </summary>
    Public Shared Sub itemSelectionChanged_OnChange() Handles itemSelectionChanged.OnChange
        Dim SelItems As EnvDTE.SelectedItems
        Dim SelItem As EnvDTE.SelectedItem
        SelItems = Connect.oVB.SelectedItems
        If SelItems.Count = 0 Then Exit Sub
        SelItem = SelItems.Item(1)
        Connect.mcbAnalyseBuild.Enabled = False
        Connect.mcbConfigureQA.Enabled = False
        Connect.mcbGenerateProject.Enabled = False
        Connect.mcbReleaseFlexlm.Enabled = False
        Connect.mcbResultsBuild.Enabled = False
        Connect.mcbStartQA.Enabled = False
        Connect.mcbStopAnalysis.Enabled = False
        Connect.mcbAnalyseFile.Enabled = False
        Connect.mcbResultsFile.Enabled = False
        Connect.WriteLog("itemSelectionChanged_OnChange() " & SelItem.Name)
        logicEnable(SelItems, SelItem)
    End Sub

    ''' <summary>
    ''' Same reset-then-decide order as the selection handler. There is no empty-selection check
    ''' before Item(1).
    ''' </summary>
    Public Shared Sub solutionOpened_OnOpen() Handles solOpened.Opened
        Dim SelItems As EnvDTE.SelectedItems
        Dim SelItem As EnvDTE.SelectedItem
        SelItems = Connect.oVB.SelectedItems
        SelItem = SelItems.Item(1)
        Connect.mcbAnalyseBuild.Enabled = False
        Connect.mcbConfigureQA.Enabled = False
        Connect.mcbGenerateProject.Enabled = False
        Connect.mcbReleaseFlexlm.Enabled = False
        Connect.mcbResultsBuild.Enabled = False
        Connect.mcbStartQA.Enabled = False
        Connect.mcbStopAnalysis.Enabled = False
        Connect.mcbAnalyseFile.Enabled = False
        Connect.mcbResultsFile.Enabled = False
        Connect.WriteLog("Solution opened: " & SelItem.Name)
        logicEnable(SelItems, SelItem)
    End Sub

    ''' <summary>
    ''' The three display settings are checked in order, and the first one set wins. Returns Nothing
    ''' when product is Nothing or none is set, and also after an error, which is shown to the user.
    ''' Each option keeps its surrounding spaces so callers can concatenate it directly.
    ''' </summary>
    Public Shared Function getModeView(ByVal product As String) As String
        Dim view As String
        Dim set1 As MySettings
        set1 = New MySettings
        view = Nothing
        Try
            Connect.WriteLog("ModeView: " & product)
            If Not product Is Nothing Then
                set1.DocumentName = PrlEnv.QANetPath & product & "\qanet.cfg"
                If CBool(set1.MyGet("RBMsgBrw.Checked")) Then
                    view = " -view "
                ElseIf CBool(set1.MyGet("RBMsgVS.Checked")) Then
                    view = " -disp "
                ElseIf CBool(set1.MyGet("RBHtml.Checked")) Then
                    view = " -pdspd "
                End If
            End If
        Catch e As Exception
            Connect.WriteLog(e.ToString())
            MessageBox.Show(e.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
        Return view
    End Function

    ''' <summary>
    ''' With prjOptions True, only returns the option string, e.g. header warnings off, diagnostics
    ''' on and include hierarchy off give " -hdr+ -su 0-7 -n 1599 ". Otherwise it writes one option
    ''' or -via reference per line to a via file with a fixed name in the temp folder, overwriting
    ''' any earlier run, and returns that file's path.
    ''' </summary>
    Public Shared Function TempVia(ByVal product As String, Optional ByVal prjOptions As Boolean = False) As String
        Dim fName As String = ""
        Dim viaFile As String = ""
        Dim FileColl As New System.CodeDom.Compiler.TempFileCollection
        Dim set1 As MySettings
        set1 = New MySettings
        ' GetTempPath ends in a backslash, so plain concatenation gives a valid file path.
        viaFile = System.IO.Path.GetTempPath() & "_QAConfigNET.temp.via"
        fName = System.IO.Path.GetTempPath() & "_qanet.temp.p_a"
        FileColl.AddFile(viaFile, True)
        FileColl.AddFile(fName, True)
        Dim FileW As System.IO.StreamWriter = Nothing
        Try
            Connect.WriteLog("TempVia: " & product)
            If Not product Is Nothing Then
                Dim mess, compilerPers As String
                Dim hdrOpt As String = ""
                Dim diag As String = ""
                Dim addOpt As String
                set1.DocumentName = PrlEnv.QANetPath & product & "\qanet.cfg"
                ' The spaces around each option are there for the concatenated prjOptions result;
                ' line-by-line writing trims them.
                If CBool(set1.MyGet("CBHdrWarning.Checked")) Then hdrOpt = " -hdr- " Else hdrOpt = " -hdr+ "
                If CBool(set1.MyGet("CBDiagMode.Checked")) Then diag = "-su 0-7"
                If prjOptions Then
                    Return hdrOpt & diag & getInclHstOption(product)
                Else
                    If Not System.IO.File.Exists(viaFile) Then
                        System.IO.File.Delete(viaFile)
                    End If
                    ' Append is False, so the file is rewritten from the start; Encoding.Default
                    ' is the system ANSI code page.
                    FileW = New System.IO.StreamWriter(viaFile, False, System.Text.Encoding.Default)
                    GenerateProject.StartCreateQAProject(True, fName)
                    ' A -via line for the generated project file is written only if fName is
                    ' non-empty after the call.
                    If Not fName.Equals("") Then
                        FileW.WriteLine("-via " & Chr(34) & fName & Chr(34))
                    End If
                    ' Empty setting values are skipped; paths are wrapped in double quotes
                    ' (Chr(34)) so paths with spaces survive.
                    mess = set1.MyGet("TBMessage.Text")
                    If Not mess.Equals("") Then
                        FileW.WriteLine("-via " & Chr(34) & mess & Chr(34))
                    End If
                    compilerPers = set1.MyGet("TBCompiler.Text")
                    If Not compilerPers.Equals("") Then
                        FileW.WriteLine("-via " & Chr(34) & compilerPers & Chr(34))
                    End If
                    FileW.WriteLine(hdrOpt.Trim())
                    ' When diagnostics mode is off, this writes an empty line.
                    FileW.WriteLine(diag.Trim())
                    If isHMWarnings(product) Then FileW.WriteLine("-hmw+")
                    FileW.WriteLine(getInclHstOption(product).TrimStart)
                    addOpt = PrlEnv.QANetPath & product & "\additionalOptions.via"
                    ' additionalOptions.via is always referenced, whether or not it exists.
                    FileW.WriteLine("-via " & Chr(34) & addOpt & Chr(34))
                    FileW.Close()
                    Connect.WriteLog("Created via file: " & viaFile)
                End If
            End If
            ' viaFile is returned even when product is Nothing and nothing was written. ""
            ' signals failure.
            Return viaFile
        Catch e As Exception
            ' Closing here keeps a failed write from holding the file open.
            If FileW IsNot Nothing Then FileW.Close()
            Connect.WriteLog(e.ToString())
            MessageBox.Show("Cannot create temporary file", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' When the CMA setting is checked, returns one -canal option per AnalysisExe entry from the
    ''' product's ini file; e.g. entries a and b give ` -canal "a"  -canal "b" `. Returns "" when
    ''' the setting is off or product is Nothing, and Nothing after an error.
    ''' </summary>
    Public Shared Function getCmaOption(ByVal product As String) As String
        Dim result As String
        Dim set1 As New MySettings
        result = ""
        Dim al As ArrayList
        Dim i As Integer
        Dim e As Exception
        Try
            Connect.WriteLog("CmaOption: " & product)
            If Not product Is Nothing Then
                set1.DocumentName = PrlEnv.QANetPath & product & "\qanet.cfg"
                If CBool(set1.MyGet("CBCMA.Checked")) Then
                    al = getProjectAnalysis(product)
                    If Not al Is Nothing Then
                        For i = 0 To al.Count - 1
                            result = result & " -canal " & Chr(34) & al.Item(i).ToString() & Chr(34) & " "
                        Next i
                    End If
                    Return result
                End If
            End If
        Catch e
            Connect.WriteLog(e.ToString())
            MessageBox.Show(e.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The product comparison ignores case; any product other than QAC uses the C++ ini file. The
    ''' list returned is never Nothing. Read errors are swallowed, so a missing ini file gives an
    ''' empty list or whatever was read before the error.
    ''' </summary>
    Private Shared Function getProjectAnalysis(ByVal product As String) As ArrayList
        Dim al As New ArrayList
        Dim iniFile As String
        Connect.WriteLog("ProjectAnalysis: " & product)
        If Not product Is Nothing Then
            If product.ToUpper = "QAC" Then
                iniFile = PrlEnv.QACVar("QACBIN") & "qac.ini"
            Else
                iniFile = PrlEnv.QACPPVar("QACPPBIN") & "qacpp.ini"
            End If

            Try
                Dim sr As StreamReader = New StreamReader(iniFile)
                Dim line As String
                line = sr.ReadLine()
                While Not line Is Nothing
                    ' Comparison binds tighter than Not, so this is Not (line = ""), and And
                    ' evaluates both sides.
                    If Not line = "" And line.StartsWith("AnalysisExe") Then
                        Dim i As Integer
                        ' Takes everything after the first '='; e.g. "AnalysisExe=tool" gives
                        ' "tool". Lines without '=' or with an empty value are skipped.
                        i = line.IndexOf("="c)
                        If i >= 0 Then
                            line = line.Substring(i + 1)
                            If line <> "" Then
                                al.Add(line)
                            End If
                        End If
                    End If
                    line = sr.ReadLine()
                End While
                sr.Close()
            Catch e As Exception
            End Try
        End If
        Return al
    End Function

    ''' <summary>
    ''' Returns " -n 1599 " when the include-hierarchy setting reads False, and "" when it is True,
    ''' when product is Nothing or after an error.
    ''' </summary>
    Public Shared Function getInclHstOption(ByVal product As String) As String
        Dim includeHierarchicString As String
        Dim set1 As New MySettings
        includeHierarchicString = ""
        Try
            If Not product Is Nothing Then
                set1.DocumentName = PrlEnv.QANetPath & product & "\qanet.cfg"
                If Not Convert.ToBoolean(set1.MyGet("CBInclHst.Checked")) Then
                    includeHierarchicString = " -n 1599 "
                End If
            End If
        Catch e As Exception
            Connect.WriteLog(e.ToString())
            MessageBox.Show(e.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
        Return includeHierarchicString
    End Function

    ''' <summary>
    ''' ActiveSolutionProjects holds the projects selected in Solution Explorer; the first one is
    ''' taken. Returns Nothing when the array is empty or the call fails.
    ''' </summary>
    Public Shared Function getActiveProject() As EnvDTE.Project
        Dim oA As Array
        Dim activeProjectExt As EnvDTE.Project = Nothing
        Try
            oA = Connect.oVB.ActiveSolutionProjects
            If oA.Length > 0 Then
                activeProjectExt = oA.GetValue(0)
            End If
        Catch ex As Exception
            Connect.WriteLog("Cannot obtain active project!" & vbCrLf & ex.ToString())
            Return Nothing
        End Try
        Return activeProjectExt
    End Function

    Public Shared Function getActiveVCProject() As VCProject
        Dim oA As Array
        Dim activeVCProject As VCProject = Nothing
        Try
            oA = Connect.oVB.ActiveSolutionProjects
            If oA.Length > 0 Then
                ' The .object access is late-bound; assigning a non-VC automation object to the
                ' VCProject variable throws, which the catch turns into Nothing.
                Dim testObj As Object = oA.GetValue(0).object
                activeVCProject = testObj
            End If
        Catch ex As Exception
            Connect.WriteLog("Active Project is not a VC project: " & ex.ToString())
            Return Nothing
        End Try

        Return activeVCProject
    End Function

    ''' <summary>
    ''' Stores the product name under bin\QANetConfig.exe.config; getProductHeaders reads the same
    ''' key back.
    ''' </summary>
    Public Shared Sub saveProductHeaders(ByVal product As String)
        Try
            Dim set1 As MySettings
            Dim path As String = PrlEnv.QANetPath()
            set1 = New MySettings
            set1.DocumentName = path & "bin\QANetConfig.exe.config"
            set1.Save_Config_Parameter("ProductForHeaders.Text", product, set1.DocumentName)
        Catch e As Exception
            Connect.WriteLog("Cannot Save Product for Headers: " & vbCrLf & e.ToString())
            Exit Sub
        End Try
    End Sub

    Public Shared Function getProductHeaders() As String
        Dim result As String = Nothing
        Try
            Dim set1 As MySettings
            Dim path As String = PrlEnv.QANetPath()
            set1 = New MySettings
            ' Windows paths are case-insensitive, so this names the same file saveProductHeaders
            ' writes.
            set1.DocumentName = path & "bin\QANETConfig.exe.config"
            result = set1.MyGet("ProductForHeaders.Text")
        Catch ex As Exception
            Connect.WriteLog("Cannot obtain product for headers!" & vbCrLf & ex.ToString())
            Return result
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The match with "QAC" is case-sensitive, and any other non-Nothing product reads the qacpp
    ''' folder. Nothing gives False without reading.
    ''' </summary>
    Public Shared Function isAnalysingHdr(ByVal product As String) As Boolean
        Dim result As Boolean = False
        Try
            If Not product Is Nothing Then
                Dim set1 As New MySettings
                Dim path As String = PrlEnv.QANetPath()
                If product.Equals("QAC") Then
                    set1.DocumentName = path + "qac\qanet.cfg"
                Else
                    set1.DocumentName = path + "qacpp\qanet.cfg"
                End If
                result = Convert.ToBoolean(set1.MyGet("CBAnalyseHdr.Checked"))
            End If
        Catch ex As Exception
            Connect.WriteLog("Cannot set is analysing headers!" & vbCrLf & ex.ToString())
            Return result
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Only "QACPP" reads a setting; any other product returns False. A Nothing product throws on
    ''' Equals, which is logged and gives False.
    ''' </summary>
    Public Shared Function isHMWarnings(ByVal product As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim set1 As New MySettings
            Dim path As String = PrlEnv.QANetPath()
            If product.Equals("QACPP") Then
                set1.DocumentName = path + "qacpp\qanet.cfg"
                result = Convert.ToBoolean(set1.MyGet("HMWarnings.Checked"))
            End If
        Catch ex As Exception
            Connect.WriteLog("Cannot set hide macro warnings!" & vbCrLf & ex.ToString())
            Return result
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Works like isHMWarnings but reads the "Pretok" key. Errors give False without being logged.
    ''' </summary>
    Public Shared Function isPretok(ByVal product As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim set1 As New MySettings
            Dim path As String = PrlEnv.QANetPath()
            If product.Equals("QACPP") Then
                set1.DocumentName = path + "qacpp\qanet.cfg"
                result = Convert.ToBoolean(set1.MyGet("Pretok"))
            End If
        Catch ex As Exception
            Return result
        End Try
        Return result
    End Function
End Class
