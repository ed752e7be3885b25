' Runs the integration's programs as their users do, and makes the folders and projects the tests need.
' The add-in and the layout are one per machine, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Helpers

    ' The checkout's root: the tests build into bin/.
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))

    Public ReadOnly Property Bin(ByVal name As String) As String
        Get
            Return Path.Combine(Root, "bin", name)
        End Get
    End Property

    ' Runs a program of bin/ with the arguments, in the folder given, and gives its exit code and output.
    Public Function Run(ByVal program As String, ByVal arguments As String, Optional ByVal folder As String = Nothing) As Tuple(Of Integer, String)
        Dim info As New Diagnostics.ProcessStartInfo(Bin(program), arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.WorkingDirectory = If(folder, Root)
        Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Tuple.Create(p.ExitCode, text)
        End Using
    End Function

    Public Function Xdo(ByVal arguments As String) As String
        Dim info As New Diagnostics.ProcessStartInfo("xdotool", arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
            Dim read As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(20000) Then p.Kill()
            Return read.Result
        End Using
    End Function

    ' The windows on the screen whose title matches (a regular expression, whole).
    Public Function Windows(ByVal title As String) As String()
        Return Xdo("search --onlyvisible --name ""^" & title & "$""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ' A window of that title that was not on the screen before, once it shows and has drawn itself;
    ' Nothing after 20 seconds. (On Mono a message box answered on a thread that has ended can stay
    ' mapped, so a title alone may name an old window.)
    Public Function Shown(ByVal title As String, ByVal before As String()) As String
        For i As Integer = 1 To 100
            Dim fresh As String = Windows(title).Except(before).FirstOrDefault()
            If fresh IsNot Nothing Then
                Threading.Thread.Sleep(1000)
                Return fresh
            End If
            Threading.Thread.Sleep(200)
        Next
        Return Nothing
    End Function

    ' Gives the window the keyboard and sends it the keys (xdotool's words).
    Public Sub TypeInto(ByVal window As String, ByVal keys As String)
        Assert.NotNull(window)
        Xdo("windowfocus --sync " & window & " " & keys)
    End Sub

    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "qanet-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' Writes App.vcproj in a new folder: one configuration per compiler tool attribute text given,
    ' named Cfg1, Cfg2, ..., and the files given (relative names; "Filter/name" puts one in a filter).
    Public Function WriteProject(ByVal files As String(), ByVal ParamArray compilerTools As String()) As String
        Dim folder As String = NewFolder()
        Dim configs As String = ""
        For i As Integer = 0 To compilerTools.Length - 1
            configs &= "<Configuration Name=""Cfg" & (i + 1) & "|Win32"" OutputDirectory=""out"">" & _
                "<Tool Name=""VCCLCompilerTool"" " & compilerTools(i) & "/><Tool Name=""VCMIDLTool""/></Configuration>"
        Next
        Dim items As String = ""
        For Each f As String In files
            File.WriteAllText(Path.Combine(folder, Path.GetFileName(f)), "int x;" & vbLf)
            Dim entry As String = "<File RelativePath="".\" & Path.GetFileName(f) & """/>"
            If f.Contains("/") Then entry = "<Filter Name=""" & f.Split("/"c)(0) & """>" & entry & "</Filter>"
            items &= entry
        Next
        File.WriteAllText(Path.Combine(folder, "App.vcproj"), _
            "<?xml version=""1.0""?><VisualStudioProject ProjectType=""Visual C++"" Version=""7.10"" Name=""App"">" & _
            "<Platforms><Platform Name=""Win32""/></Platforms><Configurations>" & configs & "</Configurations>" & _
            "<Files>" & items & "</Files></VisualStudioProject>")
        Return folder
    End Function

End Module
