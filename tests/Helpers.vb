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
