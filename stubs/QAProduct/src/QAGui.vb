' Stand-in for the checker's GUI (qacanl.exe for QAC, qacppanl.exe for QACPP): it says which
' project it was given, and ends.
Module QAGui
    Sub Main(ByVal args As String())
        Dim name As String = IO.Path.GetFileName(Environment.GetCommandLineArgs()(0))
        Console.WriteLine(name & " (stand-in): " & If(args.Length = 0, "no project", "project " & String.Join(" ", args)))
    End Sub
End Module
