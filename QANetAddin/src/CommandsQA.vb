' Runs the QA analyser on the source files selected in the IDE and routes its findings into the
' Output window and the Task List. doAction picks full analysis or results-only mode. AnalyseFile
' asks CreateFileList for one list file per product, where each source path follows an output
' directory built by CreateOutputDirectory and FindFileFolders, then starts qaw.exe once per list
' under a licence lock and reads its output line by line. Lines that LinePutTaskList marks as
' messages are parsed by WriteTLPane into the shared tsk, which AddTLIcon turns into a Task List
' item when the product's output pane updates, and FlushTaskListItems pushes the batch to the
' list. TaskNavigated jumps to the file, line and column of a clicked item, and StopAnalysis kills
' the analyser processes by name.
Imports System.Drawing
Imports System.IO
Imports System.Data.OleDb
Imports System.CodeDom.Compiler
Imports System.Windows.Forms
Imports QANetAddin.Connect
Imports Microsoft.Win32
Imports EnvDTE
Imports System.Threading
Imports System.runtime.InteropServices
Imports Microsoft.VisualStudio.VCProjectEngine

Public Class CommandsQA
#Region "private members"
    ''' <summary>
    ''' Holds one parsed analyser message. fileName keeps the (line,col) suffix after the path,
    ''' which TaskNavigated later splits off; an entry whose fileName, descrip and text are all
    ''' empty counts as already consumed.
    ''' </summary>
    Private Structure TaskMessage
        Dim text As String
        Dim priority As EnvDTE.vsTaskPriority
        Dim subcatg As String
        Dim icon As EnvDTE.vsTaskIcon
        Dim fileName As String
        Dim line As Integer
        Dim descrip As String
    End Structure
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to whatever source is assigned;
    ''' AddTLIcon and AnalyseFile reassign them, which moves the handlers to the new source.
    ''' </summary>
    Private Shared WithEvents taskListEvents As EnvDTE.TaskListEvents
    Private Shared WithEvents outWinEvents As EnvDTE.OutputWindowEvents
    ''' <summary>
    ''' Single shared message slot: WriteTLPane fills it, AddTLIcon consumes and blanks it, and
    ''' FlushTaskListItems blanks it at the end; a later parse overwrites a message that was not yet
    ''' consumed.
    ''' </summary>
    Private Shared tsk As TaskMessage
    Private Shared product As String
    ''' <summary>
    ''' Set to 1 by CreateFileList when a selected file has no configuration manager or product, or
    ''' belongs to a project other than the active one; AnalyseFile then disables the commands and
    ''' stops.
    ''' </summary>
    Private Shared resLists As Integer
#End Region
#Region "public vars"
    ''' <summary>
    ''' Loads a picture file into an OLE picture object returned through the IDispatch argument; the
    ''' result is an HRESULT where 0 means success, which AddTLIcon uses to choose between the
    ''' custom bitmap and the built-in icon.
    ''' </summary>
    Declare Auto Function OleLoadPictureFile Lib "oleaut32.dll" _
    (ByVal fileName As Object, _
      <MarshalAs(UnmanagedType.IDispatch)> ByRef ipictrueDisp As Object) As Integer
    ''' <summary>
    ''' Number of task items added since AnalyseFile reset it for the current list.
    ''' </summary>
    Public Shared tskNo As Integer = 0
    ''' <summary>
    ''' True while a full analysis is running; cleared by OnProcessExit and passed to the licence
    ''' calls.
    ''' </summary>
    Public Shared isAnalysing As Boolean = False
    Public Shared m_action As String = ""
#End Region

#Region "Analyse"
    ''' <summary>
    ''' Writes one list file per product in the temp folder and returns the lists that received at
    ''' least one file. For each selected project item of the active project, getProduct picks the
    ''' product and two lines are written: -op with the quoted output directory, then the quoted
    ''' source path. Each returned entry looks like QAC  "&lt;temp&gt;\_QACnet.lst"" (product, two
    ''' spaces, then the path in quotes plus an extra closing quote), which AnalyseFile splits apart
    ''' on the quote character.
    ''' </summary>
    Private Shared Function CreateFileList() As ArrayList
        Dim qacList As StreamWriter = Nothing
        Dim qacppList As StreamWriter = Nothing
        Dim fileLists As New TempFileCollection
        Dim qacFiles As Integer
        Dim qacppFiles As Integer
        Dim qac_version As String
        Dim qacpp_version As String
        Dim source_file As String
        Dim output_dir As String
        Dim proj As Project
        Dim QAFilesList As ArrayList
        Dim product As String
        Dim FileListFile As String
        Dim FileListFilePP As String
        Dim selItem As SelectedItem
        Dim selItemsTmp As SelectedItems

        qacFiles = 0
        qacppFiles = 0
        resLists = 0
        proj = getActiveProject()
        qac_version = QACVersion
        qacpp_version = QACPPVersion
        QAFilesList = New ArrayList()

        ' GetTempPath ends with a separator, so the names are appended directly; the same fixed
        ' names are used on every run, so a later run overwrites the earlier lists.
        FileListFile = Path.GetTempPath & "_QACnet.lst"
        FileListFilePP = Path.GetTempPath & "_QACPPnet.lst"

        fileLists.AddFile("_QACnet.lst", False)
        fileLists.AddFile("_QACPPnet.lst", False)

        Try
            ' A writer is opened only for a product whose version is set; otherwise it stays
            ' Nothing and that product's files are skipped in the loop below.
            If qac_version <> Nothing Then
                If File.Exists(FileListFile) Then
                    ' With append False an existing list is truncated and written in the system
                    ' default ANSI encoding, while CreateText in the other branch creates a new
                    ' UTF-8 file.
                    qacList = New StreamWriter(FileListFile, False, System.Text.Encoding.Default)
                Else
                    qacList = File.CreateText(FileListFile)
                End If
                WriteLog("Create file list: " & FileListFile)
            End If
        Catch ex As Exception
            ' A failure to open leaves the writer Nothing, so that product is left out of the
            ' result.
            WriteLog("Could not create file list: " & FileListFile)
            qacFiles = 0
        End Try
        Try
            If qacpp_version <> Nothing Then
                If File.Exists(FileListFilePP) Then
                    qacppList = New StreamWriter(FileListFilePP, False, System.Text.Encoding.Default)
                Else
                    qacppList = File.CreateText(FileListFilePP)
                End If
                WriteLog("Create file list: " & FileListFilePP)
            End If
        Catch ex1 As Exception
            WriteLog("Could not create file list: " & FileListFilePP)
            qacppFiles = 0
        End Try
        selItemsTmp = oVB.SelectedItems
        selItem = selItemsTmp.Item(1)
        ' Items whose Project is set are project nodes and are skipped; only project items are
        ' listed.
        For Each selItem In selItemsTmp
            If selItem.Project Is Nothing And Not (selItem.ProjectItem Is Nothing) Then
                product = getProduct(selItem, False)
                'Check if Selected Item belongs to active project
                If Not (selItem.ProjectItem.ConfigurationManager Is Nothing) And product <> Nothing And selItem.ProjectItem.ContainingProject.Name = proj.Name Then
                    source_file = selItem.ProjectItem.FileNames(1)
                    ' Computed before the product checks, so the directory is created even when
                    ' that product's writer is Nothing.
                    output_dir = CreateOutputDirectory(product, selItem, source_file)
                    If product = "QAC" And qacList IsNot Nothing Then
                        ' Each source file gets its own -op line, so every file's results go to a
                        ' directory that mirrors its folder in the project.
                        qacList.WriteLine("-op " & ChrW(34) & output_dir & ChrW(34))
                        qacList.WriteLine(ChrW(34) & source_file & ChrW(34))
                        qacFiles = qacFiles + 1
                    End If
                    If product = "QACPP" And qacppList IsNot Nothing Then
                        qacppList.WriteLine("-op " & ChrW(34) & output_dir & ChrW(34))
                        qacppList.WriteLine(ChrW(34) & source_file & ChrW(34))
                        qacppFiles = qacppFiles + 1
                    End If
                Else
                    'If active project is null
                    resLists = 1
                End If
            End If
        Next
        ' Only the lists opened above are closed.
        If qacList IsNot Nothing Then
            qacList.Flush()
            qacList.Close()
        End If
        If qacppList IsNot Nothing Then
            qacppList.Flush()
            qacppList.Close()

        End If
        ' A list is returned only when at least one file was written to it, so a selection with no
        ' matching files yields an empty ArrayList.
        If qacFiles > 0 Then
            QAFilesList.Add("QAC  " & ChrW(34) & FileListFile & ChrW(34) & ChrW(34))
            WriteLog("Create File list: QAC  " & ChrW(34) & FileListFile & ChrW(34) & ChrW(34))
        End If
        If qacppFiles > 0 Then
            QAFilesList.Add("QACPP  " & ChrW(34) & FileListFilePP & ChrW(34) & ChrW(34))
            WriteLog("Create File list: QACPP  " & ChrW(34) & FileListFilePP & ChrW(34) & ChrW(34))

        End If
        CreateFileList = QAFilesList
    End Function
    ''' <summary>
    ''' AnalyseFile reads this once at its start to choose its mode; values other than AnalyseFile
    ''' and ResultsFile leave mode Nothing and the prompt text empty.
    ''' </summary>
    Public Shared Property doAction() As String
        Get
            doAction = m_action
        End Get
        Set(ByVal value As String)
            m_action = value
        End Set
    End Property
    ''' <summary>
    ''' Runs qaw.exe once per list from CreateFileList, writing its output to the product's pane
    ''' and, in the -disp view, its messages to the Task List. Each pass sets the process
    ''' environment, stops the product timer, takes the licence, starts the process, reads output
    ''' until it ends or Connect.thrRunning drops, then releases the licence, restarts the timer and
    ''' waits for exit. A failed environment setup ends the whole call, skipping the remaining
    ''' lists.
    ''' </summary>
    Public Shared Sub AnalyseFile()

        Dim doActionTmp As String = doAction

        Dim cnt As Integer
        Dim FileList As ArrayList
        Dim mode As String = Nothing
        Dim msgStartAnalysis As String = ""
        Dim fileList2 As String
        Dim sbar As EnvDTE.StatusBar
        Dim tmpFileName As String
        Dim runProcess As System.Diagnostics.Process
        Dim productPath As String
        Dim qaw_proj As String
        Dim qavia As String
        Dim view As String
        Dim stdoutput As System.IO.StreamReader
        Dim errOutput As System.IO.StreamReader
        Dim output As String
        Dim errored As String
        Dim lcnt As Integer
        Dim paneHeader As String
        Dim mProject As Project
        Dim qvSln As Solution
        Dim outWindowLis As Events
        Dim product As String

        ' AnalyseFile runs a full analysis; ResultsFile passes -mode none to show existing results
        ' only. isAnalysing is set accordingly before the licence is requested.
        Select Case doActionTmp
            Case "AnalyseFile"
                mode = "   "
                isAnalysing = True
                msgStartAnalysis = "analyse!"
            Case "ResultsFile"
                mode = " -mode none "
                isAnalysing = False
                msgStartAnalysis = "display results!"
        End Select
        WriteLog("Action: " & doActionTmp)
        'Create File List
        FileList = CreateFileList()

        ' The selection touched a file outside the active project or without a product, so every
        ' command except mcbReleaseFlexlm is disabled and nothing runs.
        If resLists = 1 Then
            mcbAnalyseBuild.Enabled = False
            mcbConfigureQA.Enabled = False
            mcbGenerateProject.Enabled = False
            mcbReleaseFlexlm.Enabled = True
            mcbResultsBuild.Enabled = False
            mcbStartQA.Enabled = False
            mcbStopAnalysis.Enabled = False
            mcbAnalyseFile.Enabled = False
            mcbResultsFile.Enabled = False
            sbar = oVB.StatusBar
            sbar.Text = ""
            WriteLog("No product for analysis. Toolbar was not correctly disable")
            Exit Sub
        End If
        ' No list was written, for example when no selected file maps to a product, so the user is
        ' asked to select a file.
        If FileList Is Nothing Or FileList.Count = 0 Then
            WriteLog("Analyse File: empty file list.Cannot initialize tool!")
            MessageBox.Show("Select a file to " & msgStartAnalysis, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Information)
            mcbAnalyseFile.Enabled = True
            Exit Sub
        End If
        ' canDelP makes the output window clear happen only once per call, before the first list;
        ' dispMode records whether the current list runs in the -disp view.
        Dim canDelP As Boolean = True
        Dim dispMode As Boolean = False

        ' Saving first means the analyser, which reads the files named in the lists, sees edits
        ' not yet written to disk.
        Call SaveOpenDocuments(oVB)

        WriteLog("Start analysing files from the filelist")

        For cnt = 0 To FileList.Count - 1

            If FileList(cnt) IsNot Nothing Then
                tmpFileName = CType(FileList(cnt), String)
                ' Splitting QAC  "<temp>\_QACnet.lst"" on the quote gives QAC with two spaces, the
                ' path, and two empty strings, so part 0 trimmed is the product and part 1 is the
                ' path, requoted for the command line.
                product = tmpFileName.Split(ChrW(34))(0).Trim(" "c)
                fileList2 = ChrW(34) & tmpFileName.Split(ChrW(34))(1) & ChrW(34)

                runProcess = New System.Diagnostics.Process()

                WriteLog("Set OBVITOR Environment")
                ' If the environment cannot be set, the Else branch shows an error and exits the
                ' sub, so later lists are not run.
                If setPrlEnv(runProcess, product) Then 'product

                    WriteLog("Environment set OK")
                    If canDelP Then
                        ClearOutputWindow(product)
                        WriteLog("Clear Output Window for: " & product)
                        canDelP = False
                    End If
                    Try

                        productPath = QANetPath
                        ' QANetPath must end with a separator for this to form a valid path, since
                        ' bin\qaw.exe is appended directly.
                        productPath = ChrW(34) & productPath & "bin\qaw.exe" & ChrW(34)
                        qavia = ChrW(34) & TempVia(product, False) & ChrW(34)
                        view = getModeView(product)
                        qaw_proj = Nothing

                        runProcess.StartInfo.FileName = productPath
                        ' The product timer is stopped on a thread-pool thread before the run and
                        ' restarted with RunTimer afterwards, in the licence-failure branch as
                        ' well.
                        ThreadPool.QueueUserWorkItem(AddressOf StopTimer, product)
                        WriteLog("Analyse File: stop timer")
                        ' Example with view -disp and mode of three spaces: QAC -plog  -disp
                        ' -via "<via>" -list "<list>", followed by -m+ because the view is -disp.
                        qaw_proj = product & " -plog  " & view & mode & " -via " & qavia & " -list " & fileList2

                        If view = " -disp " Then
                            qaw_proj = qaw_proj & " -m+ "
                            dispMode = True
                        Else
                            dispMode = False
                        End If

                        WriteLog("Argument analysis: " & qaw_proj)
                        runProcess.StartInfo.Arguments = qaw_proj

                        ' Redirecting the streams requires UseShellExecute False; with both
                        ' redirected and no window, all output arrives through the pipes read
                        ' below.
                        runProcess.StartInfo.UseShellExecute = False
                        runProcess.StartInfo.CreateNoWindow = True
                        runProcess.StartInfo.RedirectStandardOutput = True
                        runProcess.StartInfo.RedirectStandardError = True
                        runProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        ' EnableRaisingEvents is required for Exited to fire; OnProcessExit then
                        ' re-enables the commands and clears isAnalysing.
                        runProcess.EnableRaisingEvents = True
                        AddHandler runProcess.Exited, New EventHandler(AddressOf OnProcessExit)
                        WriteLog("Analysing file process: " & runProcess.StartInfo.FileName & " " & runProcess.StartInfo.Arguments)

                        ' The licence is taken before the process starts and released only
                        ' after its output has been read to the end, with the isAnalysing that
                        ' Lock got: OnProcessExit may clear the shared flag before that.
                        Dim lockedAnalysing As Boolean = isAnalysing
                        If Licence.Lock(product, isAnalysing) Then 'verific doar daca se poate obtine licenta sau nu
                            WriteLog("Licence is locked, start analysing")

                            ' Creates the product pane if missing and writes a header such as
                            ' ----- QAC analysis started: Project: App, Configuration: Debug Win32
                            ' -----.
                            AddQAPane(product & " Output")
                            qvSln = oVB.Solution
                            mProject = getActiveProject()
                            paneHeader = "----- " & product & " analysis started: Project: "
                            paneHeader = paneHeader & mProject.Name & ", Configuration: "
                            paneHeader = paneHeader & mProject.ConfigurationManager.ActiveConfiguration.ConfigurationName & " " & mProject.ConfigurationManager.ActiveConfiguration.PlatformName & " -----" & vbCrLf
                            WriteToQAPane(product & " Output", paneHeader)
                            runProcess.Start()

                            WriteLog("Analyse Process started.")
                            ' Old items of this product's category are removed before any new line
                            ' is read, so that category then holds only this run's messages.
                            Call DeleteTaskListItems(product)
                            WriteLog("Delete task List Items")
                            stdoutput = runProcess.StandardOutput
                            errOutput = runProcess.StandardError
                            Dim errRead As Tasks.Task(Of String) = errOutput.ReadToEndAsync()

                            lcnt = 0
                            ' Reset per list so the flush test below counts only this run's items.
                            tskNo = 0


                            output = stdoutput.ReadLine()
                            ' Reading stops at end of output or when Connect.thrRunning turns
                            ' false. Standard error is read meanwhile, so that neither pipe
                            ' fills and stalls the analyser.
                            Do While Not output Is Nothing And Connect.thrRunning
                                output = LTrim(output)
                                ' LinePutTaskList returns the 1-based position of a message marker
                                ' or 0, so lcnt > 0 means a warning, error or context line.
                                lcnt = LinePutTaskList(output)
                                If output <> "" Then

                                    WriteToQAPane(product & " Output", output)
                                    If lcnt > 0 And dispMode Then
                                        WriteTLPane(product, output)
                                        outWindowLis = oVB.Events
                                        ' Subscribing to the pane's events routes its PaneUpdated
                                        ' event to outWinEvents_PaneUpdated, which calls AddTLIcon
                                        ' to turn the tsk just filled by WriteTLPane into a task
                                        ' item.
                                        outWinEvents = outWindowLis.OutputWindowEvents(product & " Output")
                                    End If
                                End If

                                output = stdoutput.ReadLine()
                            Loop

                            ' Result blocks until standard error has been read to its end.
                            errored = errRead.Result
                            If errored <> Nothing Then
                                WriteToQAPane(product & " Output", vbCrLf & errored)
                            End If
                            WriteLog("Analyse File: Messages from standard error: " & errored)

                            errOutput.Close()
                            stdoutput.Close()

                            ' Items were added with FlushItem False, so they reach the Task List
                            ' only when FlushTaskListItems forces them there.
                            If dispMode And tskNo > 0 Then
                                Call FlushTaskListItems()
                                WriteLog("FlushTaskListItems")
                            End If
                            Licence.Unlock(product, lockedAnalysing)
                            WriteLog("Licence unlocked")
                            ThreadPool.QueueUserWorkItem(AddressOf RunTimer, product)
                            WriteLog("Restart Timer")
                            ' Called after the streams are drained and the licence released, so it
                            ' only waits for the process to finish and makes ExitCode readable.
                            runProcess.WaitForExit()
                            WriteLog("Analyse File exit code: " & runProcess.ExitCode)

                        Else
                            ' verSng is formatted with one decimal, so 5 shows as 5.0.
                            MessageBox.Show("Unable to obtain the license for: " & product & " " & String.Format("{0:n1}", Licence.verSng) & "!", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            mcbAnalyseFile.Enabled = True
                            Call DeleteTaskListItems(product)
                            ThreadPool.QueueUserWorkItem(AddressOf RunTimer, product)
                        End If
                    Catch excep As InvalidOperationException
                        ' Only InvalidOperationException is caught here; the command is re-enabled
                        ' and the loop moves on to the next list.
                        WriteLog(excep.ToString)
                        MessageBox.Show(excep.ToString, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        mcbAnalyseFile.Enabled = True
                    End Try

                Else
                    WriteLog("Cannot initialise tool: env var could not be set.")
                    MessageBox.Show("Cannot initialise tool!", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    mcbAnalyseFile.Enabled = True
                    Exit Sub
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Raised on a thread-pool thread when the analyser exits, since no SynchronizingObject is set,
    ''' and restores the commands for a new run.
    ''' </summary>
    Private Shared Sub OnProcessExit(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim p As System.Diagnostics.Process = CType(sender, System.Diagnostics.Process)
        mcbStopAnalysis.Enabled = False
        mcbAnalyseFile.Enabled = True
        mcbResultsFile.Enabled = True
        isAnalysing = False
    End Sub
#End Region
#Region "Output Window Pane"
    ''' <summary>
    ''' Gets or creates the named Output window pane: Item throws when no pane has that name and the
    ''' Catch adds it; the Output window is then activated.
    ''' </summary>
    Public Shared Sub AddQAPane(ByVal product As String, Optional ByVal forStop As Boolean = False)
        Dim chkdPan As Boolean
        Dim outputWindow As OutputWindow
        Dim DstrWindow As Window
        Dim outputWindowPane As OutputWindowPane
        Dim OutputWindowPanes As OutputWindowPanes

        chkdPan = True

        DstrWindow = oVB.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
        outputWindow = DstrWindow.Object
        OutputWindowPanes = outputWindow.OutputWindowPanes
        Try
            outputWindowPane = outputWindow.OutputWindowPanes.Item(product)
        Catch ex As Exception
            outputWindowPane = outputWindow.OutputWindowPanes.Add(product)
        End Try

        DstrWindow.Activate()
        WriteLog("Window pane added for: " & product)
    End Sub
    ''' <summary>
    ''' Appends the text and a line break to an existing pane; if AddQAPane has not created it, Item
    ''' throws and the error is logged and shown in a message box.
    ''' </summary>
    Public Shared Sub WriteToQAPane(ByVal product As String, ByVal text As String)
        Dim DstrWindow As Window
        Dim outputWindow As OutputWindow
        Dim OutputWindowPanes As OutputWindowPanes

        DstrWindow = oVB.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
        outputWindow = DstrWindow.Object
        Try
            OutputWindowPanes = outputWindow.OutputWindowPanes
            OutputWindowPanes.Item(product).Activate()
            OutputWindowPanes.Item(product).OutputString(text & vbCrLf)
        Catch ex As Exception
            WriteLog(ex.ToString)
            MessageBox.Show(ex.ToString, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
#Region "TaskList events and methods"
    ''' <summary>
    ''' Turns the message held in tsk into a Task List item in the category &lt;product&gt;
    ''' Analysis. The icon is the bitmap from the product's bin folder when OleLoadPictureFile
    ''' returns 0, otherwise the icon chosen by SetTaskMessage. tsk is blanked afterwards on both
    ''' the success and failure paths, so a repeated pane update adds nothing.
    ''' </summary>
    Public Shared Sub AddTLIcon(ByVal op As OutputWindowPane)
        Dim TaskIcon As String = PrlEnv.QANetPath & "bin\qa.bmp"
        Dim st As Object = Nothing
        Dim hr As Integer
        Dim subctg As String

        hr = OleLoadPictureFile(TaskIcon, st)

        Dim product As String = PrlEnv.getProduct(Nothing, False)
        subctg = product & " Analysis"
        Dim DstrWindow As Window
        Dim taskList As EnvDTE.TaskList
        Dim DstrItem As TaskItem
        DstrWindow = oVB.Windows.Item(EnvDTE.Constants.vsWindowKindTaskList)
        taskList = DstrWindow.Object
        Try
            ' All three fields empty means the slot was already consumed or the parse failed.
            If Not (tsk.fileName = "" And tsk.descrip = "" And tsk.text = "") Then
                If hr = 0 Then
                    ' FlushItem is False, so items are batched until FlushTaskListItems calls
                    ' ForceItemsToTaskList. Convert.ToInt16 throws for a line above 32767, and the
                    ' Catch then drops the item.
                    DstrItem = taskList.TaskItems.Add(subctg, " ", tsk.descrip, tsk.priority, st, True, tsk.fileName, Convert.ToInt16(tsk.line), True, False)
                Else
                    DstrItem = taskList.TaskItems.Add(subctg, " ", tsk.descrip, tsk.priority, tsk.icon, True, tsk.fileName, Convert.ToInt16(tsk.line), True, False)
                End If

                tskNo = tskNo + 1
                ' Subscribing to this category's events makes TaskListEvents_TaskNavigated handle
                ' clicks on these items.
                taskListEvents = oVB.Events.TaskListEvents(subctg)
            End If

            tsk.fileName = ""
            tsk.descrip = ""
            tsk.text = ""
        Catch ex As Exception
            tsk.fileName = ""
            tsk.descrip = ""
            tsk.text = ""
            WriteLog(ex.ToString)
        End Try

    End Sub
    Private Shared Function SetTaskMessage(ByVal subcatg As String, ByVal msg As String) As TaskMessage
        ' set the task message format here
        ' structure - <filename>(line,col): err no: Error description
        ' example - ESYIfrm.err.vb(66,38): error Q0017: First parameter name expected in 'Private WithEvents ...'
        Dim indx As Integer = -1
        ' This local hides the shared tsk; the caller stores the returned copy.
        Dim tsk As New TaskMessage
        Dim temp As String = ""
        Dim temp2 As String = ""
        Try
            ' parsing part
            ' get the filename of the task

            indx = msg.IndexOf(": ")

            tsk.fileName = msg.Substring(0, indx)
            tsk.descrip = msg.Substring(indx + 1).Trim
            ' set the topleft corner of the selected text as line and col for the navigation
            indx = tsk.fileName.LastIndexOf("("c)
            temp = tsk.fileName.Substring(indx + 1, tsk.fileName.LastIndexOf(","c) - indx - 1)
            tsk.line = Convert.ToInt16(temp)
            tsk.text = msg
            tsk.subcatg = subcatg

            ' Descriptions starting with error get the compile icon and high priority; warning and
            ' context lines get the user icon and medium priority.
            If (tsk.descrip.StartsWith("error")) Then
                tsk.icon = vsTaskIcon.vsTaskIconCompile
                tsk.priority = vsTaskPriority.vsTaskPriorityHigh
            Else
                tsk.icon = vsTaskIcon.vsTaskIconUser
                tsk.priority = vsTaskPriority.vsTaskPriorityMedium
            End If

        Catch ex As Exception
            tsk.fileName = ""
            tsk.descrip = ""
            tsk.text = ""
            WriteLog(ex.ToString)
        End Try
        Return (tsk)
    End Function
    ''' <summary>
    ''' Only parses the line into the shared tsk; the task item itself is added later by AddTLIcon
    ''' when the pane updates.
    ''' </summary>
    Public Shared Sub WriteTLPane(ByVal product As String, ByVal text As String)
        Dim DstrWindow As Window
        Dim TaskList As EnvDTE.TaskList
        Dim DstrItem As TaskItem = Nothing
        DstrWindow = oVB.Windows.Item(EnvDTE.Constants.vsWindowKindTaskList)

        TaskList = DstrWindow.Object
        Try
            Dim subCatg As String = product & " Analysis"
            tsk = SetTaskMessage(subCatg, text)

        Catch ex As Exception

            WriteLog(ex.ToString)
            MessageBox.Show(ex.ToString, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Removes every Task List item whose category is &lt;product&gt; Analysis and leaves other
    ''' categories alone.
    ''' </summary>
    Public Shared Sub DeleteTaskListItems(ByVal product As String)
        Try
            Dim DstrWindow As Window
            Dim TaskList As EnvDTE.TaskList
            Dim TaskItems As EnvDTE.TaskItems
            Dim Count As Integer
            Dim description As String
            Dim tName As String

            DstrWindow = oVB.Windows.Item(EnvDTE.Constants.vsWindowKindTaskList)

            TaskList = DstrWindow.Object
            TaskItems = TaskList.TaskItems
            If TaskItems Is Nothing Then
                Return
            End If
            Count = TaskItems.Count
            tName = product & " Analysis"
            If Count <> 0 Then
                ' The collection is 1-based and shrinks on Delete, so it is walked from the end:
                ' with three items, deleting item 2 moves item 3 down, which a forward walk would
                ' skip.
                For Count = Count To 1 Step -1
                    description = TaskItems.Item(Count).Category
                    If description = tName Then
                        TaskItems.Item(Count).Delete()
                    End If
                Next
            End If
            WriteLog("Task List Items deleted:" & tName)
        Catch ex As Exception
            WriteLog(ex.ToString)
            MessageBox.Show(ex.ToString, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the batched items to the Task List, shows it, and blanks tsk so a late pane update
    ''' adds nothing.
    ''' </summary>
    Public Shared Sub FlushTaskListItems()

        Dim DstrWindow As Window
        Dim TaskList As EnvDTE.TaskList
        Dim name As String = ""

        DstrWindow = oVB.Windows.Item(EnvDTE.Constants.vsWindowKindTaskList)
        TaskList = DstrWindow.Object
        TaskList.TaskItems.ForceItemsToTaskList()
        name = TaskList.DefaultCommentToken
        DstrWindow.Activate()
        tsk.fileName = ""
        tsk.descrip = ""
        tsk.text = ""
    End Sub
    ''' <summary>
    ''' Handles clicks on items of a subscribed category; items without a file name are left to the
    ''' IDE because NavigateHandled stays False.
    ''' </summary>
    Private Shared Sub TaskListEvents_TaskNavigated(ByVal TaskItem As EnvDTE.TaskItem, ByRef NavigateHandled As Boolean) Handles taskListEvents.TaskNavigated
        Dim DstrItem As EnvDTE.TaskItem
        Dim filename As String
        Dim txtWin As EnvDTE.TextWindow
        Dim Dw As Window
        Dim col As Integer
        Dim txtPan As EnvDTE.TextPane

        If TaskItem.FileName <> "" Then
            DstrItem = TaskItem
            filename = TaskItem.FileName
            ' FileName holds "path(line,col)" as set by SetTaskMessage. Cutting at the last
            ' "(" gives the path, and the text between the last "," and ")" gives the column.
            filename = Left(DstrItem.FileName, InStrRev(filename, "(") - 1)
            Try
                ' For a.c(66,38) the last , is at 7 and the last ) at 10, so Mid takes 2
                ' characters from 8, giving column 38; an ArgumentException from the conversion
                ' falls back to column 1.
                col = Convert.ToInt16(Mid(DstrItem.FileName, InStrRev(DstrItem.FileName, ",") + 1, InStrRev(DstrItem.FileName, ")") - InStrRev(DstrItem.FileName, ",") - 1))
            Catch ex As ArgumentException
                col = 1

            End Try

            ' Opens the file with the view kind given by this GUID and moves the selection to the
            ' item's line and column; NavigateHandled tells the IDE not to navigate on its own.
            Dw = oVB.ItemOperations.OpenFile(filename, "{7651A703-06E5-11D1-8EBD-00A0C90F26EA}")
            txtWin = Dw.Object
            txtPan = txtWin.ActivePane
            txtPan.Selection.MoveToLineAndOffset(DstrItem.Line, col, False)
            txtPan.Selection.OutlineSection()
            NavigateHandled = True
        End If
    End Sub
    ''' <summary>
    ''' Fires when the pane watched by outWinEvents receives text and converts the pending tsk into
    ''' a task item.
    ''' </summary>
    Private Shared Sub outWinEvents_PaneUpdated(ByVal op As OutputWindowPane) Handles outWinEvents.PaneUpdated
        AddTLIcon(op)
    End Sub
    ''' <summary>
    ''' Returns the 1-based position of the first marker found, checked in the order warning Q,
    ''' error Q, context Q, or 0 when none occurs; a.c(1,2): warning Q3: x returns 11.
    ''' </summary>
    Public Shared Function LinePutTaskList(ByVal line As String) As Integer
        '  It is not necessary to test whether errors are in documents of type
        '  Visual Basic or the TextEditor

        LinePutTaskList = 0
        Try
            LinePutTaskList = InStr(line, "warning Q")
            If LinePutTaskList > 0 Then
                Exit Function
            End If

            LinePutTaskList = InStr(line, "error Q")
            If LinePutTaskList > 0 Then
                Exit Function
            End If

            LinePutTaskList = InStr(line, "context Q")
            If LinePutTaskList > 0 Then
                Exit Function
            End If

        Catch tmpexp As ArgumentException
            WriteLog(tmpexp.ToString())
            LinePutTaskList = 0
            Exit Function
        End Try

    End Function
#End Region
#Region "Create Output directory for QA"

    ''' <summary>
    ''' Builds and creates the output directory for one source file. For project App, product QAC,
    ''' platform Win32, configuration Debug and a file in project folder src the result is
    ''' &lt;QACOUTPATH&gt;AppQAC\AppQAC_output\App_Win32Debug\src\. The base path from the product's
    ''' OUTPATH variable must end with a separator. When FindFileFolders returns Nothing, the &amp;
    ''' operator treats it as empty, so the path ends at the configuration level.
    ''' </summary>
    Private Shared Function CreateOutputDirectory(ByVal product As String, ByRef SelItem As SelectedItem, ByRef pattern As String) As String
        Dim fileFolders As String
        Dim qa_outpath As String = Nothing
        Dim fullOutpath As String
        Dim prjName As String = Nothing
        Dim pfName As String
        Dim activeCfgName As String
        Dim projects As ProjectItems
        Dim proj As ProjectItem = Nothing
        Dim activeCfg As EnvDTE.Configuration

        activeCfg = SelItem.ProjectItem.ConfigurationManager.ActiveConfiguration
        Select Case product
            Case "QAC"
                qa_outpath = QACVar("QACOUTPATH")
            Case "QACPP"
                qa_outpath = QACPPVar("QACPPOUTPATH")
        End Select

        prjName = SelItem.ProjectItem.ContainingProject.Name
        pfName = activeCfg.PlatformName
        activeCfgName = activeCfg.ConfigurationName
        projects = SelItem.ProjectItem.ContainingProject.ProjectItems
        'Locate file patern
        fileFolders = FindFileFolders(projects, pattern)

        fullOutpath = prjName & product & "\" & prjName & product & "_output\"
        fullOutpath = fullOutpath & prjName & "_" & pfName & activeCfgName & "\"
        fullOutpath = qa_outpath & fullOutpath & fileFolders

        ' CreateDirectory builds all missing levels at once; on failure the error is reported but
        ' the path is still returned and written to the list.
        Try
            If Directory.Exists(fullOutpath) Then
            Else
                Directory.CreateDirectory(fullOutpath)
            End If
        Catch ex As Exception
            WriteLog("Cannot create output directory for project " & ex.ToString)
            MessageBox.Show("Cannot create output directory for project " & ex.ToString, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        WriteLog("Create output path: " & fullOutpath)
        CreateOutputDirectory = fullOutpath
    End Function
    Private Shared Function FindFileFolders(ByRef projitems As ProjectItems, ByRef pattern As String) As String
        Dim sfolders As ProjectItems
        Dim foundFile As String = Nothing
        Dim pfile As String
        Dim nillValue As Boolean
        Dim prjItem As ProjectItem

        For Each prjItem In projitems
            pfile = prjItem.FileNames(0)
            If String.Compare(pattern, pfile, True) = 0 Then
                foundFile = ""
                Exit For
            Else
                sfolders = prjItem.ProjectItems
                nillValue = sfolders Is Nothing
                If nillValue = False Then
                    foundFile = FindFileFolders(sfolders, pattern)
                    If foundFile IsNot Nothing Then
                        foundFile = prjItem.Name & "\" & foundFile
                        Exit For
                    End If
                End If
            End If
        Next
        Return foundFile
    End Function
#End Region
#Region "Stop Analysis"
    ''' <summary>
    ''' Kills every running process named qaw, qac, qacpp or errdsp, whoever started them, then
    ''' writes a stop notice to the product pane and re-enables the analyse commands. Any exception
    ''' is logged and the remaining steps are skipped.
    ''' </summary>
    Public Shared Sub StopAnalysis()

        Dim prc As System.Diagnostics.Process
        Dim qawPro() As System.Diagnostics.Process
        Dim varPro() As System.Diagnostics.Process
        Dim varProPP() As System.Diagnostics.Process
        Dim prod As String

        Try
            WriteLog("Trying to stop analysis... ")
            qawPro = System.Diagnostics.Process.GetProcessesByName("qaw")
            varPro = System.Diagnostics.Process.GetProcessesByName("qac")
            varProPP = System.Diagnostics.Process.GetProcessesByName("qacpp")
            Dim errorProg() As System.Diagnostics.Process
            errorProg = System.Diagnostics.Process.GetProcessesByName("errdsp")

            For Each prc In qawPro
                prc.Kill()
            Next
            For Each prc In varPro
                prc.Kill()
            Next
            For Each prc In varProPP
                prc.Kill()
            Next
            For Each prc In errorProg
                prc.Kill()
            Next
            prod = getProduct(Nothing, False)
            AddQAPane(prod & " Output", True)
            ' Any product other than QAC gets the C++ notice.
            If prod = "QAC" Then
                WriteToQAPane(prod & " Output", vbCrLf & "QA C Analysis was stopped!!" & vbCrLf)
            Else
                WriteToQAPane(prod & " Output", vbCrLf & "QA C++ Analysis was stopped!!" & vbCrLf)
            End If
            WriteLog("Analysis stopped.")
            Dim tmpFiles As New TempFileCollection
            tmpFiles.Delete()
            mcbAnalyseFile.Enabled = True
            mcbAnalyseBuild.Enabled = True

        Catch e As Exception

            WriteLog("CommandsQA/ StopAnalysis: " & e.ToString())

        End Try
    End Sub


#End Region
End Class
