' Wraps a native licence library for the add-in. Lock sets the working directory to a product's
' bin folder, passes the version parsed from the environment to the library, grabs the product
' licence and, when analysing, checks out a parser feature. Unlock and releaseFlexLM hand features
' back, and each step logs through Connect.WriteLog. The shared hasProdLic flag links these calls:
' it is set only when grabbing the product succeeds, test and userTest skip the library while it
' is False, and releaseFlexLM releases nothing without it. Lock must therefore run before any
' feature check, and releaseFlexLM clears the flag once all features are returned.
Imports System
Imports System.Globalization

#Const RELEASELIC = True


Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Windows.Forms

Public Class Licence
    'DLL functions
    <DllImport("licence.dll", EntryPoint:="setVer", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Private Shared Sub dll_setVer(ByVal version As Single)
    End Sub

    <DllImport("licence.dll", EntryPoint:="grabProduct", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Private Shared Function dll_grabProduct(ByVal product As TProduct) As Integer
    End Function
    <DllImport("licence.dll", EntryPoint:="test", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Private Shared Function dll_test(ByVal feature As TFeature) As Integer
    End Function
    <DllImport("licence.dll", EntryPoint:="userTest", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Private Shared Function dll_userTest(ByVal feature As TFeature) As Integer
    End Function
    <DllImport("licence.dll", EntryPoint:="release", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Private Shared Function dll_release(ByVal feature As TFeature) As Integer
    End Function
    <DllImport("licence.dll", EntryPoint:="lastError", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Private Shared Function dll_lastError() As Integer
    End Function

    ''' <summary>
    ''' Shared across all instances and calls. Constructing any Licence resets it to False, and so
    ''' does a full release in releaseFlexLM.
    ''' </summary>
    Private Shared hasProdLic As Boolean
    ''' <summary>
    ''' Holds the last version parsed by getSingleVer, or 0 after a parse failure. setVersion logs
    ''' this value.
    ''' </summary>
    Public Shared verSng As Single

    Public Sub New()
        hasProdLic = False
    End Sub

    Private Shared Function grabProduct(ByVal product As TProduct) As Boolean
        Try
            ' A nonzero result from the library converts to True. A zero result leaves hasProdLic
            ' as it was, so an earlier successful grab still counts; the OK log line is written
            ' whenever the call does not throw.
            If dll_grabProduct(product) Then
                hasProdLic = True
            End If
            Connect.WriteLog("Grab Product OK")
        Catch e As Exception
            Connect.WriteLog("Cannot grab product: " & e.ToString())
            Return False
        End Try
        Return hasProdLic
    End Function


    Private Shared Function setVersion(ByVal version As Single) As Boolean
        Try
            ' An exception from the native call, such as a missing DLL or entry point, is logged
            ' and reported as False.
            dll_setVer(version)
            Connect.WriteLog("Licence set version OK: " & String.Format("{0:n1}", verSng))
        Catch e As Exception
            Connect.WriteLog("Licence version could not be set: " & String.Format("{0:n1}", verSng))
            Connect.WriteLog(e.ToString())
            Return False
        End Try

        Return True
    End Function

    Private Shared Function test(ByVal feature As TFeature) As Boolean
        Dim retVal As Boolean = False
        Try
            ' Without a grabbed product the library is not called and the result is False. A zero
            ' result also gives False, and the log line is written in both cases.
            If hasProdLic Then
                If dll_test(feature) Then
                    retVal = True
                End If
            End If
            Connect.WriteLog("Licence feature ckeckin ok: " & feature.ToString())

        Catch e As Exception
            Connect.WriteLog("No checkin for licence feature: " & feature.ToString())
            Connect.WriteLog(e.ToString())
        End Try
        Return retVal
    End Function

    Private Shared Function userTest(ByVal feature As TFeature) As Boolean
        Dim retVal As Boolean = False
        Try
            If hasProdLic Then
                If dll_userTest(feature) Then
                    retVal = True
                End If
            End If
            Connect.WriteLog("Licence user test ckeckin ok: " & feature.ToString())

        Catch e As Exception
            Connect.WriteLog("Licence Failed user test: " & feature.ToString())
            Connect.WriteLog(e.ToString())
        End Try
        Return retVal
    End Function

    Private Shared Function release(ByVal feature As TFeature) As Boolean
        Try
            Dim res As Integer = 0
            ' The library's result code is only logged, so success here means only that the call
            ' did not throw.
            res = dll_release(feature)
            Connect.WriteLog("FlexLM license release OK: " & feature.ToString() & " res: " & res)

            Return True
        Catch e As Exception
            Connect.WriteLog("Could not release FlexLM: " & feature.ToString())
            Connect.WriteLog(e.ToString())
            MessageBox.Show("Could not release FlexLM: " & feature.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
    End Function

    Private Shared Function lastError() As Integer
        Return dll_lastError()
    End Function

    Public Shared Function [Lock](ByVal product As String, ByVal isAnalysing As Boolean) As Boolean
        Try
            ' getSingleVer returns 0 rather than throwing when the version text cannot be parsed.
            Dim ver As Single = getSingleVer(product)
            ' Enum.Parse throws for a name that is not in TProduct, and the Catch turns that into
            ' False.
            Dim valueToParse As Integer = CInt([Enum].Parse(GetType(TProduct), product))
            Dim productPath As String = PrlEnv.getProductPath(product) & "bin\"
            Directory.SetCurrentDirectory(productPath)

            Connect.WriteLog("Lock license: " & productPath & " " & product & String.Format("{0:n1}", ver))
            ' VB's And does not short-circuit, so grabProduct runs even when setVersion fails.
            ' Both must return True for the lock to succeed.
            If setVersion(ver) And grabProduct(CType(valueToParse, TProduct)) Then
                If isAnalysing Then
                    ' The result of the feature check is ignored, so Lock returns True once the
                    ' product is grabbed.
                    test(TFeature.PARSER_ENABLER)
                    Connect.WriteLog("License locked OK")
                End If
                Return True
            Else
                Connect.WriteLog("Cannot lock license: " & productPath & " " & product & String.Format("{0:n1}", ver))
                Return False
            End If
        Catch ex As Exception
            Connect.WriteLog(ex.ToString)
            Return False
        End Try


    End Function

    Private Shared Function getSingleVer(ByVal product As String) As Single
        Try
            Dim verStr As String = Nothing
            Dim consoleVer As String = Nothing
            If product = "QAC" Then
                verStr = PrlEnv.QACVersion
            Else
                verStr = PrlEnv.QACPPVersion
            End If
            ' The text is kept up to and including the first dot, followed only by the digits
            ' right after it. For example, "8.1.2" gives "8.1" because the scan stops at the
            ' second dot. With no dot, IndexOf gives -1, so every character is tested and "9a"
            ' yields "9".
            Dim vTokenStart As Integer = verStr.IndexOf(".")
            Dim ver() As Char = verStr.ToCharArray()
            For i As Integer = 0 To ver.Length - 1
                If i > vTokenStart Then
                    If Not Char.IsDigit(ver(i)) Then
                        Exit For
                    End If
                    consoleVer += ver(i)
                Else
                    consoleVer += ver(i)
                End If
            Next
            ' A dot separator is forced so that the conversion does not depend on the user's
            ' culture.
            Dim info As Globalization.NumberFormatInfo = (New System.Globalization.CultureInfo("en-GB", False)).NumberFormat
            info.NumberDecimalSeparator = "."
            verSng = Convert.ToSingle(consoleVer, info)
            Return verSng

        Catch ex As Exception
            ' A null version string or unparsable text ends up here and sets verSng to 0.
            Connect.WriteLog(ex.ToString)
            verSng = 0
            Return verSng
        End Try
    End Function

    Public Shared Function Unlock(ByVal product As String, ByVal isAnalysing As Boolean) As Boolean
        ' These two lines sit outside the Try, so a failure to find or enter the product folder
        ' reaches the caller.
        Dim productPath As String = PrlEnv.getProductPath(product) & "bin\"
        Directory.SetCurrentDirectory(productPath)
        Try
#If RELEASELIC Then
            ' The parser enabler is released only when no analysis is running. The block is
            ' compiled only while RELEASELIC is defined, as it is at the top of the file.
            If Not isAnalysing Then
                If release(TFeature.PARSER_ENABLER) Then
                    Connect.WriteLog("Licence> Unlock OK: " + TFeature.PARSER_ENABLER.ToString())
                    Return True
                Else
                    Connect.WriteLog("Licence> Cannot Unlock: " + TFeature.PARSER_ENABLER.ToString())
                    Return False
                End If
            End If
#End If
        Catch ex As Exception
            Connect.WriteLog(ex.ToString)
            Return False
        End Try
    End Function

    Public Shared Function releaseFlexLM(Optional ByVal onCloseAddin As Boolean = False) As Boolean
        Dim productName As String = Nothing
        Dim retVal As Boolean = False
        Dim releaseMsg As String
        Dim qac As String = PrlEnv.QACVersion
        Dim qacpp As String = PrlEnv.QACPPVersion
        releaseMsg = vbCrLf & "QA C/C++ VS .NET Integration" & vbCrLf & "Info: FlexLM license has been released"
        Try
            ' With both versions set, retVal marks that both output panes get the message; the
            ' working directory is left unchanged and productName stays Nothing. With neither
            ' version set, the Else branch picks QACPP.
            If qac IsNot Nothing And qacpp IsNot Nothing Then
                retVal = True
            ElseIf qac IsNot Nothing Then
                Dim productPath As String = PrlEnv.getProductPath("QAC") & "bin\"
                Directory.SetCurrentDirectory(productPath)
                productName = "QAC"
            Else
                Dim productPath As String = PrlEnv.getProductPath("QACPP") & "bin\"
                Directory.SetCurrentDirectory(productPath)
                productName = "QACPP"
            End If
            ' Not binds more loosely than =, so this reads as "not CommandsQA.isAnalysing, or not
            ' GenerateProject.isAnalysing". It proceeds unless both flags are True.
            If Not CommandsQA.isAnalysing = True Or Not GenerateProject.isAnalysing = True Then
                If hasProdLic = True Then
                    ' And evaluates every release call, so all seven features are attempted even
                    ' after one fails. hasProdLic is cleared only when every call returns True.
                    If release(TFeature.PARSER) And release(TFeature.PARSER_ENABLER) And release(TFeature.ERRDSP) And release(TFeature.MESSAGE_BROWSER) And release(TFeature.PRJDSP) And release(TFeature.GUI) And release(TFeature.ROOT) Then
                        hasProdLic = False
                        ' When the add-in is closing, the pane messages are skipped, but the
                        ' release is still logged and reported as True.
                        If Not onCloseAddin Then
                            If retVal Then
                                CommandsQA.AddQAPane("QAC Output", False)
                                CommandsQA.WriteToQAPane("QAC Output", releaseMsg)
                                Connect.WriteLog("Release QAC license")

                                CommandsQA.AddQAPane("QACPP Output", False)
                                CommandsQA.WriteToQAPane("QACPP Output", releaseMsg)
                                Connect.WriteLog("Release QAC++ license")

                            Else
                                CommandsQA.AddQAPane(productName & " Output", False)
                                CommandsQA.WriteToQAPane(productName & " Output", releaseMsg)
                                Connect.WriteLog("Release " & productName & " license")
                            End If
                        End If
                        Connect.WriteLog("Release FlexLM license: OK")
                        Return True
                    Else
                        ' No Return follows, so the function ends with its default value of False.
                        Connect.WriteLog("Cannot release license")
                    End If
                Else
                    Connect.WriteLog("Cannot release license: license server not started.")
                    Return False
                End If
            Else
                Connect.WriteLog("Cannot release license: analysis in progress.")
                Return False
            End If

        Catch e As Exception
            Connect.WriteLog(e.ToString)
            Return False
        End Try
    End Function

End Class
