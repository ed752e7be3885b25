' Loads, edits and saves the integration settings kept in a per-product qanet.cfg under
' QAConfigLoc, moving values between cfgSettings and the form's controls. On load the form closes
' at once unless product, QAConfigLoc and prodPath are all set. It then copies each stored key
' into its control and, when a compiler personality path is present, calls Populate to list that
' file's include paths and macro definitions. The picker buttons fill the path boxes, with the
' compiler picker also re-running Populate, and the edit buttons open those paths in write. OK
' writes every key back, and when header analysis is on it also clears that setting in the other
' product's configuration.
Option Explicit On

Imports QANetAddin
Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports Microsoft.VisualBasic

Partial Public Class ConfigurationQA
    Inherits System.Windows.Forms.Form

    Private Sub ConfigurationQA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All three values feed the paths built below, so the dialog closes before touching any
        ' control if one of them is unset.
        If product Is Nothing Or QAConfigLoc Is Nothing Or prodPath Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        Try
            ' The HMWarnings option is shown only for QACPP and is hidden for every other product.
            If (product = "QACPP") Then HMWarnings.Visible = True Else HMWarnings.Visible = False

            ' QAConfigLoc is joined directly to the file name, so it must already end with a path
            ' separator.
            Dim lastConfigFile As System.String = QAConfigLoc + "qanet.cfg"
            cfgSettings.DocumentName = lastConfigFile
            Me.TBCompiler.Text = cfgSettings.MyGet("TBCompiler.Text")
            TBMessage.Text = cfgSettings.MyGet("TBMessage.Text")
            ' CBool throws if a stored value is text it cannot convert, for example an empty
            ' string. The catch below then reports the error and closes the form, so a damaged key
            ' blocks the whole dialog.
            RBHtml.Checked = CBool(cfgSettings.MyGet("RBHtml.Checked"))
            RBMsgBrw.Checked = CBool(cfgSettings.MyGet("RBMsgBrw.Checked"))
            RBMsgVS.Checked = CBool(cfgSettings.MyGet("RBMsgVS.Checked"))
            CBDiagMode.Checked = CBool(cfgSettings.MyGet("CBDiagMode.Checked"))
            CBHdrWarning.Checked = CBool(cfgSettings.MyGet("CBHdrWarning.Checked"))
            CBCMA.Checked = CBool(cfgSettings.MyGet("CBCMA.Checked"))
            CBInclHst.Checked = CBool(cfgSettings.MyGet("CBInclHst.Checked"))
            ' For other products the hidden checkbox keeps its designer value, although OK still
            ' saves it.
            If product.Equals("QACPP") Then HMWarnings.Checked = CBool(cfgSettings.MyGet("HMWarnings.Checked"))
            CBAnalyseHdr.Checked = CBool(cfgSettings.MyGet("CBAnalyseHdr.Checked"))
            TBSrcExt.Text = cfgSettings.MyGet("TBSrcExt.Text")
            TBHdrExt.Text = cfgSettings.MyGet("TBHdrExt.Text")
            TBAdditionalVia.Text = cfgSettings.MyGet("TBAdditionalVia.Text")
            ' The window title is also read from the configuration rather than fixed in the form.
            Me.Text = cfgSettings.MyGet("ConfigurationQA.Text")
            ' Comparing a string with Nothing in VB treats Nothing as an empty string, so Populate
            ' runs only when a compiler path is actually stored.
            If TBCompiler.Text <> Nothing Then Populate(TBCompiler.Text)

        Catch eLoad As Exception
            MessageBox.Show("Cannot find Target Integration!" + vbCrLf + eLoad.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Me.Close()
        End Try
    End Sub

    Private Sub ButtonSelectC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectC.Click
        Dim oFileDialogSC As New System.Windows.Forms.OpenFileDialog()
        Dim fStreamSC As System.IO.Stream

        Try
            oFileDialogSC.InitialDirectory = prodPath + "\personalities"
            oFileDialogSC.Filter = "Compiler Personality Files (*.p_c)|*.p_c|All files (*.*)|*.*"
            oFileDialogSC.Multiselect = False
            oFileDialogSC.RestoreDirectory = True
            oFileDialogSC.CheckFileExists = True
            oFileDialogSC.Title = "Open Compiler Personality"

            If oFileDialogSC.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The stream is opened only to confirm that the chosen file can be read, and it is
                ' closed straight away. Only the file name is kept.
                fStreamSC = oFileDialogSC.OpenFile()

                If Not fStreamSC Is Nothing Then
                    Me.TBCompiler.Text = oFileDialogSC.FileName
                    fStreamSC.Close()
                End If
            End If

            ' This runs even when the dialog is cancelled, so the lists are rebuilt from whatever
            ' path the box already holds.
            If TBCompiler.Text <> Nothing Then Populate(TBCompiler.Text)

        Catch eC As Exception
            MessageBox.Show("Wrong Product Path argument!" + vbCrLf + eC.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ButtonSelectMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectMsg.Click
        Dim oFileDialogMsg As New System.Windows.Forms.OpenFileDialog()
        Dim fStreamMsg As System.IO.Stream

        Try
            oFileDialogMsg.InitialDirectory = prodPath + "\personalities"
            oFileDialogMsg.Filter = "Message Personality Files (*.p_s)|*.p_s|All files (*.*)|*.*"
            oFileDialogMsg.Multiselect = False
            oFileDialogMsg.RestoreDirectory = True
            oFileDialogMsg.CheckFileExists = True
            oFileDialogMsg.Title = "Open Message Personality"

            If oFileDialogMsg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' As with the compiler picker, the file is opened only to confirm it is readable,
                ' and just its name is stored.
                fStreamMsg = oFileDialogMsg.OpenFile()

                If Not fStreamMsg Is Nothing Then
                    Me.TBMessage.Text = oFileDialogMsg.FileName
                    fStreamMsg.Close()
                End If
            End If

        Catch eMsg As Exception
            MessageBox.Show("Wrong Product Path argument!" + vbCrLf + eMsg.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            Dim lastConfigFile As System.String = QAConfigLoc + "qanet.cfg"
            Dim result As String
            ' Each value is written straight to the file. The returned strings are kept in result
            ' but never inspected.
            result = cfgSettings.Save_Config_Parameter("TBCompiler.Text", TBCompiler.Text, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("TBMessage.Text", TBMessage.Text, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("RBHtml.Checked", RBHtml.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("RBMsgBrw.Checked", RBMsgBrw.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("RBMsgVS.Checked", RBMsgVS.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("CBDiagMode.Checked", CBDiagMode.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("CBHdrWarning.Checked", CBHdrWarning.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("CBCMA.Checked", CBCMA.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("CBInclHst.Checked", CBInclHst.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("HMWarnings.Checked", HMWarnings.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("CBAnalyseHdr.Checked", CBAnalyseHdr.Checked, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("TBSrcExt.Text", TBSrcExt.Text, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("TBHdrExt.Text", TBHdrExt.Text, lastConfigFile)
            result = cfgSettings.Save_Config_Parameter("TBAdditionalVia.Text", TBAdditionalVia.Text, lastConfigFile)

            ' Header analysis is kept on for only one product at a time. The current product's
            ' headers are saved, then the other product's file is updated.
            If (CBAnalyseHdr.Checked = True) Then
                QANetAddin.Utills.saveProductHeaders(product.ToUpper)
                'reset other product's CBAnalyseHdr:
                Dim otherProductConfig As String
                ' Products other than QAC are treated as QACPP, so their counterpart file is the
                ' QAC one.
                If (product.ToUpper.Equals("QAC")) Then
                    otherProductConfig = PrlEnv.QANetPath + "QACPP\qanet.cfg"
                Else
                    otherProductConfig = PrlEnv.QANetPath + "QAC\qanet.cfg"
                End If
                Dim otherCfgSettings As MySettings = New MySettings()
                otherCfgSettings.DocumentName = otherProductConfig
                ' Inside this branch CBAnalyseHdr is checked, so Not gives False, which turns the
                ' option off for the other product.
                result = otherCfgSettings.Save_Config_Parameter("CBAnalyseHdr.Checked", Not CBAnalyseHdr.Checked, otherProductConfig)
            End If
            ' The form closes only after every write has succeeded. An exception leaves it open
            ' and shows the message.
            Me.Close()
        Catch eSave As Exception
            MessageBox.Show("Cannot save configuration!" + vbCrLf + eSave.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Button_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Help.Click
        Dim myProcess As New System.Diagnostics.Process()
        ' The surrounding quotes keep a path that contains spaces together as a single argument to
        ' write.
        Dim helpFileLoc As String = """" & PrlEnv.QANetPath & "NET 2003 Integration Readme.txt" & """"

        Try
            System.Diagnostics.Process.Start("write", helpFileLoc)
        Catch eHelp As Exception
            MessageBox.Show("Wrong Product Path argument!" + vbCrLf + eHelp.ToString(), "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the include-path and macro lists from a compiler personality file. Each line is
    ''' lowercased and split on double quotes, so the option name sits in subOpts(0) and its quoted
    ''' value in subOpts(1).
    ''' </summary>
    Sub Populate(ByVal fileName As String)
        Dim sr As StreamReader = Nothing
        Try
            ' The reader is created before the lists are cleared, so a missing file leaves the
            ' previous entries visible.
            sr = New StreamReader(fileName)
            LBMacroDef.Items.Clear()
            LBInclPath.Items.Clear()
            ' Turning off sorting keeps entries in the order they appear in the file.
            LBMacroDef.Sorted = False
            LBInclPath.Sorted = False
            Dim myString As String
            myString = sr.ReadLine()

            ' ReadLine returns Nothing at end of stream, which ends the loop.
            While Not myString Is Nothing
                myString = myString.ToLower()
                ' Against Nothing this test is false for an empty string, so blank lines are
                ' skipped.
                If myString <> Nothing Then
                    Dim subOpts() As String = Nothing
                    subOpts = myString.Split(""""c)

                    If (product = "QAC") Then
                        ' For example, the line -i "C:\Inc" becomes -i "c:\inc", splits into "-i
                        ' ", "c:\inc" and "", and adds c:\inc. An unquoted -i c:\inc leaves the
                        ' whole line in subOpts(0), so it does not match.
                        If (subOpts(0).Trim() = "-i") Then
                            LBInclPath.Items.Add(subOpts(1))
                        End If
                        If (subOpts(0).Trim() = "-d") Then
                            ' Macros are upper-cased after the earlier lowercasing, so "Foo=1" is
                            ' listed as FOO=1.
                            LBMacroDef.Items.Add(subOpts(1).ToUpper())
                        End If
                    Else ' plain QAC++
                        ' The quoted -si and -systeminclude forms are listed here.
                        If (subOpts(0).Trim() = "-si" Or subOpts(0).Trim() = "-systeminclude") Then
                            LBInclPath.Items.Add(subOpts(1))
                        End If
                        ' Quoted system defines are handled here. Unquoted forms fall through to
                        ' the prefix checks below.
                        If (subOpts(0).Trim() = "-sd" Or subOpts(0).Trim() = "-systemdefine") Then
                            LBMacroDef.Items.Add(subOpts(1).ToUpper())
                        Else
                            Dim definePrefix As String = "-sd"
                            Dim defineLongPrefix As String = "-systemdefine"
                            ' Unquoted short defines have "-sd" removed, so -sdfoo=1 adds foo=1
                            ' and keeps it lowercase. Lines starting with -sdep are left out.
                            If myString.StartsWith(definePrefix) And Not (myString.StartsWith("-sdep")) Then
                                LBMacroDef.Items.Add(myString.Substring(definePrefix.Length))
                            End If
                            ' A line starting with "-systemdefine" never starts with "-sd", so at
                            ' most one of these two checks adds an entry.
                            If myString.StartsWith(defineLongPrefix) Then
                                LBMacroDef.Items.Add(myString.Substring(defineLongPrefix.Length))
                            End If
                        End If
                    End If 'product
                End If

                myString = sr.ReadLine()
            End While

            sr.Close()
        Catch eFNF As FileNotFoundException
            ' Here the reader was never created, so there is nothing to close.
            MessageBox.Show("File Not Found!" + vbNewLine + eFNF.Message, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch e As Exception
            If sr IsNot Nothing Then sr.Close()
            MessageBox.Show(e.ToString() + vbNewLine + e.Message, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub BEComp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BEComp.Click
        Dim fileLoc As String = TBCompiler.Text
        Try
            ' Opens the compiler personality path in write. The quotes keep a path with spaces
            ' together as one argument.
            System.Diagnostics.Process.Start("write", """" + fileLoc + """")
        Catch eW As Exception
            MessageBox.Show("Wrong Product Path argument!" + vbCrLf + eW.ToString(), "QA C/C++ VS Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BEMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BEMsg.Click
        Dim fileLoc As String = TBMessage.Text
        Try
            System.Diagnostics.Process.Start("write", """" + fileLoc + """")
        Catch eW As Exception
            MessageBox.Show("Wrong Product Path argument!" + vbCrLf + eW.ToString(), "QA C/C++ VS Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BEAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BEAdd.Click
        Dim fileLoc As String = TBAdditionalVia.Text
        Try
            System.Diagnostics.Process.Start("write", """" + fileLoc + """")
        Catch eW As Exception
            MessageBox.Show("Wrong Product Path argument!" + vbCrLf + eW.ToString(), "QA C/C++ VS Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ButtonAdditionalVia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdditionalVia.Click
        Dim oFileDialogAddVia As New System.Windows.Forms.OpenFileDialog()
        Dim fStreamAddVia As System.IO.Stream

        Try
            ' Via files are looked for in the configuration folder rather than in the
            ' personalities folder used by the other pickers.
            oFileDialogAddVia.InitialDirectory = QAConfigLoc
            oFileDialogAddVia.Filter = "Via Files (*.via)|*.via|All files (*.*)|*.*"
            oFileDialogAddVia.Multiselect = False
            oFileDialogAddVia.RestoreDirectory = True
            oFileDialogAddVia.CheckFileExists = True
            oFileDialogAddVia.Title = "Open Additional Options File"

            If oFileDialogAddVia.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The file is opened only to confirm it is readable. Its name is kept and the
                ' stream is closed.
                fStreamAddVia = oFileDialogAddVia.OpenFile()

                If Not fStreamAddVia Is Nothing Then
                    Me.TBAdditionalVia.Text = oFileDialogAddVia.FileName
                    fStreamAddVia.Close()
                End If
            End If

        Catch eC As Exception
            MessageBox.Show("Wrong Product Path argument!" + vbCrLf + eC.ToString(), "QA C/C++ VS Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
