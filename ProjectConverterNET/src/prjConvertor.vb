Option Explicit On
Option Infer Off
Imports Microsoft.VisualStudio.VCProjectEngine
Imports EnvDTE
Imports System.IO
Imports System.Text

''' <summary>
''' All state is Shared and filled in a fixed order: Main loads projNET, setDestPath sets destPath,
''' GenerateProject opens sw, and CreatePrj sets cfg per configuration. Most methods read these
''' fields directly, so calling one before its fields are set works on Nothing values.
''' </summary>
Public Class prjConvertor
Private Shared product As String
Private Shared vcprojName As String
Private Shared srcFilter As String
Private Shared destPath As String
Private Shared AnlPers As String
Private Shared CompPers As String
Private Shared MsgPers As String
Private Shared NETPers As String
Private Shared tab As String
Private Shared indent As String
Private Shared vccfgName As String
Private Shared settingsFileName As String
Private Shared pretok As Boolean = False
Private Shared settingsFile As System.IO.StreamWriter
Private Shared delimStr As String = ",;"
Private Shared addIncludeDir As String = ""
Private Shared ver As Boolean = False
Private Shared sw As System.IO.StreamWriter
Private Shared logFile As System.IO.StreamWriter
Private Shared prjName As String
Private Shared usage As String
Private Shared output As String
Private Shared projNET As VCProject
Private Shared cfg As VCConfiguration
Private Shared isLog As Boolean
Private Shared usrAnlPers As Boolean
Private Shared onlyNetPers As Boolean
Private Shared iter As Integer

    ''' <summary>
    ''' Entry point. Get the command line and start converting the specified project.
    ''' </summary>
    <STAThread()> _
    Public Overloads Shared Function Main() As Integer
        Try
            usage = _
                "Usage: projectConvertorNET <product>" & vbCrLf & _
                vbTab & "--vc <project.vcproject>" & vbCrLf & _
                vbTab & "[--ext ext1;ext2;..;extN ]" & vbCrLf & _
                vbTab & "[--mp <message personality>]" & vbCrLf & _
                vbTab & "[--ap <analyser personality>]" & vbCrLf & _
                vbTab & "[--cp <compiler personality>]" & vbCrLf & _
                vbTab & "[--op <destination path>]" & vbCrLf & _
                vbTab & "[--tab <source code tab spacing>]" & vbCrLf & _
                vbTab & "[--id <code indent level>]" & vbCrLf & _
                vbTab & "[--cfg <VC project configuration>]" & vbCrLf & _
                vbTab & "[--pcf <project configuration file>]" & vbCrLf & _
                vbTab & "[--ver]"

            'Get args from the command line
            Dim args As String() = Environment.GetCommandLineArgs()

            ' Index 0 of GetCommandLineArgs is the executable path, so fewer than two entries
            ' means no arguments. Exit codes: 1 usage, a failed conversion or an option without its
            ' value, 2 missing product or --vc, 3 project not loaded or load failure.
            If (args.Length < 2) Then
                System.Console.WriteLine(usage)
                Return 1
            Else
                Dim errorText As String = InitiateVariables(args)
                If errorText IsNot Nothing Then
                    If Not ver Then
                        Console.WriteLine(errorText & vbCrLf & usage)
                        Return 2
                    Else
                        ' With --ver the version text is already printed, so a missing required
                        ' option ends with 0. With all required options present, conversion still
                        ' goes ahead.
                        Return 0
                    End If
                End If
                Dim projEngine As New VCProjectEngineObject
                Try
                    projNET = CType(projEngine.LoadProject(vcprojName), VCProject)
                    If projNET IsNot Nothing Then
                        ' Open log file
                        Try
                            ' The log goes beside the project. Until isLog is set just below,
                            ' WriteLog does nothing, so the WriteLog calls made while parsing
                            ' arguments leave no trace.
                            Dim logName As String = projNET.ProjectDirectory + "\prjConv.log"
                            ' The log is overwritten on each run and written in the system's
                            ' default ANSI code page.
                            logFile = New System.IO.StreamWriter(logName, False, System.Text.Encoding.Default)
                            ' AutoFlush keeps the log complete even if the process stops on an
                            ' unhandled error.
                            logFile.AutoFlush = True
                            isLog = True
                        Catch ex As Exception
                            isLog = False
                            Console.WriteLine("No log file created: " & ex.ToString)
                        End Try
                        '
                        iter = 0
                        Dim rez As Integer = GenerateProject()
                        If rez = 0 Then
                            System.Console.WriteLine("Project file: " & getQAPrj() & " was created.")
                            WriteLog("Project file: " & getQAPrj() & " was created.")
                        Else
                            System.Console.WriteLine("There was an error while trying to generate project file: " & getQAPrj())
                            WriteLog("There was an error while trying to generate project file: " & getQAPrj())
                        End If
                        WriteLog("Iter = " & iter)
                        ' Close log file
                        If logFile IsNot Nothing Then logFile.Close()
                        If rez <> 0 Then Return rez
                    Else
                        System.Console.WriteLine("Cannot find the project specified!")
                        If logFile IsNot Nothing Then logFile.Close()
                        Return 3
                    End If
                    '
                Catch ex2 As Exception
                    System.Console.WriteLine(ex2.ToString)
                    WriteLog(ex2.ToString)
                    If logFile IsNot Nothing Then logFile.Close()
                    Return 3
                End Try
                ' Close log file
                If logFile IsNot Nothing Then logFile.Close()
                'Return the code of the success
                Return 0
            End If

        Catch ex As Exception
            ' Catch any unhandled exception here
            System.Console.WriteLine(ex.ToString)
            WriteLog(ex.ToString)
            If logFile IsNot Nothing Then logFile.Close()
            Return 1
        End Try
        If logFile IsNot Nothing Then logFile.Close()
        'Return the code of the success
        Return 0

    End Function

    ''' <summary>
    ''' Implements the chosen personalities option.
    ''' </summary>
    ''' <param name="args">The array of the aguments from the command line.</param>
    ''' <returns>String. The description and the type of the missing option from the command line.</returns>
    Private Overloads Shared Function InitiateVariables(ByVal args As String()) As String

        Dim qa As Boolean = False
        Dim vc As Boolean = False
        Dim errorMess As String = Nothing
        onlyNetPers = False
        usrAnlPers = False

        Dim i As Integer
        For i = 0 To args.Length - 1
            ' The first QAC, QACPP or QAC++ argument, in any case, becomes the product, stored in
            ' upper case. Later product names reach the Select Case and match nothing.
            If (args(i).ToUpper = "QAC" Or args(i).ToUpper = "QACPP" Or args(i).ToUpper = "QAC++") And Not qa Then
                product = args(i).ToUpper
                qa = True
            Else
                ' Options are matched case-sensitively. Each option that takes a value consumes
                ' the next argument, and if it is last, args(i + 1) throws and Main's outer
                ' handler reports it and ends with 1.
                Select Case args(i)
                    Case "--mp"
                        MsgPers = args(i + 1)
                        i += 1
                        WriteLog("Msg Pers: " & MsgPers)

                    Case "--ap"
                        AnlPers = args(i + 1)
                        usrAnlPers = True
                        i += 1
                        WriteLog("Anl Pers: " & AnlPers)

                    Case "--cp"
                        CompPers = args(i + 1)
                        i += 1
                        WriteLog("Comp Pers: " & CompPers)

                    Case "--op"
                        destPath = args(i + 1)
                        i += 1
                        WriteLog("Dest Path: " & destPath)

                    Case "--ext"
                        srcFilter = args(i + 1)
                        i += 1
                        WriteLog("Src filter: " & srcFilter)

                    Case "--vc"
                        vcprojName = args(i + 1)
                        vc = True
                        i += 1
                        WriteLog("Vc project Name: " & vcprojName)

                    Case "--tab"
                        tab = args(i + 1)
                        i += 1
                        WriteLog("Tab: " & tab)

                    Case "--id"
                        indent = args(i + 1)
                        i += 1
                        WriteLog("Indent: " & indent)

                    Case "--cfg"
                        vccfgName = args(i + 1)
                        i += 1
                        WriteLog("VCCfgName: " & vccfgName)

                    Case "--pcf"
                        settingsFileName = args(i + 1)
                        i += 1
                        WriteLog("SettingsFileName: " & settingsFileName)

                    Case "--pretok"
                        pretok = True
                        WriteLog("Pretokenization support enabled")

                    Case "--file"
                        onlyNetPers = True
                        ' The value is not skipped, so it is also examined on the next pass as a
                        ' possible product name or option.
                        NETPers = args(i + 1)

                    Case "--sysinclude"
                        ' This replaces the Win32 platform include directories that
                        ' getIncludeDirProject would otherwise use.
                        addIncludeDir = args(i + 1)
                        i += 1

                    Case "--ver"
                        Dim ass As System.Reflection.Assembly
                        ass = System.Reflection.Assembly.GetExecutingAssembly()
                        Dim name As System.Reflection.AssemblyName
                        name = ass.GetName()
                        Dim buildDateTime As DateTime
                        buildDateTime = System.IO.File.GetLastWriteTime(ass.Location)
                        Dim buildDate As String
                        buildDate = buildDateTime.ToLongDateString()
                        Dim version As String = "1.1.0"
                        version = name.Version.Major.ToString() + "." + _
                            name.Version.Minor.ToString() + "." + _
                            name.Version.Build.ToString() + "." + _
                            name.Version.Revision.ToString()
                        Dim verDescription As String
                        verDescription = vbCrLf & _
                            "Project Converter " + version + " for " + _
                            buildDate & vbCrLf & _
                            "Converts VC .NET 2003 Projects to QA C/C++ projects." & vbCrLf & _
                            "Copyright (c) Contoso Software 2007" & _
                            vbCrLf & vbCrLf & usage
                        Console.WriteLine(verDescription)
                        ver = True

                End Select
            End If
        Next

        If Not qa Then
            ' Concatenating onto Nothing yields a string, giving for example " product  VC project
            ' must be defined." when both are missing.
            errorMess = errorMess + " product "
        End If
        If Not vc Then
            errorMess = errorMess + " VC project "
        End If

        If errorMess IsNot Nothing Then
            errorMess = errorMess + " must be defined."
            Return errorMess
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Check command line args for the type of converting and call the corresponding method for QA project generating.
    ''' </summary>
    ''' <returns>Integer. 0 if the project converted correctly.</returns>
    Public Overloads Shared Function GenerateProject() As Integer
        Dim rez As Integer
        ' Computed again after setProjectPers, because setDestPath may change destPath and so the
        ' project file path.
        Dim qaPrjFileName As String = getQAPrj()
        Try
            If onlyNetPers Then

                'Only the .net personality file is asked to be created
                'If vccfgName is populated, the personality will be for this configuration,
                'else for the project's first one
                Dim cfgs As IVCCollection = CType(projNET.Configurations, IVCCollection)
                cfg = CType(cfgs.Item(If(vccfgName Is Nothing, CObj(1), vccfgName)), VCConfiguration)
                ' In --file mode an unknown configuration name ends with 1 before any file is
                ' written.
                If cfg Is Nothing Then
                    Return 1
                End If
                setDestPath()
                WriteLog("Only the personality file")
                If CreateNETAnalyserPers(NETPers, pchOption.pchNone) <> Nothing Then
                    WriteLog("Analyser Personality OK: " & NETPers)
                    Return 0
                End If
                Return 1
            Else

                WriteLog("Args: " & Environment.CommandLine)
                setProjectPers()
                qaPrjFileName = getQAPrj()
                ' The project file is created before CreatePrj, which writes every section through
                ' the shared sw.
                sw = New System.IO.StreamWriter(qaPrjFileName, False, System.Text.Encoding.Default)
                sw.AutoFlush = True
                rez = CreatePrj()
                'Close project file 
                If rez <> 0 Then
                    sw.Close()
                    Return 1
                End If
                sw.Close()
            End If

        Catch ex As IOException
            ' Any IOException in this block is reported with this message.
            WriteLog(ex.ToString)
            System.Console.WriteLine("The process cannot access the file """ + qaPrjFileName + """ because it is being used by another process.")
            Return 1

        Catch ex As Exception
            WriteLog(ex.ToString)
            System.Console.WriteLine(ex.ToString)
            Return 1
        End Try

        'No errors encountered -> return
        Return 0
    End Function

    ''' <summary>
    ''' Set personalities for the project.
    ''' The personality is set by the corresponding option at the command line or is generated as Default.
    ''' </summary>
    Private Overloads Shared Sub setProjectPers()
        ' destPath must be set before the personality folder is built, since its path starts with
        ' destPath.
        setDestPath()

        SetSrcFilter()
        'Default creation of the personalities
        Dim defAnlPers As String = CreateAnalyserPers()
        Dim defCompPers As String = CreateCompilerPers()
        Dim defMsgPers As String = CreateMessagePers()
        If AnlPers Is Nothing Then
            AnlPers = defAnlPers
        End If
        If CompPers Is Nothing Then
            CompPers = defCompPers
        End If
        If MsgPers Is Nothing Then
            MsgPers = defMsgPers
        End If
        WriteLog("Default personalities are created.")
    End Sub

    ''' <summary>
    ''' Create the source file filters for the personality of the QA project.
    ''' </summary>
    Private Overloads Shared Sub SetSrcFilter()
        If srcFilter Is Nothing Then
            If product = "QAC" Then
                ' Entries keep the leading dot so they match VCFile.Extension. A user --ext list
                ' needs the same form, separated by ';'.
                srcFilter = ".c"
            Else
                srcFilter = ".cpp;.cxx;.cc"
            End If
        End If

        WriteLog("Source Filter: " & srcFilter)
    End Sub

    ''' <summary>
    ''' Create the corresponding folder for the output.
    ''' </summary>
    ''' <param name="path">String. The path of the output folder.</param>
    Private Overloads Shared Sub createOutputDir(ByVal path As String)
        Try
            WriteLog(path)
            If Not System.IO.Directory.Exists(path) Then
                System.IO.Directory.CreateDirectory(path)
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            WriteLog("Create dir: " & ex.ToString)
        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try
        WriteLog("Output dir created: " & path)
    End Sub

    ''' <summary>
    ''' Set the destination path for the generated QA project files.
    ''' </summary>
    Private Overloads Shared Sub setDestPath()
        If destPath Is Nothing Then
            destPath = projNET.ProjectDirectory
        Else
            ' File and folder names are appended directly to destPath, so a user path must end in
            ' a backslash.
            If Not destPath.EndsWith("\") Then
                destPath = destPath & "\"
            End If
        End If
        WriteLog("Destination Path created.")
    End Sub

    ''' <summary>
    ''' Create the corresponding folder for the personality of the project.
    ''' </summary>
    ''' <returns>String. The path of the personality folder.</returns>
    Private Overloads Shared Function CreatePersonalityFolder() As String
        Dim perspath As String

        Dim vcProjName As String = projNET.Name
        ' Example: destPath C:\out\, project App, product QAC gives
        ' C:\out\AppQAC\AppQAC_personalities\.
        perspath = destPath + vcProjName & product & "\" & vcProjName & product & "_personalities" & "\"
        Try
            If Not System.IO.Directory.Exists(perspath) Then
                System.IO.Directory.CreateDirectory(perspath)
            End If
            WriteLog("CreatePersonalityFolder: " & perspath)
        Catch ex As Exception
            WriteLog(ex.ToString())
            System.Console.WriteLine("Cannot create personalities directory for project " & ex.ToString)
        End Try
        WriteLog("Personality Folder created.")
        ' The path is returned even if creation failed; the later file writes then fail and are
        ' logged.
        Return perspath
    End Function

    ''' <summary>
    ''' Creates the analyser personality for the project.
    ''' </summary>
    ''' <returns>String. The full path of the personality file if it was created successful.</returns>
    Private Overloads Shared Function CreateAnalyserPers() As String
        'Default analyser personality is created for the project
        Dim perspath As String = CreatePersonalityFolder()
        Try
            Dim pFile As System.IO.StreamWriter = New System.IO.StreamWriter(perspath + "Default.p_a", False, System.Text.Encoding.Default)
            pFile.Close()
        Catch ex As Exception
            WriteLog(ex.ToString)
            System.Console.WriteLine(ex.ToString)
        End Try
        WriteLog("Default Analyser Personality created.")
        ' The path is returned even when writing failed.
        Return perspath + "Default.p_a"
    End Function

    ''' <summary>
    ''' Create the default message perosnality for the project.
    ''' </summary>
    ''' <returns>String. The full path of the personality file if it was created successful.</returns>
    Private Overloads Shared Function CreateMessagePers() As String
        'Default message personality is created for the project
        Dim perspath As String = CreatePersonalityFolder()
        Try
            Dim pFile As System.IO.StreamWriter = New System.IO.StreamWriter(perspath + "Default.p_s", False, System.Text.Encoding.Default)
            pFile.Close()
        Catch ex As Exception
            WriteLog(ex.ToString)
            System.Console.WriteLine(ex.ToString)
        End Try
        WriteLog("Default message perosnality created.")
        Return perspath + "Default.p_s"
    End Function

    ''' <summary>
    ''' Create the default compiler personality for the QA project.
    ''' </summary>
    ''' <returns>String. The full path of the personality file if it was created successful.</returns>
    Private Overloads Shared Function CreateCompilerPers() As String
        'Default compiler personality is created for the project
        Dim perspath As String = CreatePersonalityFolder()
        Try
            Dim pFile As System.IO.StreamWriter = New System.IO.StreamWriter(perspath + "Default.p_c", False, System.Text.Encoding.Default)
            pFile.Close()
        Catch ex As Exception
            WriteLog(ex.ToString)
            System.Console.WriteLine(ex.ToString)
        End Try
        WriteLog("Default Compiler Personality created.")
        Return perspath + "Default.p_c"
    End Function

    ''' <summary>
    ''' Create the analyser personality for the QA project
    ''' </summary>
    ''' <param name="filename">String. The personality file.</param>
    ''' <param name="create">pchOption. Marks the precompilation phase for this personality.</param>
    ''' <returns>String. The name of the personality file if it was created.</returns>
    Public Overloads Shared Function CreateNETAnalyserPers(Optional ByVal filename As String = Nothing, Optional ByVal create As pchOption = pchOption.pchNone) As String
        ' Get project name
        Dim prjName As String = projNET.Name
        ' Get config's platform
        Dim platformName As String
        platformName = CStr(cfg.Platform.Name)
        'Initiate the personality folder
        Dim perspath As String
        If filename Is Nothing Then
            ' Default name example: App_Win32Debug.p_a, or App_Win32Debug_create.p_a /
            ' App_Win32Debug_use.p_a in the pretok phases.
            filename = prjName & "_" & platformName & cfg.ConfigurationName
            'Only if pretokenization is activated, distinguish between phases
            If pretok Then
                If create = pchOption.pchCreateUsingSpecific Then
                    filename = filename & "_create"
                ElseIf create = pchOption.pchUseUsingSpecific Then
                    filename = filename & "_use"
                End If
            End If
            filename = filename & ".p_a"
            perspath = CreatePersonalityFolder()
        Else
            ' A caller-supplied name is used exactly as given, relative to the current directory,
            ' without the personality folder.
            perspath = ""
        End If
        WriteLog("Start creating NET analyser personality " & filename)
        'Write to file all options for the analyser personality
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            writer = New System.IO.StreamWriter(perspath + filename, False, System.Text.Encoding.Default)

            Dim includeDir As ArrayList = Nothing
            Dim defineVals As String() = Nothing
            Dim marcros As ArrayList = Nothing
            Dim dirProjects As ArrayList = Nothing
            Dim index As Integer

            ' Only InvalidCastException is absorbed here. A getter that throws leaves its own and
            ' later lists Nothing, and those sections are then not written.
            Try
                includeDir = getIncludeDir()
                defineVals = getDefines()
                marcros = getPredefinedMacros()
                dirProjects = getIncludeDirProject()
            Catch ex As InvalidCastException
                WriteLog("Exception: " & vbCrLf & ex.ToString)
            End Try
            Dim outputPath As String
            outputPath = getOutputVCProject()
            ' Print Include dirs for the end user's project and VC project
            If dirProjects IsNot Nothing Then
                For index = 0 To dirProjects.Count - 1
                    ' Project and platform directories go in as -i for QAC and -si for the other
                    ' products, and each also gets a -q line.
                    If product = "QAC" Then
                        writer.WriteLine("-i " & """" & dirProjects(index) & """")
                    Else
                        writer.WriteLine("-si " & """" & dirProjects(index) & """")
                    End If
                    writer.WriteLine("-q " & """" & dirProjects(index) & """")
                Next
            End If
            If dirProjects IsNot Nothing Then
                ' The output directory is added as an include only when the project directory list
                ' exists and does not already hold exactly that string. The comparison is
                ' case-sensitive.
                If outputPath <> "" And dirProjects.IndexOf(outputPath) < 0 Then
                    writer.WriteLine("-i " & """" & outputPath & """")
                End If
            End If
            writer.WriteLine("-q " & """" & outputPath & """")
            If includeDir IsNot Nothing Then
                For index = 0 To includeDir.Count - 1
                    writer.WriteLine("-i " & """" & includeDir(index) & """")
                    WriteLog("Includes files: " & includeDir(index))
                Next
            End If
            Dim leng As Integer
            ' Print defines
            If defineVals IsNot Nothing Then
                leng = defineVals.Length
                For index = 0 To leng - 1
                    ' The comparison with Nothing treats empty strings as equal, so empty define
                    ' tokens are skipped.
                    If defineVals(index) <> Nothing Then
                        writer.WriteLine("-d " & """" & defineVals(index) & """")
                    End If
                Next
            End If
            ' Print all other predefined macros
            If marcros IsNot Nothing Then
                For index = 0 To marcros.Count - 1
                    writer.WriteLine("-d " & """" & marcros(index) & """")
                Next
            End If
            writer.WriteLine("-ppl+")
            writer.WriteLine("-ppf+")
            If tab <> Nothing Then
                writer.WriteLine("-tab " & tab)
            End If
            If indent <> Nothing Then
                ' The indent option is spelled differently for QAC and for the C++ products.
                If product = "QAC" Then
                    writer.WriteLine("-il " & indent)
                Else
                    writer.WriteLine("-liw " & indent)
                End If
            End If
            If create = pchOption.pchCreateUsingSpecific And pretok Then
                ' This refers to cpph.via in the personality folder. listItems writes that file
                ' during the create pass that follows this call.
                writer.WriteLine("-via " + """" + CreatePersonalityFolder() + "cpph.via" + """")
            End If
            writer.Close()
            WriteLog("Created File: " & perspath + filename)
            Return perspath + filename

        Catch ex As Exception
            If writer IsNot Nothing Then writer.Close()
            CreateNETAnalyserPers = Nothing
            WriteLog(ex.ToString)
            System.Console.WriteLine(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Extract the additional options from the options string and from the option files it refers to.
    ''' </summary>
    ''' <param name="options">String. The options string.</param>
    ''' <param name="qaOption">String. The type of the option.</param>
    ''' <returns>ArrayList. The array with the options for the specified type for success, null otherwise.</returns>
    Private Overloads Shared Function extractAdditionalOptions(ByVal options As String, ByVal qaOption As String) As ArrayList
        Dim addOptions As New ArrayList()
        Dim vcOptionsVal As String()
        Dim optionsVal As String()
        Dim index As Integer
        Dim line As String
        Try
            ' Also ends the recursion below. ReadLine returns Nothing at end of file, and that
            ' last call yields an empty list.
            If Not (options Is Nothing Or options = "") Then
                Dim tokOptions As New Tokenizer(options)
                vcOptionsVal = tokOptions.Values(qaOption)
                ' "-@" values are treated as option files. Each line of such a file is run through
                ' this method again with the same option, so nested option files are followed.
                optionsVal = tokOptions.Values("-@")
                For index = 0 To vcOptionsVal.Length - 1
                    addOptions.Add(vcOptionsVal(index))
                Next
                For index = 0 To optionsVal.Length - 1
                    Dim fName As String = optionsVal(index)
                    ' Relative names resolve against the current directory, which getIncludeDir
                    ' and CreatePrj set to the project directory before this runs.
                    fName = System.IO.Path.GetFullPath(fName)
                    WriteLog(fName)
                    Dim fReader As New System.IO.StreamReader(fName)
                    Dim arrayOptions As ArrayList
                    Do
                        line = fReader.ReadLine()
                        arrayOptions = extractAdditionalOptions(line, qaOption)
                        If arrayOptions IsNot Nothing Then
                            addOptions.AddRange(arrayOptions)
                        End If
                    Loop Until line Is Nothing
                    fReader.Close()
                Next
            End If
        Catch e As System.IO.FileNotFoundException
            ' A missing option file discards every option collected so far and returns Nothing.
            ' Any other exception returns the partial list.
            addOptions = Nothing
            System.Console.WriteLine("Cannot find file: " & options)
            System.Console.WriteLine("No options will be added from this file: " & options)
            WriteLog("No options will be added from this file: " & options)
            WriteLog(e.ToString)
        Catch ex As Exception
            WriteLog(ex.ToString)

        End Try
        WriteLog("Additional Options from command line: " & options & " " & qaOption)
        Return addOptions
    End Function

    ''' <summary>
    ''' Tokenize the string with the included directories separated by 
    ''' any characters from the <c>delimStr</c> string and return an <c>ArrayList</c> 
    ''' with these includes. Quotations are trimmed if those enclose the entire string
    ''' of the directory.
    ''' </summary>
    ''' <param name="compilerTool">CCLCompilerTool for this configuration.</param>
    ''' <returns>ArrayList. The list of the directories or null on failure.</returns>
    Private Overloads Shared Function getIncludeDir(Optional ByVal compilerTool As VCCLCompilerTool = Nothing) As ArrayList

        Dim dirName As String() = Nothing ' Array of the include includes at every step 
        Dim colInclude As New ArrayList ' Use list to avoid duplicates as possible
        Dim addInc As String
        Dim addArray As ArrayList
        Dim index As Integer
        Dim quoteChars As String
        Dim projDir As String
        Dim pchDir As String
        Try
            If compilerTool Is Nothing Then
                compilerTool = CType(cfg.Tools("VCCLCompilerTool"), VCCLCompilerTool)
            End If
            projDir = projNET.ProjectDirectory
            ' This sets the process-wide current directory, so GetFullPath below resolves relative
            ' entries against the project directory.
            System.IO.Directory.SetCurrentDirectory(projDir)
            'Initiate the parameters for getting all include dirs
            addInc = compilerTool.AdditionalIncludeDirectories
            addArray = extractAdditionalOptions(compilerTool.AdditionalOptions, "-i")
            ' Quote and apostrophe characters are stripped from both ends only, after whitespace
            ' is trimmed.
            quoteChars = """'"
            ' Get includes from CommandTool
            If addInc Is Nothing Then
                'Go directly to the next part
            Else
                ' Tokenize the string with the includes at every step
                dirName = addInc.Split(delimStr.ToCharArray)
                ' Remove whitespaces from every token and quotations only from the both
                For index = 0 To dirName.Length - 1
                    ' Evaluate expands project macros in the entry; trimming happens before and
                    ' after so that quotes inside the expansion are removed too.
                    dirName(index) = cfg.Evaluate(dirName(index).Trim)
                    dirName(index) = dirName(index).Trim(quoteChars.ToCharArray)

                    If dirName(index) <> Nothing Then
                        ' Paths are made absolute and lowercased, so "-i" entries that differ from
                        ' these only by case are not added again below. Entries from
                        ' AdditionalIncludeDirectories are not checked against each other.
                        colInclude.Add(System.IO.Path.GetFullPath(dirName(index)).ToLower())
                    End If
                Next
            End If

            'Initiates the second step of including dir's extraction
            If addArray IsNot Nothing Then
                For index = 0 To addArray.Count - 1
                    ' Elements are Object, so Trim is late-bound here. That relies on Option
                    ' Strict being off.
                    addArray(index) = cfg.Evaluate(CStr(addArray(index).Trim))
                    addArray(index) = addArray(index).Trim(quoteChars.ToCharArray)
                    addArray(index) = System.IO.Path.GetFullPath(addArray(index)).ToLower
                    If Not colInclude.Contains(addArray(index)) Then
                        colInclude.Add(addArray(index))
                    End If

                Next
            End If

            pchDir = getPrecompiledHeader(compilerTool)
            If pchDir IsNot Nothing Then
                ' pchDir is the precompiled header's directory as returned, not lowercased. Only
                ' an entry with identical case counts as a duplicate.
                If colInclude.IndexOf(pchDir) < 0 Then
                    colInclude.Add(pchDir)
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            System.Console.WriteLine(ex.ToString)
            Return Nothing
        End Try
        WriteLog("Additional Includes Directories created.")
        Return colInclude
    End Function

    ''' <summary>
    ''' Add the folders for the VC Project file.
    ''' </summary>
    ''' <returns>ArrayList. The array with the included folders.</returns>
    Private Overloads Shared Function getIncludeDirProject() As ArrayList
        Dim dirName As String() = Nothing ' Array of the include directories at every step
        Dim colInclude As New ArrayList ' Use list to avoid duplicates as possible

        Dim quoteChars As String
        Dim projDir As String
        Dim platform As VCPlatform
        Try
            'Add to the string for the include folders, in the part for Win32 platform, the additional folder for VC Project file
            If addIncludeDir.Equals("") Then
                platform = CType(projNET.Platforms("Win32"), VCPlatform)
                addIncludeDir = platform.IncludeDirectories
            End If
            projDir = projNET.ProjectDirectory
            System.IO.Directory.SetCurrentDirectory(projDir)
            quoteChars = """'"
            'Initiate the parameters for getting all include dirs
            If addIncludeDir Is Nothing Then
                'Go directly to the next part
            Else
                ' Tokenize the string with the includes at every step
                dirName = addIncludeDir.Split(delimStr.ToCharArray)
                ' Remove whitespaces from every token and quotations only from the both

                For index As Integer = 0 To dirName.Length - 1
                    ' Entries naming $(VCInstallDir) are dropped whole rather than evaluated.
                    If dirName(index).IndexOf("$(VCInstallDir)") < 0 Then
                        dirName(index) = cfg.Evaluate(dirName(index).Trim)
                        dirName(index) = dirName(index).Trim(quoteChars.ToCharArray)

                        If dirName(index) <> Nothing Then
                            'Convert relative path to absolute path
                            colInclude.Add(System.IO.Path.GetFullPath(dirName(index)))
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            System.Console.WriteLine(ex.ToString)
            Return Nothing
        End Try
        WriteLog("Include directories for project created")
        Return colInclude
    End Function

    ''' <summary>
    ''' Add the output VC Project directory.
    ''' </summary>
    ''' <returns>String.The name of the folder or empty string if the folder was not found.</returns>
    Private Overloads Shared Function getOutputVCProject() As String
        Dim vcOutput As String = ""

        vcOutput = cfg.Evaluate(cfg.OutputDirectory)
        If vcOutput IsNot Nothing Then
            vcOutput = System.IO.Path.GetFullPath(vcOutput)
        End If
        WriteLog("getOutputVCProject: " + vcOutput)
        Return vcOutput
    End Function


    ''' <summary>
    ''' Check the compiler tool for using precompiled header.
    ''' </summary>
    ''' <param name="compilerTool">VCCLCompilerTool. The compiler tool for the project.</param>
    ''' <returns>String. The header file if use precompiled header for the project, Null otherwise.
    ''' </returns>
    Private Overloads Shared Function getPrecompiledHeader(ByVal compilerTool As VCCLCompilerTool) As String
        Dim projPrecHeader As String
        Dim projDir As String
        Dim headerDir As String
        Dim quoteChars As String
        If compilerTool Is Nothing Then
            compilerTool = CType(cfg.Tools("VCCLCompilerTool"), VCCLCompilerTool)
        End If

        projPrecHeader = Nothing
        ' Try to get the auto pre-compiled header from the compiler tool
        If compilerTool.UsePrecompiledHeader <> pchOption.pchNone Then
            Try
                quoteChars = """'"
                projPrecHeader = compilerTool.PrecompiledHeaderThrough.Trim()
                projPrecHeader = projPrecHeader.Trim(quoteChars.ToCharArray)
                projDir = projNET.ProjectDirectory
                System.IO.Directory.SetCurrentDirectory(projDir)
                projPrecHeader = cfg.Evaluate(projPrecHeader)
                headerDir = IO.Path.GetDirectoryName(projPrecHeader)
                ' A bare name such as stdafx.h has no directory part and is placed in the project
                ' directory, giving for example C:\proj\stdafx.h. The method returns the directory
                ' (C:\proj), not the header file.
                If headerDir.Length = 0 Then
                    projPrecHeader = projDir + "\" + projPrecHeader
                End If
                projPrecHeader = System.IO.Path.GetFullPath(projPrecHeader)
                projPrecHeader = IO.Path.GetDirectoryName(projPrecHeader)
            Catch ex As Exception
                WriteLog(ex.ToString)
                System.Console.WriteLine(ex.ToString)
                Return Nothing
            End Try
        End If
        WriteLog("Precompiled header added")
        Return projPrecHeader
    End Function

    ''' <summary>
    ''' Extract the preprocessor definitions from the compiler tool.
    ''' </summary>
    ''' <param name="compilerTool">VCCLCompilerTool. The compiler tool for the project.</param>
    ''' <returns>String(). The array of the defines.</returns>
    Private Overloads Shared Function getDefines(Optional ByVal compilerTool As VCCLCompilerTool = Nothing) As String()
        If compilerTool Is Nothing Then
            compilerTool = CType(cfg.Tools("VCCLCompilerTool"), VCCLCompilerTool)
        End If

        ' Get defines from the command tool
        getDefines = Nothing

        ' Tokens are split on ',' and ';' and are not trimmed. "WIN32;_DEBUG;" gives {"WIN32",
        ' "_DEBUG", ""}, and the empty token is skipped when written.
        If compilerTool.PreprocessorDefinitions IsNot Nothing Then
            ' Tokenize the string with the defines at every step
            getDefines = compilerTool.PreprocessorDefinitions.Split(delimStr.ToCharArray())

        End If
        WriteLog("Defines created")
    End Function

    ''' <summary>
    ''' Treats the special options that implicitly set the conditional compilation marcros.
    ''' </summary>
    ''' <param name="compilerTool">VCCLCompilerTool. The compiler tool for the project.</param>
    ''' <param name="toolMidl">VCMidlTool. The Midl tool for the project.</param>
    ''' <param name="projConf">VCConfiguration. The configuration for the project.</param>
    ''' <returns>ArrayList. The array of the conditional compilation marcros.</returns>
    ''' <remarks>If the project configuration is Nothing, then the actual configuration from the compiler tool
    ''' is used. </remarks>
    Private Overloads Shared Function getPredefinedMacros(Optional ByVal compilerTool As VCCLCompilerTool = Nothing, _
                      Optional ByVal toolMidl As VCMidlTool = Nothing, _
                      Optional ByVal projConf As VCConfiguration = Nothing) As ArrayList

        If compilerTool Is Nothing Then
            compilerTool = CType(cfg.Tools("VCCLCompilerTool"), VCCLCompilerTool)
        End If

        If toolMidl Is Nothing Then
            toolMidl = CType(cfg.Tools("VCMidlTool"), VCMidlTool)
        End If

        Dim midlOptions As String = toolMidl.AdditionalOptions

        ' Create a new list to add the extra macros that are add by VC++. 
        ' Use list to avoid duplicates as possible
        ' Useful, as these options are not stored under the 'AdditionalOptions' 
        ' string
        Dim colMarco As New ArrayList
        Dim index As Integer
        Dim defineStr As String()
        Dim debugDefined As Boolean
        Dim addDefines As ArrayList

        ' Look for additional defines from the compiler tool
        defineStr = getDefines(compilerTool)
        ' _DEBUG is matched case-insensitively against the untrimmed tokens, so a debug runtime
        ' does not add it a second time when the defines already hold it. A token with surrounding
        ' spaces does not match.
        debugDefined = False
        addDefines = extractAdditionalOptions(compilerTool.AdditionalOptions, "-d")
        If defineStr IsNot Nothing Then
            For index = 0 To defineStr.Length - 1
                If defineStr(index).ToUpper = "_DEBUG" Then
                    debugDefined = True
                    Exit For
                End If
            Next

        End If
        If compilerTool.DefaultCharIsUnsigned Then
            colMarco.Add("_CHAR_UNSIGNED")
        End If

        If compilerTool.RuntimeTypeInfo Then
            colMarco.Add("_CPPRTTI")
        End If

        ' These mirror the macros the MSVC compiler implies for each runtime switch: /MT gives
        ' _MT, /MTd gives _MT and _DEBUG, /MD gives _DLL and _MT, /MDd gives all three, and /MLd
        ' gives _DEBUG. The plain single-threaded runtime adds nothing.
        Select Case compilerTool.RuntimeLibrary
            Case runtimeLibraryOption.rtMultiThreaded
                colMarco.Add("_MT")
            Case runtimeLibraryOption.rtMultiThreadedDebug
                colMarco.Add("_MT")
                If Not debugDefined Then
                    colMarco.Add("_DEBUG")
                End If
            Case runtimeLibraryOption.rtMultiThreadedDLL
                colMarco.Add("_DLL")
                colMarco.Add("_MT")
            Case runtimeLibraryOption.rtMultiThreadedDebugDLL
                colMarco.Add("_DLL")
                colMarco.Add("_MT")
                If Not debugDefined Then
                    colMarco.Add("_DEBUG")
                End If
            Case runtimeLibraryOption.rtSingleThreadedDebug
                If Not debugDefined Then
                    colMarco.Add("_DEBUG")
                End If

        End Select
        ' The /GX and /GZ tests look at the compiler's AdditionalOptions. InStr returns 0 when the
        ' text is absent.
        If InStr(compilerTool.AdditionalOptions, "/GX") > 0 Then
            colMarco.Add("_CPPUNWIND")
        End If

        If compilerTool.CompileAsManaged = compileAsManagedOptions.managedAssembly Then
            colMarco.Add("_MANAGED=1")
        End If
        Dim stackFrameChecks As Boolean = False
        If InStr(compilerTool.AdditionalOptions, "/GZ") > 0 Then
            stackFrameChecks = True
        End If

        If compilerTool.BasicRuntimeChecks <> basicRuntimeCheckOption.runtimeBasicCheckNone Or _
            compilerTool.SmallerTypeCheck Or stackFrameChecks Then
            colMarco.Add("__MSVC_RUNTIME_CHECKS")
        End If
        If compilerTool.TreatWChar_tAsBuiltInType Then
            colMarco.Add("_WCHAR_T_DEFINED")
            colMarco.Add("_NATIVE_WCHAR_T_DEFINED")
        End If

        If compilerTool.Detect64BitPortabilityProblems Then
            colMarco.Add("_Wp64")
        End If

        ' Add macros based on the configuration properties ---
        If cfg Is Nothing And projConf IsNot Nothing Then
            cfg = projConf
        End If
        If cfg.ATLMinimizesCRunTimeLibraryUsage Then
            colMarco.Add("_ATL_MIN_CRT")
        End If

        If cfg.useOfMfc = useOfMfc.useMfcDynamic Then
            colMarco.Add("_AFXDLL")
        End If

        If cfg.useOfATL = useOfATL.useATLStatic Then
            colMarco.Add("_ATL_STATIC_REGISTRY")
        End If

        If cfg.useOfATL = useOfATL.useATLDynamic Then
            colMarco.Add("_ATL_DLL")
        End If

        If cfg.CharacterSet = charSet.charSetMBCS Then
            colMarco.Add("_MBCS")
        End If

        If cfg.CharacterSet = charSet.charSetUnicode Then
            colMarco.Add("_UNICODE")
            colMarco.Add("UNICODE")
        End If

        ' Add other defines
        If addDefines IsNot Nothing Then
            For index = 0 To addDefines.Count - 1
                ' The candidate is upper-cased before the lookup, so "-d _mt" is dropped when _MT
                ' is already implied. A value carrying "=..." is compared whole.
                If Not colMarco.Contains(addDefines(index).toUpper) Then
                    colMarco.Add(addDefines(index))
                End If
            Next

        End If
        WriteLog("Predefined macros added")
        Return colMarco
    End Function

    ''' <summary>
    ''' List every project item and for each personality.
    ''' </summary>
    ''' <param name="item">VCProjectItem. The item to be listed.</param>
    ''' <param name="create">pchOption. The type of precompilation phase.</param>
    Private Overloads Shared Sub listItems(ByVal item As VCProjectItem, ByVal create As pchOption)
        WriteLog(item.ItemName)
        Try
            'Initiate the folder for the output
            Select Case item.Kind
                Case "VCProject"
                    ' Folder name example: project App, platform Win32, configuration Debug gives
                    ' App_Win32Debug. Each configuration gets its own output subfolder, so equally
                    ' named sources from different configurations do not overwrite each other.
                    Dim rootName As String = projNET.Name & "_" & cfg.Platform.Name & cfg.ConfigurationName
                    ' modify pretokenization option in order to have work-folder for VCPROJECT the same as for VCFILTER
                    If pretok Then
                        If create = pchOption.pchCreateUsingSpecific Then
                            ' The 0_/1_ prefixes keep the create and use passes in separate output
                            ' folders, distinct from the plain pass.
                            rootName = "0_create_" + rootName
                        ElseIf create = pchOption.pchUseUsingSpecific Then
                            rootName = "1_use_" + rootName
                        End If
                    End If
                    '
                    output = destPath + prjName + "\" + prjName + "_output\"
                    output = output + rootName + "\" 'Avoid the conflicts inside the outpu folder between the same names of the source files
                    createOutputDir(output)

                    ' A project or filter section is written only when some file below it matches
                    ' the source filter.
                    If (CheckFolderFilter(item, create)) Then
                        sw.WriteLine("StartProjectMarker")
                        sw.WriteLine("FolderName=" + rootName)
                        sw.WriteLine("SourcePath=" + projNET.ProjectDirectory)
                        sw.WriteLine("OutputPath=" + output)
                        sw.WriteLine("SubsPers=" + MsgPers)
                        sw.WriteLine("AnalPers=" + AnlPers)
                        WriteLog("VCProject ListProjectRoot: " & AnlPers)
                        sw.WriteLine("CompPers=" + CompPers)

                        Dim allItems As IVCCollection = CType(projNET.Items, IVCCollection)

                        If create = pchOption.pchCreateUsingSpecific And pretok Then
                            ' create via file for specifing the work mode folder
                            Dim cpphfile As New StreamWriter(CreatePersonalityFolder() + "cpph.via", False, System.Text.Encoding.Default)
                            cpphfile.WriteLine("-cpph")
                            cpphfile.Close()
                        End If
                        Dim pitem As VCProjectItem
                        For Each pitem In allItems
                            If pitem.Kind = "VCFile" Then
                                Dim vcFile As VCFile = CType(pitem, VCFile)
                                If pretok Then
                                    WriteLog("pch(" + vcFile.Name + ") = " + CStr(usePrecompiledHeader(vcFile)))

                                    ' The extension match here is case-insensitive. The VCFilter
                                    ' branch and CheckFolderFilter compare case-sensitively, so a
                                    ' file named X.CPP can pass this test and still be skipped
                                    ' elsewhere.
                                    If Array.IndexOf(Split(srcFilter.ToLower(), ";"), vcFile.Extension.ToLower()) >= 0 And _
                                        isSamePrecompilationPhase(vcFile, create) Then
                                        If create = pchOption.pchCreateUsingSpecific Then
                                            Dim aFileName As String = output + vcFile.Name
                                            ' For a file main.cpp in output folder
                                            ' ...\App_Win32Debug\, this writes -pph
                                            ' "...\App_Win32Debug\main.pph". The extension is cut
                                            ' at its last occurrence. settingsFile is always open
                                            ' here, because CreatePrj opens it whenever pretok is
                                            ' set.
                                            settingsFile.WriteLine("-pph " + """" + aFileName.Substring(0, aFileName.LastIndexOf(vcFile.Extension)) + ".pph" + """")
                                            ' The source is copied into the output folder,
                                            ' overwriting any earlier copy, and the copy rather
                                            ' than the original is listed in the project.
                                            File.Copy(vcFile.FullPath, aFileName, True)
                                            sw.WriteLine(aFileName)
                                        Else
                                            sw.WriteLine(vcFile.FullPath)
                                        End If
                                    End If
                                Else
                                    If Array.IndexOf(Split(srcFilter.ToLower(), ";"), vcFile.Extension.ToLower()) >= 0 Then
                                        sw.WriteLine(vcFile.FullPath)
                                    End If
                                End If
                            End If
                        Next
                        sw.WriteLine("EndContainedFilesMarker")
                        sw.WriteLine("StartSubProjectMarker")
                        Dim itemForList As VCProjectItem
                        For Each itemForList In allItems
                            ' iter tracks recursion depth for the log; Main logs its final value,
                            ' which is 0 after a full traversal.
                            iter += 1
                            WriteLog("iter = " & iter)
                            WriteLog("list project root: " & iter)
                            listItems(itemForList, create)
                            iter -= 1
                            WriteLog("iter iesit list items= " & iter)
                        Next
                        sw.WriteLine("EndSubProjectMarker")
                    End If

                Case "VCFilter"
                    Dim folder As VCProjectItem = item
                    If (CheckFolderFilter(folder, create)) Then
                        Dim fileName As String
                        If pretok = True Then
                            fileName = folder.Name
                            If create = pchOption.pchCreateUsingSpecific Then
                                fileName = "0_create_" + fileName
                            ElseIf create = pchOption.pchUseUsingSpecific Then
                                fileName = "1_use_" + fileName
                            End If
                        End If
                        sw.WriteLine("StartProjectMarker")

                        sw.WriteLine("FolderName=" & folder.Name)
                        WriteLog("FolderName=" & folder.Name)
                        sw.WriteLine("SourcePath=" + projNET.ProjectDirectory)
                        WriteLog("SourcePath=" + projNET.ProjectDirectory)
                        Dim path As String = output
                        Try
                            ' CanonicalName is appended so that nested filters get nested output
                            ' folders under the configuration folder.
                            path = path & folder.CanonicalName & "\"
                            WriteLog("Output dir in try: " & path)
                            createOutputDir(path)
                            Exit Try
                        Catch ex As System.Runtime.InteropServices.COMException
                            WriteLog("Output dir ex: " & ex.ToString)
                            Exit Try
                        Catch ex As Exception
                            WriteLog("Output dir ex: " & ex.ToString)
                            Exit Try
                        Finally
                            WriteLog("Created output path in finally branch: " & path)
                            createOutputDir(path)
                        End Try
                        sw.WriteLine("OutputPath=" + path)
                        sw.WriteLine("SubsPers=" + MsgPers)
                        sw.WriteLine("AnalPers=" + AnlPers)
                        sw.WriteLine("CompPers=" + CompPers)

                        WriteLog("VCFilter ListProjectRoot: " & AnlPers)
                        Dim myColFiles As IVCCollection = Nothing
                        Dim myColFolder As IVCCollection = Nothing
                        Dim srcFile As VCFile = Nothing

                        WriteLog("Folder befor extracting files and folders: " & folder.Name)
                        myColFiles = folder.Files
                        WriteLog("reach here: myColFiles = folder.Files" & myColFiles.Count)
                        If myColFiles IsNot Nothing Then
                            For Each srcFile In myColFiles
                                If pretok = True Then
                                    If Array.IndexOf(Split(srcFilter, ";"), srcFile.Extension) >= 0 And _
                                        isSamePrecompilationPhase(srcFile, create) Then
                                        If create = pchOption.pchCreateUsingSpecific Then
                                            Dim aFileName As String = path + srcFile.Name
                                            settingsFile.WriteLine("-pph " + """" + aFileName.Substring(0, aFileName.LastIndexOf(srcFile.Extension)) + ".pph" + """")
                                            File.Copy(srcFile.FullPath, aFileName, True)
                                            sw.WriteLine(aFileName)
                                        Else
                                            sw.WriteLine(srcFile.FullPath)
                                        End If
                                    End If
                                Else
                                    If Array.IndexOf(Split(srcFilter, ";"), srcFile.Extension) >= 0 Then
                                        sw.WriteLine(srcFile.FullPath)
                                    End If
                                End If
                            Next
                        End If
                        sw.WriteLine("EndContainedFilesMarker")
                        myColFolder = folder.Filters
                        WriteLog("reach here: myColFiles = folder.Filters " & myColFolder.Count)
                        If myColFolder IsNot Nothing Then
                            ' Filters write sub-project markers only when they have subfilters,
                            ' whereas the project root always writes them.
                            If myColFolder.Count > 0 Then
                                sw.WriteLine("StartSubProjectMarker")

                                Dim iItem As VCProjectItem
                                For Each iItem In myColFolder
                                    iter += 1
                                    WriteLog("list items: " & iter)
                                    listItems(iItem, create)
                                    iter -= 1
                                    WriteLog("iter iesit list items= " & iter)
                                Next
                                sw.WriteLine("EndSubProjectMarker")
                            End If
                        End If

                    End If
            End Select


        Catch ex As Exception
            ' An exception inside one item is only logged, and the parent's loop continues with
            ' the next item.
            WriteLog("ListItems" + item.ItemName + ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Check the content of a folder for filtering the files by extension.
    ''' </summary>
    ''' <param name="folder">VCProjectItem. The folder to be checked.</param>
    ''' <param name="create">pchOption. The type of the precompilation phase.</param>
    ''' <returns>Boolean. True if the folder content correspond to include at least one files, False otherwise.</returns>
    Private Overloads Shared Function CheckFolderFilter(ByRef folder As VCProjectItem, ByVal create As pchOption) As Boolean
        Dim areFiles As Boolean = False
        Try

            Dim items As IVCCollection = Nothing
            items = folder.Items
            Dim pitem As VCProjectItem
            pitem = Nothing

            ' The first file with a matching extension (with pretok, one of this pass's phase)
            ' decides the result for this folder. Subfolders are searched recursively and their
            ' results ORed in.
            For Each pitem In items
                WriteLog("CheckFolderS: " + pitem.ItemName)
                If pitem.Kind = "VCFile" Then
                    Dim vcFile As VCFile = CType(pitem, VCFile)
                    If Array.IndexOf(Split(srcFilter, ";"), vcFile.Extension) >= 0 Then
                        If pretok Then
                            If Not isSamePrecompilationPhase(vcFile, create) Then
                                Continue For
                            End If
                        End If
                        areFiles = True
                        Return areFiles
                    End If
                Else
                    WriteLog("CheckFolderS -1 : " + pitem.ItemName)
                    areFiles = areFiles Or CheckFolderFilter(pitem, create)

                End If
            Next

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            WriteLog(ex.ToString)
            ' A failure while scanning reports the folder as holding no files, so its section is
            ' left out.
            Return False
        End Try
        Return areFiles
    End Function


    ''' <summary>
    ''' Generate the full pathfor the QA project from where will be executed.
    ''' </summary>
    ''' <returns>String. The full path and name of the exec project</returns>
    Public Overloads Shared Function getQAPrj() As String
        Dim vcProjName As String = projNET.Name
        Dim prjName As String = vcProjName + product
        Dim filename As String
        ' Example: C:\out\AppQAC\AppQAC.prj.
        filename = destPath & prjName & "\" & prjName & ".prj"
        Return filename


    End Function


    Private Overloads Shared Function usePrecompiledHeader(ByRef file As VCFile) As Integer

        Dim pch As Integer = 0
        If file.FileConfigurations IsNot Nothing Then
            ' Loop through each file configuration
            For Each fileConfig As VCFileConfiguration In file.FileConfigurations
                Try
                    Dim tool As VCCLCompilerTool = CType(fileConfig.Tool, VCCLCompilerTool)

                    ' Only the file configuration whose name equals the current configuration's
                    ' name counts. The result stays 0 (pchNone) when none matches or its tool is
                    ' not a compiler tool.
                    If String.Equals(fileConfig.Name, cfg.Name) Then
                        pch = tool.UsePrecompiledHeader
                    End If
                Catch ex As Exception
                    WriteLog(ex.ToString())
                End Try
            Next

        End If
        Return pch
    End Function

    Private Overloads Shared Function CreatePrj() As Integer
        'Beginning the creation of the QA project file
        Try
            Dim allConfigs As IVCCollection
            allConfigs = CType(projNET.Configurations(), IVCCollection)
            prjName = projNET.Name & product
            WriteLog("Start creating QA project file: " + prjName)
            System.IO.Directory.SetCurrentDirectory(projNET.ProjectDirectory)
            'Start creating the project file
            Dim fileExport As String = "Project_" + prjName
            output = destPath + prjName + "\" + prjName + "_output\"

            createOutputDir(output)
            ' First line of the project file, written before any section.
            sw.WriteLine("VersionTag45")
            If (pretok) Then
                ' Opened in append mode, so running again adds to an existing settings.via instead
                ' of replacing it. The same applies to a --pcf file below.
                settingsFile = New System.IO.StreamWriter(output + "settings.via", True, System.Text.Encoding.Default)
                sw.WriteLine("ProjectConfigFile=" + output + "settings.via")
            Else
                If settingsFileName <> Nothing Then
                    settingsFile = New System.IO.StreamWriter(settingsFileName, True, System.Text.Encoding.Default)
                    sw.WriteLine("ProjectConfigFile=" + settingsFileName)
                End If
            End If

            ' The root section is written before any configuration is processed, so it carries the
            ' personalities chosen by setProjectPers.
            ListProjectRoot(fileExport)

            ' Open the project root
            sw.WriteLine("StartSubProjectMarker")

            ' For Each assigns the shared cfg field, so every helper called inside the loop
            ' (personality writing, include and macro lookup, listItems) works on the
            ' configuration of the current pass. When --cfg is given, only the configuration whose
            ' item is that same object is processed.
            For Each cfg In allConfigs
                If vccfgName Is Nothing OrElse allConfigs.Item(vccfgName) Is cfg Then
                    Dim defAnlPers As String
                    If pretok Then
                        defAnlPers = CreateNETAnalyserPers(Nothing, pchOption.pchCreateUsingSpecific)
                    Else
                        defAnlPers = CreateNETAnalyserPers(Nothing, pchOption.pchNone)
                    End If
                    If Not usrAnlPers Then
                        AnlPers = defAnlPers
                    End If
                    WriteLog("Create Analyser Pers: " + AnlPers)

                    ' With pretokenization each configuration is listed three times: create pass,
                    ' use pass, then plain pass. Each pass writes its analyser personality before
                    ' calling listItems, because listItems copies the current AnlPers into every
                    ' project section it writes.
                    If (pretok) Then
                        listItems(projNET, pchOption.pchCreateUsingSpecific)
                        defAnlPers = CreateNETAnalyserPers(Nothing, pchOption.pchUseUsingSpecific)
                        If Not usrAnlPers Then
                            AnlPers = defAnlPers
                        End If
                        listItems(projNET, pchOption.pchUseUsingSpecific)
                        ' ----------------
                        defAnlPers = CreateNETAnalyserPers(Nothing, pchOption.pchNone)
                        If Not usrAnlPers Then
                            AnlPers = defAnlPers
                        End If
                        listItems(projNET, pchOption.pchNone)
                    Else
                        listItems(projNET, pchOption.pchNone)
                    End If
                End If
            Next

            ' In pretok mode the user's --pcf file is chained from the generated settings.via
            ' rather than named directly in the project.
            If (pretok And Not settingsFileName Is Nothing) Then
                settingsFile.WriteLine("-via " + settingsFileName)
            End If

            If settingsFile IsNot Nothing Then
                settingsFile.Close()
            End If
            ' Closing the subproject marker
            sw.WriteLine("EndSubProjectMarker")
            WriteLog("Project created create prj: " & getQAPrj())
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            WriteLog(ex.ToString)
            Return 1
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Check if the current folder or item is set to be processed in the corresponding phase of the precomilation
    ''' </summary>
    ''' <param name="file">VCFile. The file to be checked.</param>
    ''' <param name="create">pchOption. The type of the pecompilation phase.</param>
    ''' <returns>Boolean. False if the precompilation phase for the folder or file is disabled.</returns>
    Private Overloads Shared Function isSamePrecompilationPhase(ByRef file As VCFile, ByVal create As pchOption) As Boolean
        ' Without pretokenization support this only admits files in the pchNone pass. For non-QAC
        ' products whose configuration uses a precompiled header, the file's own
        ' precompiled-header setting must equal the pass. For example, a file set to
        ' pchCreateUsingSpecific is listed only in the create pass.
        isSamePrecompilationPhase = create = pchOption.pchNone
        If Not product = "QAC" Then
            If getPrecompiledHeader(CType(cfg.Tools("VCCLCompilerTool"), VCCLCompilerTool)) IsNot Nothing Then
                isSamePrecompilationPhase = create = usePrecompiledHeader(file)
            End If
        End If

    End Function

    ''' <summary>
    ''' Begin the creation of the project file (*.prj file)
    ''' </summary>
    ''' <param name="name">String. The name of the projet as it was created through QA C/C++ GUI.</param>
    Private Overloads Shared Sub ListProjectRoot(ByVal name As String)

        Try
            sw.WriteLine("StartProjectMarker")
            sw.WriteLine("FolderName=" + name)
            sw.WriteLine("SourcePath=" + projNET.ProjectDirectory)
            sw.WriteLine("OutputPath=" + output)
            sw.WriteLine("SubsPers=" + MsgPers)
            sw.WriteLine("AnalPers=" + AnlPers)
            WriteLog("ListProjectRoot: " & AnlPers)
            sw.WriteLine("CompPers=" + CompPers)
            ' The root section lists no files; CreatePrj opens its sub-project block right after.
            sw.WriteLine("EndContainedFilesMarker")
        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Write text to the log file.
    ''' </summary>
    ''' <param name="text">String. The text to be written to the log file.</param>
    Public Overloads Shared Sub WriteLog(ByVal text As String)
        ' Only if log is available
        If isLog Then
            ' Lock the stream and write text and System Date and Time to log
            SyncLock (logFile)
                ' logFile is always open when isLog is set, because Main sets isLog only after
                ' opening it.
                logFile.WriteLine(TimeOfDay() & " " & text)
            End SyncLock
        End If
    End Sub

End Class
