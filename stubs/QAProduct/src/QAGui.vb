' Stand-in for the checker's GUI (qacanl.exe for QAC, qacppanl.exe for QACPP): it says which
' project it was given, and whether that file is there, and ends.
Module QAGui
    Sub Main(ByVal args As String())
        Dim name As String = IO.Path.GetFileName(Environment.GetCommandLineArgs()(0))
        Dim project As String = String.Join(" ", args)
        Console.WriteLine(name & " (stand-in): " & If(args.Length = 0, "no project", "project " & project & If(IO.File.Exists(project), "", " (not there)")))
    End Sub
End Module
