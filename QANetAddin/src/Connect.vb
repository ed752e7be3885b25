' Builds the add-in's toolbar inside the Visual Studio automation model and routes each button
' click to the analysis code. OnConnection opens an append-mode log and adds a temporary toolbar
' with nine icon buttons. It also restores the toolbar's saved placement from an XML file and, on
' first use flagged in the registry, writes default settings files. Each click handler sets the
' shared CommandsQA.doAction string, then hands work to CommandsQA or GenerateProject. Analysis
' and results actions run on a new background thread, and the handlers switch button Enabled
' states so Stop Analysis becomes usable. OnDisconnection saves the toolbar placement, deletes the
' buttons and toolbar, releases the licence and closes the log.
Option Strict Off
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

#Region " Read me for Add-in installation and setup information. "
' When run, the Add-in wizard prepared the registry for the Add-in.
' At a later time, if the Add-in becomes unavailable for reasons such as:
'   1) You have moved this project to a computer other than which is was originally created on.
'   2) You chose 'Yes' when presented with a message asking if you wish to remove the Add-in.
'   3) Registry corruption.
' you will need to re-register the Add-in by building the QAAddin project,
' by right clicking the project in the Solution Explorer, then choosing install.
#End Region

<ProgId("QANetAddin.Connect"), Guid("9030228B-33FF-467F-A5A8-046FB9179DFC")> _
Public Class Connect

    Implements Extensibility.IDTExtensibility2

    ''' <summary>
    ''' Supplies the button faces through its PictureBox images. OnConnection shows and hides it
    ''' before reading them and disposes it once every button has its face, so it serves only during
    ''' connection.
    ''' </summary>
    Dim frm As New frmPictures
    ''' <summary>
    ''' Handles clauses bind only to WithEvents fields, so each events object from
    ''' oVB.Events.CommandBarEvents is stored here for its button's Click handler below to fire.
    ''' </summary>
    Public WithEvents commandBarEvAnalyseFile As EnvDTE.CommandBarEvents
    Public WithEvents commandBarEvAnalyseBuild As EnvDTE.CommandBarEvents
    Public WithEvents commandBarEvResultsFile As EnvDTE.CommandBarEvents
    Public WithEvents commandBarEvResultsBuild As EnvDTE.CommandBarEvents
    Public WithEvents commandBarEvStopAnalysis As EnvDTE.CommandBarEvents
    Public WithEvents commandBarEvConfigureQA As EnvDTE.CommandBarEvents
    Public WithEvents commandBarEvStartQA As EnvDTE.CommandBarEvents
    Public WithEvents commandBarEvReleaseFlexlm As EnvDTE.CommandBarEvents
    Public WithEvents commandBarEvGenerateProject As EnvDTE.CommandBarEvents

    Private oAddin As EnvDTE.AddIn
    ''' <summary>
    ''' Set at the start of OnConnection and read by every handler and toolbar routine, so none of
    ''' them works before connection.
    ''' </summary>
    Public Shared oVB As EnvDTE.DTE
    Private g_licence As New Licence
    ''' <summary>
    ''' Opened in append mode with AutoFlush on, so each WriteLog line reaches the file at once;
    ''' closed only in OnDisconnection.
    ''' </summary>
    Public Shared logFile As StreamWriter
    ''' <summary>
    ''' Set True just before each background action starts and set False by Stop Analysis; the
    ''' handlers here only write it.
    ''' </summary>
    Public Shared thrRunning As Boolean = True
    ''' <summary>
    ''' Cleared when the log file cannot be opened, so WriteLog then skips writing instead of
    ''' locking and writing a writer that was never created.
    ''' </summary>
    Private Shared isLog As Boolean = True
    ''' <summary>
    ''' Holds the registry FirstTime value; only a value of 1 makes setPersDefault write default
    ''' settings.
    ''' </summary>
    Private Shared keyFirst As Integer = 0

    ''' <summary>
    ''' Created once in OnConnection; SaveToolbarPosition reads its RowIndex, Top and Left at
    ''' disconnection, so it must still exist then.
    ''' </summary>
    Public Shared TBar As Microsoft.Office.Core.CommandBar
    ''' <summary>
    ''' Each button control is kept so the click handlers can flip Enabled states and
    ''' OnDisconnection can delete it.
    ''' </summary>
    Public Shared mcbAnalyseFile As Microsoft.Office.Core.CommandBarControl
    Public Shared mcbAnalyseBuild As Microsoft.Office.Core.CommandBarControl
    Public Shared mcbResultsFile As Microsoft.Office.Core.CommandBarControl
    Public Shared mcbResultsBuild As Microsoft.Office.Core.CommandBarControl
    Public Shared mcbStopAnalysis As Microsoft.Office.Core.CommandBarControl
    Public Shared mcbConfigureQA As Microsoft.Office.Core.CommandBarControl
    Public Shared mcbStartQA As Microsoft.Office.Core.CommandBarControl
    Public Shared mcbReleaseFlexlm As Microsoft.Office.Core.CommandBarControl
    Public Shared mcbGenerateProject As Microsoft.Office.Core.CommandBarControl

    Private Kind As Byte
    Private commandBarControl As Microsoft.Office.Core.CommandBarControl

#Region "IDTExtensibility2 methods"
    ''' <summary>
    ''' OnBeginShutdown, OnAddInsUpdate and OnStartupComplete are required by IDTExtensibility2 but
    ''' need no work, since all setup is in OnConnection and all teardown in OnDisconnection.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        ' With Resume Next every teardown step still runs when an earlier one throws, for example
        ' when a button field is Nothing because its creation failed.
        On Error Resume Next
        '----------------------------------------------------
        'Save chnages in toolbar position
        '----------------------------------------------------
        SaveToolbarPosition()
        ' SaveToolbarPosition has already run because it reads TBar's position; buttons are
        ' deleted before the toolbar that holds them, and the toolbar before RemoveCommandBar.
        mcbAnalyseFile.Delete()
        mcbAnalyseBuild.Delete()
        mcbResultsFile.Delete()
        mcbResultsBuild.Delete()
        mcbStopAnalysis.Delete()
        mcbConfigureQA.Delete()
        mcbStartQA.Delete()
        mcbGenerateProject.Delete()
        mcbReleaseFlexlm.Delete()
        TBar.Delete()
        oVB.Commands.RemoveCommandBar(TBar)
        ' Passes True here, whereas the Release button handler passes False.
        Licence.releaseFlexLM(True)
        WriteLog("OnDisconnection")
        ' The last log line must come before Close; a later WriteLog with isLog still True would
        ' write to a closed writer.
        logFile.Close()
    End Sub

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        ' Every later call reaches the IDE through this shared reference.
        oVB = CType(application, EnvDTE.DTE)
        oAddin = CType(addInInst, EnvDTE.AddIn)

        '----------------------------------------------------
        'When added, this add-in settings to be loaded
        '----------------------------------------------------
        Try

            'folder & filename of the log file
            Try
                ' The path is built by plain concatenation, so PrlEnv.QANetPath must end with a
                ' directory separator; the same holds for every path built from it in this class.
                Dim filename As String = PrlEnv.QANetPath & "bin\AddInn.log"
                ' True appends to an existing log instead of overwriting it, and Encoding.Default
                ' writes in the system's ANSI code page.
                logFile = New StreamWriter(filename, True, System.Text.Encoding.Default)
                logFile.AutoFlush = True
                isLog = True
            Catch ex As Exception
                ' A log that cannot be opened only turns logging off; the rest of connection still
                ' runs.
                isLog = False
            End Try

            '----------------------------------------------------
            'toolbar Pictures vissible from Imagelist control
            '----------------------------------------------------
            frm.Show()
            frm.Hide()

            '----------------------------------------------------
            'toolbar and button created
            '----------------------------------------------------
            CreateOfficeToolBar()
            ' TBar must be assigned by CreateOfficeToolBar first, because every button is added to
            ' it.
            CreateOfficeToolBarButtons()
            ' Disposed only after CreateOfficeToolBarButtons has pasted each frm.PictureBoxN.Image
            ' onto its button.
            frm.Dispose()
            WriteLog("Toolbar created")

            '----------------------------------------------------
            'toolbar buttons disable for check
            '----------------------------------------------------
            Utills.buttonsEnable()

            '----------------------------------------------------
            'Set Defult toolbar act values
            '----------------------------------------------------
            setPersDefault()

        Catch ex As Exception
            ' AddOfficeToolBar, CreateOfficeToolBarButtons and setPersDefault trap their own
            ' errors. This box therefore reports failures from the remaining steps, such as
            ' showing the form or Utills.buttonsEnable.
            MessageBox.Show("Cannot initialise Addin!" & vbCrLf & ex.ToString, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "QAC/QAC++ Commands"


    ' --------------------------------------------------------------------------------
    ' SUB TO HANDLE CLICKS OF 'ANALYSE FILE'
    ' --------------------------------------------------------------------------------
    Private Sub commandBarEvAnalyseFile_Click(ByVal CommandBarControl As Object, _
                                                ByRef handled As Boolean, _
                                                ByRef CancelDefault As Boolean) _
                                                Handles commandBarEvAnalyseFile.Click

        ' Results File starts the same CommandsQA.AnalyseFile entry point; only the doAction
        ' string set before the thread starts differs between the two.
        Try
            Dim myThread As Thread            'define new thread

            Dim myStatusbar As EnvDTE.StatusBar = oVB.StatusBar
            myStatusbar.Text = "Analyse File..."

            ' doAction is shared state, so it must be set before the thread starts for the new
            ' thread to find the chosen action already in place.
            CommandsQA.doAction = "AnalyseFile"

            ' Create a new thread to begin the analysis
            ' This avoids locking bugs that would otherwise occur
            Dim myThreadDelegate As New ThreadStart(AddressOf CommandsQA.AnalyseFile)

            myThread = New Thread(myThreadDelegate)
            myThread.Name = "AnalyseFile"
            ' Reset to True before each run so that a previous Stop Analysis, which left it False,
            ' does not carry over.
            thrRunning = True

            'Check if solution is open
            If Utills.CheckSolutionOpen(oVB, True) Then
                ' The thread starts only when a solution is open; otherwise the thread object is
                ' dropped unstarted and the button states stay as they were.
                myThread.Start()
                WriteLog(myThread.Name & " started...")
                ' While the file is analysed, Stop is enabled and Analyse File disabled; this
                ' handler does not re-enable Analyse File.
                mcbStopAnalysis.Enabled = True
                mcbAnalyseFile.Enabled = False
                CommandsQA.isAnalysing = True
            Else
                WriteLog("A VC++ Project must be open to use QAC/QAC++ tool!")
                MessageBox.Show("A VC++ Project must be open to use QAC/QAC++ tool!", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            ' Failures are only logged; the user sees no message, and the status bar keeps the
            ' text set above.
            WriteLog(ex.ToString)
        End Try

    End Sub

    ' --------------------------------------------------------------------------------
    ' SUB TO HANDLE CLICKS OF ANALYSE BUILD
    ' --------------------------------------------------------------------------------

    Private Sub commandBarEvAnalyseBuild_Click(ByVal CommandBarControl As Object, _
                                                    ByRef handled As Boolean, _
                                                    ByRef CancelDefault As Boolean) _
                                                    Handles commandBarEvAnalyseBuild.Click
        ' Unlike Analyse File, no open-solution check is made here, and the work goes to
        ' GenerateProject.StartAction rather than CommandsQA.
        Try
            Dim myThread As Thread                'define new thread
            Dim myStatusbar As EnvDTE.StatusBar = oVB.StatusBar
            myStatusbar.Text = "Analyse Project..."

            ' Analyse Project and Results Build both start GenerateProject.StartAction, and Start
            ' QA calls it directly; only the doAction value set before each call differs.
            CommandsQA.doAction = "AnalyseProject"

            ' Create a new thread to begin the analysis
            ' This avoids locking bugs that would otherwise occur
            Dim myThreadDelegate As New ThreadStart(AddressOf GenerateProject.StartAction)

            myThread = New Thread(myThreadDelegate)
            myThread.Name = "AnalyseProject"
            thrRunning = True
            ' Buttons and both isAnalysing flags are set before Start, so the new thread never
            ' finds them in their earlier state when it begins.
            mcbStopAnalysis.Enabled = True
            mcbAnalyseBuild.Enabled = False
            GenerateProject.isAnalysing = True
            CommandsQA.isAnalysing = True
            myThread.Start()

            WriteLog(myThread.Name & " started...")


        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try

    End Sub

    ' --------------------------------------------------------------------------------
    'SUB TO HANDLE CLICKS OF 'RESULTS FILE'
    ' --------------------------------------------------------------------------------
    Private Sub commandBarEvResultsFile_Click(ByVal CommandBarControl As Object, _
                                                    ByRef handled As Boolean, _
                                                    ByRef CancelDefault As Boolean) _
                                                    Handles commandBarEvResultsFile.Click
        ' No solution check is made and no isAnalysing flag is set here; only Results File is
        ' disabled and Stop enabled.
        Try
            Dim myThread As Thread              'define new thread
            Dim myStatusbar As EnvDTE.StatusBar = oVB.StatusBar
            myStatusbar.Text = "Results for Selected File(s)..."

            CommandsQA.doAction = "ResultsFile"

            ' Create a new thread to begin the analysis
            ' This avoids locking bugs that would otherwise occur
            Dim myThreadDelegate As New ThreadStart(AddressOf CommandsQA.AnalyseFile)

            myThread = New Thread(myThreadDelegate)
            myThread.Name = "ResultsFile"
            thrRunning = True
            mcbResultsFile.Enabled = False
            mcbStopAnalysis.Enabled = True

            myThread.Start()
            WriteLog(myThread.Name & " started...")


        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try

    End Sub

    ' --------------------------------------------------------------------------------
    'SUB TO HANDLE CLICKS OF RESULTS BUILD
    ' --------------------------------------------------------------------------------

    Private Sub commandBarEvResultsBuild_Click(ByVal CommandBarControl As Object, _
                                                        ByRef handled As Boolean, _
                                                        ByRef CancelDefault As Boolean) _
                                                        Handles commandBarEvResultsBuild.Click
        ' Mirrors Analyse Project without its isAnalysing flags: only the Results Build button is
        ' disabled while the thread runs.
        Try
            Dim myThread As Thread                'define new thread
            Dim myStatusbar As EnvDTE.StatusBar = oVB.StatusBar
            myStatusbar.Text = "Results Build..."
            CommandsQA.doAction = "ResultsBuild"

            ' Create a new thread to begin the analysis
            ' This avoids locking bugs that would otherwise occur
            Dim myThreadDelegate As New ThreadStart(AddressOf GenerateProject.StartAction)

            myThread = New Thread(myThreadDelegate)
            myThread.Name = "ResultsBuild"
            thrRunning = True
            mcbStopAnalysis.Enabled = True
            mcbResultsBuild.Enabled = False

            myThread.Start()
            WriteLog(myThread.Name & " started...")


        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try

    End Sub

    ' --------------------------------------------------------------------------------
    'SUB TO HANDLE CLICKS OF STOP ANALYSIS
    ' --------------------------------------------------------------------------------

    Private Sub commandBarEvStopAnalysis_Click(ByVal CommandBarControl As Object, _
                                                ByRef handled As Boolean, _
                                                ByRef CancelDefault As Boolean) _
                                                Handles commandBarEvStopAnalysis.Click
        ' Clears thrRunning and calls CommandsQA.StopAnalysis; the button Enabled states are left
        ' for other code to restore.
        Try
            Dim myStatusbar As EnvDTE.StatusBar
            myStatusbar = oVB.StatusBar
            myStatusbar.Text = "Stopping Analysis..."
            thrRunning = False

            WriteLog("Stopping Analysis...")
            CommandsQA.StopAnalysis()

        Catch ex As Exception
            WriteLog("Stop Analysis:" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Launches the configuration program for the product PrlEnv.getProduct returns. It first
    ''' checks for an open solution with False as the second argument, where Analyse File passes
    ''' True.
    ''' </summary>
    Private Sub commandBarEvConfigureQA_Click(ByVal CommandBarControl As Object, _
                                                ByRef handled As Boolean, _
                                                ByRef CancelDefault As Boolean) _
                                                Handles commandBarEvConfigureQA.Click
        Try
            Dim myStatusbar As EnvDTE.StatusBar = oVB.StatusBar
            myStatusbar.Text = "Configure QA C/C++ Product..."
            If Utills.CheckSolutionOpen(oVB, False) Then

                Dim configPath As String               ' Represents path to QA configuration executable
                Dim myProcess As New Process()          ' Process object used to execute the configurator & GUI
                Dim product As String = PrlEnv.getProduct(Nothing, False)

                configPath = PrlEnv.QANetPath & "bin\QANetConfig.exe"
                ' AndAlso keeps setPrlEnv from being called when no product was found; if either
                ' test fails, nothing is launched and nothing is logged.
                If (Not product Is Nothing AndAlso PrlEnv.setPrlEnv(myProcess, product)) Then
                    myProcess.StartInfo.FileName = configPath
                    myProcess.StartInfo.Arguments = product
                    ' UseShellExecute must be False for RedirectStandardOutput to be allowed on
                    ' ProcessStartInfo.
                    myProcess.StartInfo.UseShellExecute = False
                    myProcess.StartInfo.CreateNoWindow = True
                    myProcess.StartInfo.RedirectStandardOutput = True
                    myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    WriteLog("Configuration: " & myProcess.StartInfo.FileName & " " & myProcess.StartInfo.Arguments)
                    ' Start returns as soon as the process is launched; the handler does not wait
                    ' for the configurator to exit.
                    myProcess.Start()
                    WriteLog("Configuration started OK.")
                End If
            End If
        Catch ex As Exception
            WriteLog("ConfigureQA:" & ex.ToString)
        End Try

    End Sub


    ' --------------------------------------------------------------------------------
    'SUB TO HANDLE CLICKS OF START QA
    ' --------------------------------------------------------------------------------

    Private Sub commandBarEvStartQA_Click(ByVal CommandBarControl As Object, _
                                            ByRef handled As Boolean, _
                                            ByRef CancelDefault As Boolean) _
                                            Handles commandBarEvStartQA.Click
        ' Unlike Analyse Project and Results Build, StartAction runs here on the calling thread,
        ' so the IDE waits until it returns; no solution check is made.
        Try
            Dim myStatusbar As EnvDTE.StatusBar = oVB.StatusBar
            myStatusbar.Text = "Start QA C/C++ GUI..."
            CommandsQA.doAction = "StartQA"
            WriteLog("Start QA C/C++ GUI...")
            GenerateProject.StartAction()

        Catch ex As Exception
            WriteLog("StartQA: " & ex.ToString)
        End Try

    End Sub

    Private Sub commandBarEvGenerateProject_Click(ByVal CommandBarControl As Object, _
                                            ByRef handled As Boolean, _
                                            ByRef CancelDefault As Boolean) _
                                            Handles commandBarEvGenerateProject.Click

        ' GenerateQAProject runs on the calling thread, and only after the solution check
        ' succeeds.
        Try
            Dim myStatusbar As EnvDTE.StatusBar = oVB.StatusBar
            myStatusbar.Text = "Generate QA C/C++ Project..."
            If Utills.CheckSolutionOpen(oVB, True) Then
                CommandsQA.doAction = "GenerateProject"
                WriteLog("Generate QA C/C++ Project...")
                GenerateProject.GenerateQAProject()
            Else
                WriteLog("A VC++ Project must be open to use QAC/QAC++ tool!")
                MessageBox.Show("A VC++ Project must be open to use QAC/QAC++ tool!", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            WriteLog("GenerateProject: " & ex.ToString)
        End Try

    End Sub

    ' --------------------------------------------------------------------------------
    'SUB TO HANDLE CLICKS OF RELEASE FLEXLM
    ' --------------------------------------------------------------------------------

    Private Sub commandBarEvReleaseFlexlm_Click(ByVal CommandBarControl As Object, _
                                                        ByRef handled As Boolean, _
                                                        ByRef CancelDefault As Boolean) _
                                                        Handles commandBarEvReleaseFlexlm.Click
        ' The only action is Licence.releaseFlexLM with False; no status bar text or button state
        ' changes.
        Try
            WriteLog("Release Flexlm clicked")

            Licence.releaseFlexLM(False)


        Catch ex As Exception
            WriteLog("ReleaseFlexlm: " & ex.ToString)
        End Try

    End Sub
#End Region 'Commands QA

#Region "Toolbar & button definition functions"


    ' --------------------------------------------------------------------------------
    'function to create toolbar
    ' --------------------------------------------------------------------------------
    Private Sub CreateOfficeToolBar()
        ' The caption is also the command bar's name passed to CommandBars.Add.
        TBar = AddOfficeToolBar("QAC/++")
    End Sub

    ' --------------------------------------------------------------------------------
    'Create menu bar function
    ' --------------------------------------------------------------------------------

    Public Function AddOfficeToolBar(ByVal Caption As String, Optional ByVal Floating As Boolean = False) As Microsoft.Office.Core.CommandBar
        ' Holds an MsoBarPosition value; with Option Strict Off the enum narrows implicitly to
        ' Byte.
        Dim typ As Byte
        Dim objTBar As Microsoft.Office.Core.CommandBar = Nothing
        Try
            If Floating Then typ = Microsoft.Office.Core.MsoBarPosition.msoBarFloating Else typ = Microsoft.Office.Core.MsoBarPosition.msoBarTop
            ' Add takes name, position, menu bar and temporary. Temporary is True, so the host
            ' does not keep the bar between sessions; that is why InitToolbarPosition and
            ' SaveToolbarPosition store the placement in their own XML file.
            objTBar = CType(oVB.CommandBars, Microsoft.Office.Core.CommandBars).Add(Caption, typ, , True)
            objTBar.Visible = True
            ' Applies the placement saved by SaveToolbarPosition, or on first run writes the empty
            ' XML template and docks the bar at the top.
            InitToolbarPosition(objTBar)
            Return objTBar
        Catch ex As Exception
            ' Returns Nothing when Add itself failed, or the bar when a later step failed;
            ' CreateOfficeToolBar stores either in TBar.
            WriteLog("AddOfficeToolbar: " & ex.ToString)
            Return objTBar
        End Try
    End Function

    ' --------------------------------------------------------------------------------
    ' Main function to create buttons on the toolbar
    ' --------------------------------------------------------------------------------
    Private Sub CreateOfficeToolBarButtons()


        ' One Try covers all nine buttons, so an exception leaves every later button uncreated and
        ' its mcb and events fields Nothing. Each button is appended at the end and wired to its
        ' events object immediately.
        Try
            '1. Analyse File(s)
            mcbAnalyseFile = AddOfficeToolBarButton(oVB, TBar, "Analyse File(s)", frm.PictureBox1.Image)
            commandBarEvAnalyseFile = oVB.Events.CommandBarEvents(mcbAnalyseFile)

            '2. Resulst File(s)

            mcbResultsFile = AddOfficeToolBarButton(oVB, TBar, "Results File(s)", frm.PictureBox2.Image)
            commandBarEvResultsFile = oVB.Events.CommandBarEvents(mcbResultsFile)

            ' 3. Analyse Build

            mcbAnalyseBuild = AddOfficeToolBarButton(oVB, TBar, "Analyse Project", frm.PictureBox3.Image)
            commandBarEvAnalyseBuild = oVB.Events.CommandBarEvents(mcbAnalyseBuild)

            '4. Results Build

            mcbResultsBuild = AddOfficeToolBarButton(oVB, TBar, "Results Build", frm.PictureBox4.Image)
            commandBarEvResultsBuild = oVB.Events.CommandBarEvents(mcbResultsBuild)

            '5. Stop Analysis

            mcbStopAnalysis = AddOfficeToolBarButton(oVB, TBar, "Stop Analysis", frm.PictureBox5.Image)
            commandBarEvStopAnalysis = oVB.Events.CommandBarEvents(mcbStopAnalysis)

            '6. Configure

            mcbConfigureQA = AddOfficeToolBarButton(oVB, TBar, "Configure QA C/C++", frm.PictureBox6.Image)
            commandBarEvConfigureQA = oVB.Events.CommandBarEvents(mcbConfigureQA)

            '7. StartQA
            mcbStartQA = AddOfficeToolBarButton(oVB, TBar, "Start QAC/ QAC++ GUI", frm.PictureBox7.Image)
            commandBarEvStartQA = oVB.Events.CommandBarEvents(mcbStartQA)

            '9.GenerateProject
            mcbGenerateProject = AddOfficeToolBarButton(oVB, TBar, "Generate QA C/C++ project", frm.PictureBox9.Image)
            commandBarEvGenerateProject = oVB.Events.CommandBarEvents(mcbGenerateProject)

            '8. ReleaseFlexlm
            mcbReleaseFlexlm = AddOfficeToolBarButton(oVB, TBar, "Release FlexLM ", frm.PictureBox8.Image)
            commandBarEvReleaseFlexlm = oVB.Events.CommandBarEvents(mcbReleaseFlexlm)


        Catch ex As Exception
            WriteLog("CreateOfficeToolBarButtons: " & ex.ToString)
        End Try

    End Sub

    ' --------------------------------------------------------------------------------
    'Create menubar button function
    ' -------------------------------------------------------------------------------
    Function AddOfficeToolBarButton(ByVal VBE As EnvDTE.DTE, ByVal ToolBar As Microsoft.Office.Core.CommandBar, ByVal Caption As String, ByVal Bitmap As Object, Optional ByVal pos As Byte = 0, Optional ByVal sep As Boolean = 0) As Microsoft.Office.Core.CommandBarControl

        ' The image reaches the button through the clipboard: SetDataObject places the bitmap
        ' there and PasteFace copies it onto the new control, replacing whatever the user had on
        ' the clipboard.
        Dim tBarControl As Microsoft.Office.Core.CommandBarControl = Nothing

        Try
            ' In VB a Nothing caption also equals "", so both an empty and a missing caption, or a
            ' missing image, give Nothing with no button added.
            If Caption = "" Or Bitmap Is Nothing Then Return Nothing

            Clipboard.SetDataObject(Bitmap)
            ' A pos of 0 means append; with three controls already on the bar, Count + 1 gives
            ' position 4.
            If pos = 0 Then pos = ToolBar.Controls.Count + 1
            ' The last argument, Temporary, is True, so the host does not keep the button between
            ' sessions either.
            tBarControl = ToolBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, , , pos, True)
            tBarControl.Caption = Caption
            ' sep defaults to False through the 0 literal; when True, BeginGroup puts a group
            ' separator before this button.
            If (sep) Then tBarControl.BeginGroup = True
            ' Icon-only style, so the caption is not drawn beside the face.
            tBarControl.Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIcon

            tBarControl.PasteFace()
            Return tBarControl
        Catch ex As Exception
            ' On an error, the caller gets Nothing if Add failed, or a control whose caption,
            ' style or face may be unset.
            Return tBarControl
        End Try
    End Function
#End Region

#Region "Private Procedures"
    ' --------------------------------------------------------------------------------
    'Function to check if it is first time integration used
    ' --------------------------------------------------------------------------------
    Private Function isFirst() As Integer

        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\PR:QA\\VS .Net 2003 Integration\\", True)
        keyFirst = regKey.GetValue("FirstTime")
        Return keyFirst

    End Function

    ' --------------------------------------------------------------------------------
    'Set default addin toolbar act preset values
    ' --------------------------------------------------------------------------------
    Private Sub setPersDefault()

        ' CPPPersFile writes only QANetConfig.exe.config. QACPersFile writes the qacpp
        ' configuration file and then, after its DocumentName is changed, the qac one.
        Dim QACPersFile As New MySettings
        Dim CPPPersFile As New MySettings
        Dim myRegKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            myRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\PR:QA\\VS .Net 2003 Integration\\", True)
            ' GetValue returns an Object converted implicitly to Integer: a missing FirstTime
            ' value becomes 0 and skips the defaults. A missing key makes OpenSubKey return
            ' Nothing, so this line throws into the Catch below.
            keyFirst = myRegKey.GetValue("FirstTime")

            Dim instPath As String = PrlEnv.QANetPath
            If keyFirst = 1 Then
                Dim qacppVersion As String = PrlEnv.QACPPVersion
                Dim qacVersion As String = PrlEnv.QACVersion
                CPPPersFile.DocumentName = instPath & "bin\QANetConfig.exe.config"
                ' ProductForHeaders is set only when exactly one product version is present; with
                ' both or neither, the configuration file is left unchanged.
                If (Not qacVersion Is Nothing And qacppVersion Is Nothing) Then
                    CPPPersFile.MyPut("ProductForHeaders.Text", "QAC")
                End If
                If (qacVersion Is Nothing And Not qacppVersion Is Nothing) Then
                    CPPPersFile.MyPut("ProductForHeaders.Text", "QACPP")
                End If

                Dim compiler As String
                Dim msgpack As String
                ' Set personality files for QAC++
                If (Not qacppVersion Is Nothing) Then
                    ' The QAC++ compiler personality comes from that product's own install path,
                    ' whereas the QAC one below is under QANetPath.
                    compiler = PrlEnv.getProductPath("QACPP") & "personalities\" & "VC++NET_2003.p_c"
                    msgpack = instPath & "qacpp\qanet.p_s"
                    ' Reassigning DocumentName points the same settings object at another file;
                    ' when both products are present, each cfg file gets its own compiler and
                    ' message values.
                    QACPersFile.DocumentName = instPath & "qacpp\qanet.cfg"
                    ' A value is written only when the file exists, so a missing personality file
                    ' leaves that setting as it was.
                    If (File.Exists(compiler)) Then
                        QACPersFile.MyPut("TBCompiler.Text", compiler)
                    End If

                    If (File.Exists(msgpack)) Then
                        QACPersFile.MyPut("TBMessage.Text", msgpack)
                    End If
                End If

                ' Set personality files for QAC

                If (Not qacVersion Is Nothing) Then
                    compiler = PrlEnv.QANetPath & "qac\" & "msvc_net_2003.p_c"
                    msgpack = instPath & "qac\qanet.p_s"
                    QACPersFile.DocumentName = instPath & "qac\qanet.cfg"
                    If (File.Exists(compiler)) Then
                        QACPersFile.MyPut("TBCompiler.Text", compiler)
                    End If

                    If (File.Exists(msgpack)) Then
                        QACPersFile.MyPut("TBMessage.Text", msgpack)
                    End If
                End If

                ' Cleared only after every write succeeds; an exception before this line leaves
                ' FirstTime at 1, so the next connection tries again.
                myRegKey.SetValue("FirstTime", 0)
                WriteLog("Default personalities set OK for first time use.")
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            ' Any exception in the block shows this message, not only a missing registry key.
            MessageBox.Show("Cannot find QA C/C++ Integration registry key!", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The key was opened writable because SetValue needs it; Finally closes it on both
            ' success and failure.
            If myRegKey IsNot Nothing Then myRegKey.Close()
        End Try
    End Sub

    ' --------------------------------------------------------------------------------
    'Function to print output statement into the log file(AddInn.log)
    ' --------------------------------------------------------------------------------
    Public Shared Sub WriteLog(ByVal text As String)
        ' SyncLock on the shared writer keeps lines from background threads and the UI thread from
        ' interleaving. Each line is prefixed with TimeOfDay, the current time of day.
        If isLog Then
            SyncLock logFile
                logFile.WriteLine(TimeOfDay & " " & text)
            End SyncLock
        End If
    End Sub

    Private Sub SaveToolbarPosition()
        '----------------------------------------------------
        ' Saves changes in position of toolbar into xml file
        '----------------------------------------------------
        Dim fileToolPos As String = PrlEnv.QANetPath & "bin\_QANetAddinToolbarPos.xml"
        Dim myTSettings As New MySettings
        Dim toolb As Microsoft.Office.Core.CommandBar = TBar
        ' The file is updated only if it exists; InitToolbarPosition creates it on first
        ' connection, so it is normally present.
        If (File.Exists(fileToolPos)) Then
            Dim res As String = Nothing
            Try
                myTSettings.DocumentName = fileToolPos
                ' Each numeric position is converted implicitly to a string by
                ' Save_Config_Parameter's parameter; only the result of the last call is logged
                ' after the Try.
                res = myTSettings.Save_Config_Parameter("tRowIndex", TBar.RowIndex, fileToolPos)
                res = myTSettings.Save_Config_Parameter("tTop", TBar.Top, fileToolPos)
                res = myTSettings.Save_Config_Parameter("tLeft", TBar.Left, fileToolPos)
            Catch ex As Exception
                WriteLog("Res: " & res & ex.ToString)
            End Try
            WriteLog("Res: " & res)
        End If
    End Sub

    Private Function InitToolbarPosition(ByRef tb As Microsoft.Office.Core.CommandBar) As Microsoft.Office.Core.CommandBar

        '*****************************************************
        ' Set toolbar possition from xml file
        '*****************************************************
        Dim tSet As MySettings
        Dim fileToolPos As String = PrlEnv.QANetPath & "bin\_QANetAddinToolbarPos.xml"
        Dim wSw As StreamWriter

        Try
            ' An existing file supplies the three saved values; otherwise a template with empty
            ' values is written and the bar is docked at the top.
            If (File.Exists(fileToolPos)) Then
                tSet = New MySettings()
                If (File.Exists(fileToolPos)) Then
                    tSet.DocumentName = fileToolPos
                    ' Values are applied in order, so if one fails, the earlier ones stay in
                    ' effect. An empty value, as the template holds until SaveToolbarPosition
                    ' fills it, makes Integer.Parse throw. The Catch then logs it and the bar
                    ' keeps the rest of the placement Add gave it.
                    tb.RowIndex = Integer.Parse(tSet.MyGet("tRowIndex"))
                    tb.Top = Integer.Parse(tSet.MyGet("tTop"))
                    tb.Left = Integer.Parse(tSet.MyGet("tLeft"))
                End If
            Else
                wSw = File.CreateText(fileToolPos)
                wSw.WriteLine("<?xml version=""1.0"" encoding=""utf-8"" ?>")
                wSw.WriteLine("<configuration>")
                wSw.WriteLine("<appSettings>")
                wSw.WriteLine("<!--   User application and configured property settings go here.-->")
                wSw.WriteLine("<!--   Example: <add key=""settingName"" value=""settingValue""/> -->")
                ' These key names must match the ones SaveToolbarPosition writes and MyGet reads:
                ' tRowIndex, tTop and tLeft.
                wSw.WriteLine("<add key=""tRowIndex"" value="""" />")
                wSw.WriteLine("<add key=""tTop"" value="""" />")
                wSw.WriteLine("<add key=""tLeft"" value="""" />")
                wSw.WriteLine("</appSettings>")
                wSw.WriteLine("</configuration>")
                wSw.Flush()
                wSw.Close()
                tb.Position = Microsoft.Office.Core.MsoBarPosition.msoBarTop

            End If

        Catch ex As Exception
            WriteLog("InitToolbar: " & ex.ToString)
        End Try
        ' Logged whether or not the placement was applied.
        WriteLog("InitToolbar: toolbar position")
        Return tb
    End Function
#End Region

End Class
