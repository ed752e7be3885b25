' Copies the bytes of the file named by the first command-line argument into the binary registry
' value AboutBoxIcon under a machine-wide add-in key, printing any exception to the console.
Option Explicit On 

Imports Microsoft.Win32
Imports System.IO


Module SetAboutBox
    Sub Main()

        Try
            Dim HKLMKey As RegistryKey
            Dim HKLMPATH As String
            HKLMPATH = "SOFTWARE\\Microsoft\\VisualStudio\\7.1\\AddIns\\" & _
                "QANetAddin.Connect"

            ' The True argument opens the key writable so SetValue can store the value; a missing
            ' key gives Nothing.
            HKLMKey = Registry.LocalMachine.OpenSubKey(HKLMPATH, True)

            Dim iconData As Byte()
            Dim datIn As FileStream
            Dim iconFile As String
            Dim i As Integer

            ' Index 0 holds the program path, so index 1 is the first user argument; with no
            ' argument this throws and the Catch prints it.
            iconFile = Environment.GetCommandLineArgs()(1)
            If (File.Exists(iconFile)) Then
                datIn = File.OpenRead(iconFile)
                ReDim iconData(CInt(datIn.Length) - 1)
                For i = 0 To (datIn.Length - 1)
                    iconData(i) = CByte(datIn.ReadByte())
                Next i
                datIn.Close()
                HKLMKey.SetValue("AboutBoxIcon", iconData)
            End If
            If HKLMKey IsNot Nothing Then HKLMKey.Close()
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
    End Sub
End Module
