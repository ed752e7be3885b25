' ProjectConverterNET, run as its users run it: a process with its command line.
Public Class ConverterTests

    ''' <summary>
    ''' The example project is only read here; every test writes into a fresh folder from NewFolder,
    ''' so runs never see each other's output.
    ''' </summary>
    Private Shared ReadOnly Sample As String = Path.Combine(Root, "example", "Demo", "Demo.vcproj")

    ''' <summary>
    ''' Runs the converter with Root as working directory and returns its exit code and standard
    ''' output; tests that pass App.vcproj or --file by bare name call Run with their own folder
    ''' instead.
    ''' </summary>
    Private Shared Function Convert(ByVal arguments As String) As Tuple(Of Integer, String)
        Return Run("ProjectConverterNET.exe", arguments)
    End Function

    Private Shared Function Lines(ByVal ParamArray parts As String()) As String()
        ' Trimming U+FEFF from both ends of each line keeps a byte order mark left in the text
        ' from breaking exact comparisons such as prj(0) against the version tag.
        Return File.ReadAllLines(Path.Combine(parts)).Select(Function(l) l.Trim(ChrW(&HFEFF))).ToArray()
    End Function

    <Fact>
    Public Sub ConvertsTheSampleIntoAProjectAndPersonalities()
        Dim out As String = NewFolder()
        ' The product comes first; output lands in out/<project><product>, so Demo with QAC gives
        ' DemoQAC/DemoQAC.prj.
        Dim r = Convert("QAC --vc """ & Sample & """ --op " & out)
        Assert.Equal(0, r.Item1)
        Dim prj As String() = Lines(out, "DemoQAC", "DemoQAC.prj")
        Assert.Equal("VersionTag45", prj(0))
        ' A section per configuration, and per filter holding a .c file: the C++ sources are not listed.
        Assert.Equal({"Project_DemoQAC", "Demo_Win32Debug", "Source Files", "Legacy", "Demo_Win32Release", "Source Files", "Legacy"}, _
                     prj.Where(Function(l) l.StartsWith("FolderName=")).Select(Function(l) l.Substring(11)).ToArray())
        ' crc.c is listed twice, once in the Legacy section of each configuration.
        Assert.Equal(2, prj.Count(Function(l) l.EndsWith("crc.c")))
        Assert.DoesNotContain(prj, Function(l) l.EndsWith(".cpp"))
        Dim pers As String = Path.Combine(out, "DemoQAC", "DemoQAC_personalities")
        For Each name As String In {"Default.p_a", "Default.p_c", "Default.p_s"}
            ' The file name is the failure message, so a failing run names the missing file.
            Assert.True(File.Exists(Path.Combine(pers, name)), name)
        Next
        ' A configuration's analyser personality is named <project>_<platform><configuration>.
        Dim debug As String() = Lines(pers, "Demo_Win32Debug.p_a")
        ' Include folders, from the settings, the additional options and the -@ option file.
        Assert.Contains(debug, Function(l) l.StartsWith("-i ") AndAlso l.EndsWith("/include""", StringComparison.OrdinalIgnoreCase))
        Assert.Contains(debug, Function(l) l.StartsWith("-i ") AndAlso l.EndsWith("/rsp""", StringComparison.OrdinalIgnoreCase))
        Assert.Contains(debug, Function(l) l.StartsWith("-q ") AndAlso l.EndsWith("Debug"""))
        ' Defines, the macros that the debug runtime and the checks imply, and the options' -d.
        For Each d As String In {"WIN32", "_DEBUG", "_MT", "__MSVC_RUNTIME_CHECKS", "_MBCS", "DEMO_LEVEL=2", "FROM_RSP"}
            ' Each define must be a whole line of the form -d "NAME".
            Assert.Contains("-d """ & d & """", debug)
        Next
        ' _DEBUG comes from both the settings and the debug runtime, yet appears once.
        Assert.Equal(1, debug.Count(Function(l) l = "-d ""_DEBUG"""))
        ' The Release configuration's DLL runtime implies _DLL, as the "2" and "3" cases of
        ' RuntimeLibraryImpliesItsMacros expect.
        Assert.Contains("-d ""_DLL""", Lines(pers, "Demo_Win32Release.p_a"))
    End Sub

    <Fact>
    Public Sub OptionsShowInTheOutput()
        ' Makes Src/a.cpp inside a Src filter, with b.cxx and c.c at the top, and two
        ' configurations: Cfg1 defining ONE, Cfg2 defining TWO.
        Dim folder As String = WriteProject({"Src/a.cpp", "b.cxx", "c.c"}, "PreprocessorDefinitions=""ONE""", "PreprocessorDefinitions=""TWO""")
        Dim out As String = NewFolder()
        ' Each option maps to one output line below: --pcf, --mp, --ap and --cp to .prj keys;
        ' --tab 4 to -tab 4; --id 2 to -liw 2.
        Dim r = Convert("QACPP --vc " & folder & "/App.vcproj --op " & out & " --ext .cpp;.c --mp m.p_s --ap a.p_a --cp c.p_c --tab 4 --id 2 --cfg Cfg2|Win32 --pcf my.via")
        Assert.Equal(0, r.Item1)
        Dim prj As String() = Lines(out, "AppQACPP", "AppQACPP.prj")
        Assert.Contains("ProjectConfigFile=my.via", prj)
        Assert.Contains("SubsPers=m.p_s", prj)
        Assert.Contains("AnalPers=a.p_a", prj)
        Assert.Contains("CompPers=c.p_c", prj)
        ' --cfg: only that configuration; --ext: .cpp and .c but not .cxx.
        Assert.Contains("FolderName=App_Win32Cfg2", prj)
        Assert.DoesNotContain("FolderName=App_Win32Cfg1", prj)
        Assert.Contains(prj, Function(l) l.EndsWith("/a.cpp"))
        Assert.Contains(prj, Function(l) l.EndsWith("/c.c"))
        Assert.DoesNotContain(prj, Function(l) l.EndsWith("b.cxx"))
        Dim pa As String() = Lines(out, "AppQACPP", "AppQACPP_personalities", "App_Win32Cfg2.p_a")
        Assert.Contains("-d ""TWO""", pa)
        Assert.Contains("-tab 4", pa)
        Assert.Contains("-liw 2", pa)
        ' The platform's include folders are -si lines for the C++ product.
        Assert.Contains(pa, Function(l) l.StartsWith("-si "))
        Assert.False(File.Exists(Path.Combine(out, "AppQACPP", "AppQACPP_personalities", "App_Win32Cfg1.p_a")))
    End Sub

    <Fact>
    Public Sub PretokenisationWritesTheCreateUseAndPlainPasses()
        Dim folder As String = WriteProject({"main.cpp", "pch.cpp", "plain.cpp"}, _
            "UsePrecompiledHeader=""3"" PrecompiledHeaderThrough=""pch.h""")
        Dim vcproj As String = Path.Combine(folder, "App.vcproj")
        ' The search texts must match WriteProject's entries character for character; otherwise
        ' Replace changes nothing and both files keep the project-wide setting.
        File.WriteAllText(vcproj, File.ReadAllText(vcproj) _
            .Replace("<File RelativePath="".\pch.cpp""/>", "<File RelativePath="".\pch.cpp""><FileConfiguration Name=""Cfg1|Win32""><Tool Name=""VCCLCompilerTool"" UsePrecompiledHeader=""1""/></FileConfiguration></File>") _
            .Replace("<File RelativePath="".\plain.cpp""/>", "<File RelativePath="".\plain.cpp""><FileConfiguration Name=""Cfg1|Win32""><Tool Name=""VCCLCompilerTool"" UsePrecompiledHeader=""0""/></FileConfiguration></File>"))
        Dim out As String = NewFolder()
        Assert.Equal(0, Convert("QACPP --vc " & vcproj & " --op " & out & " --pretok").Item1)
        Dim prj As String() = Lines(out, "AppQACPP", "AppQACPP.prj")
        Dim output As String = Path.Combine(out, "AppQACPP", "AppQACPP_output")
        ' The create pass works on a copy of pch.cpp inside its own numbered folder under
        ' <project><product>_output.
        Dim copied As String = Path.Combine(output, "0_create_App_Win32Cfg1", "pch.cpp")
        ' The create pass lists the copy of the file that creates the header; the use and plain passes the originals.
        Assert.Equal({"0_create_App_Win32Cfg1", "1_use_App_Win32Cfg1", "App_Win32Cfg1"}, _
                     prj.Where(Function(l) l.StartsWith("FolderName=App") OrElse l.StartsWith("FolderName=0_") OrElse l.StartsWith("FolderName=1_")).Select(Function(l) l.Substring(11)).ToArray())
        ' Backslashes become slashes and GetFullPath normalises the rest, so the listed paths
        ' compare equal to Path.Combine results, in the order create, use, plain.
        Dim listed As String() = prj.Where(Function(l) l.EndsWith(".cpp")).Select(Function(l) Path.GetFullPath(l.Replace("\", "/"))).ToArray()
        Assert.Equal({copied, Path.Combine(folder, "main.cpp"), Path.Combine(folder, "plain.cpp")}, listed)
        Assert.True(File.Exists(copied))
        ' settings.via holds a single -pph line naming the header that the create pass produces.
        Assert.Equal({"-pph """ & Path.Combine(output, "0_create_App_Win32Cfg1", "pch.pph") & """"}, _
                     Lines(output, "settings.via").Select(Function(l) l.Replace("\", "/")).ToArray())
        Dim pers As String = Path.Combine(out, "AppQACPP", "AppQACPP_personalities")
        Assert.Equal({"-cpph"}, Lines(pers, "cpph.via"))
        ' Only the create personality pulls in cpph.via, whose single -cpph line asks for the
        ' header to be created.
        Assert.Contains(Lines(pers, "App_Win32Cfg1_create.p_a"), Function(l) l.StartsWith("-via ") AndAlso l.Contains("cpph.via"))
        Assert.True(File.Exists(Path.Combine(pers, "App_Win32Cfg1_use.p_a")))
    End Sub

    <Fact>
    Public Sub FileWritesOnlyThatConfigurationsPersonality()
        Dim folder As String = NewFolder()
        Dim r = Run("ProjectConverterNET.exe", "QAC --vc """ & Sample & """ --file only.p_a --cfg Release|Win32", folder)
        Assert.Equal(0, r.Item1)
        Assert.Equal({"only.p_a"}, Directory.GetFileSystemEntries(folder).Select(Function(f) Path.GetFileName(f)).ToArray())
        Dim pa As String() = Lines(folder, "only.p_a")
        ' Release is chosen, so NDEBUG is written and Debug's _DEBUG is not.
        Assert.Contains("-d ""NDEBUG""", pa)
        Assert.DoesNotContain("-d ""_DEBUG""", pa)
        ' An unknown configuration writes nothing, and a personality that cannot be written fails too.
        Assert.Equal(1, Run("ProjectConverterNET.exe", "QAC --vc """ & Sample & """ --file other.p_a --cfg Nope", folder).Item1)
        Assert.False(File.Exists(Path.Combine(folder, "other.p_a")))
        ' The folder nowhere does not exist, so writing fails and the exit code is 1.
        Assert.Equal(1, Run("ProjectConverterNET.exe", "QAC --vc """ & Sample & """ --file nowhere/other.p_a --cfg Release|Win32", folder).Item1)
    End Sub

    <Theory>
    <InlineData("", 1, "Usage: projectConvertorNET")>
    <InlineData("--ver", 0, "Project Converter ")>
    <InlineData("QAC", 2, " VC project  must be defined.")>
    <InlineData("--vc x.vcproj", 2, " product  must be defined.")>
    <InlineData("QAC --vc nothere.vcproj", 3, "Cannot find the project specified!")>
    Public Sub VersionUsageAndErrorsEndWithTheirCode(ByVal arguments As String, ByVal code As Integer, ByVal text As String)
        Dim r = Convert(arguments)
        Assert.Equal(code, r.Item1)
        ' Only a substring of standard output is checked; the double spaces in the expected texts
        ' are kept as they stand.
        Assert.Contains(text, r.Item2)
    End Sub

    ' The runtime library implies the compiler's own macros; _DEBUG is not written twice.
    <Theory>
    <InlineData("0", "", "_MT")>
    <InlineData("1", "", "_MT _DEBUG")>
    <InlineData("2", "", "_DLL _MT")>
    <InlineData("3", "_DEBUG", "_DLL _MT")>
    <InlineData("4", "", "")>
    <InlineData("5", "", "_DEBUG")>
    Public Sub RuntimeLibraryImpliesItsMacros(ByVal library As String, ByVal defines As String, ByVal macros As String)
        Dim folder As String = WriteProject({"a.c"}, "RuntimeLibrary=""" & library & """ PreprocessorDefinitions=""" & defines & """")
        ' --cfg Cfg1 is given without a platform, which the converter also accepts.
        Assert.Equal(0, Run("ProjectConverterNET.exe", "QAC --vc App.vcproj --file out.p_a --cfg Cfg1", folder).Item1)
        ' Substring(4) drops -d and the opening quote, and Trim drops the closing one: -d "_MT"
        ' becomes _MT.
        Dim written As String() = Lines(folder, "out.p_a").Where(Function(l) l.StartsWith("-d ")).Select(Function(l) l.Substring(4).Trim(""""c)).ToArray()
        ' Order matters: defines come first, then implied macros; library "1" gives {_MT, _DEBUG},
        ' and "4" gives an empty array, meaning no -d lines at all.
        Assert.Equal((defines & " " & macros).Split({" "c}, StringSplitOptions.RemoveEmptyEntries), written)
    End Sub

    ' Option files named with @ are read, nested ones too; a missing one adds nothing.
    <Fact>
    Public Sub OptionFilesAreFollowed()
        Dim folder As String = WriteProject({"a.c"}, "AdditionalOptions=""-d A @one.rsp""")
        ' one.rsp names two.rsp, so following files must recurse.
        File.WriteAllText(Path.Combine(folder, "one.rsp"), "-d B" & vbLf & "@two.rsp" & vbLf)
        File.WriteAllText(Path.Combine(folder, "two.rsp"), "-d C -i inc" & vbLf)
        ' The exit code is not checked here; only the written personality is.
        Run("ProjectConverterNET.exe", "QAC --vc App.vcproj --file out.p_a --cfg Cfg1", folder)
        Dim pa As String() = Lines(folder, "out.p_a")
        ' A, B and C come from the options, one.rsp and two.rsp, in the order they are met.
        Assert.Equal({"A", "B", "C"}, pa.Where(Function(l) l.StartsWith("-d ")).Select(Function(l) l.Substring(4).Trim(""""c)).ToArray())
        ' The relative inc from two.rsp is resolved against the project folder.
        Assert.Contains("-i """ & Path.Combine(folder, "inc").ToLower() & """", pa)
        File.Delete(Path.Combine(folder, "two.rsp"))
        Run("ProjectConverterNET.exe", "QAC --vc App.vcproj --file out.p_a --cfg Cfg1", folder)
        ' With two.rsp gone, C and the include disappear while the run still rewrites out.p_a.
        Assert.Equal({"A", "B"}, Lines(folder, "out.p_a").Where(Function(l) l.StartsWith("-d ")).Select(Function(l) l.Substring(4).Trim(""""c)).ToArray())
    End Sub

End Class
