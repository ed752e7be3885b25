' Runs a Windows Forms dialog for configuring the QA C/C++ integration for one product named on
' the command line. Main builds the form, and the constructor normalises the product name and
' resolves that product's install path and configuration folder through PrlEnv. If any of that
' lookup throws, the form closes itself before Main starts the message loop. The designer controls
' declared below hold the settings the dialog edits.
Imports System.ComponentModel
Imports QANetAddin

Partial Public Class ConfigurationQA
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Visual Basic does not treat a backslash as an escape character, so every backslash in this
    ''' registry path stays in the value exactly as written.
    ''' </summary>
    Public Const QANETREGPATH As String = "SOFTWARE\\CALRAVEX\VS .Net 2003 Integration\\"
    ' Component bzw. Control initialisieren
    Public Sub New()
        MyBase.New()

        'Diese Anweisung ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Element 0 of GetCommandLineArgs is the program itself, so the product name is element 1
        ' and at least two elements are required.
        Dim arguments() As String = Environment.GetCommandLineArgs
        Dim arg As String = Environment.CommandLine

        ' With too few arguments the usage message is shown and the constructor returns early,
        ' leaving product, prodPath and QAConfigLoc unassigned.
        If arguments.Length < 2 Then
            MessageBox.Show("Usage: ConfigurationQA <product>" & vbCrLf & "<TARGETDIR Addin> <ProductPath>", "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Try
            ' Surrounding double quotes are stripped and case is folded, so an argument such as
            ' "qac++" in quotes becomes QAC++ and then QACPP below.
            product = arguments(1).Trim(Chr(34)).ToUpper

            If product.Equals("QAC++") Then
                product = "QACPP"
            End If
            ' Only QAC selects its own path; every other product name, known or not, resolves to
            ' the QACPP path.
            If product.Equals("QAC") Then
                prodPath = PrlEnv.getProductPath("QAC")
            Else
                prodPath = PrlEnv.getProductPath("QACPP")
            End If
            ' For example, product QACPP gives PrlEnv.QANetPath followed by QACPP\, a per-product
            ' folder under the shared base path.
            QAConfigLoc = PrlEnv.QANetPath + Me.product + "\"
        Catch ex As Exception
            ' Any exception from the PrlEnv lookups or the string handling above ends up here.
            MessageBox.Show("Cannot access environment variable!" & vbCrLf & ex.Message, "QA C/C++ VS .NET Integration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    ' Dispose, um die verwendeten Ressourcen freizugeben.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer container is released only on an explicit Dispose, not from finalisation,
        ' while the base class is always told to clean up.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
    ' Notwendige Designervariable
    Private cfgSettings As New MySettings
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TBCompiler As System.Windows.Forms.TextBox
    Friend WithEvents TBMessage As System.Windows.Forms.TextBox
    Friend WithEvents RBHtml As System.Windows.Forms.RadioButton
    Friend WithEvents RBMsgBrw As System.Windows.Forms.RadioButton
    Friend WithEvents RBMsgVS As System.Windows.Forms.RadioButton
    Friend WithEvents CBHdrWarning As System.Windows.Forms.CheckBox
    Friend WithEvents CBDiagMode As System.Windows.Forms.CheckBox
    Friend WithEvents LBMacroDef As System.Windows.Forms.ListBox
    Friend WithEvents LBInclPath As System.Windows.Forms.ListBox
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents ButtonSelectC As System.Windows.Forms.Button
    Friend WithEvents ButtonSelectMsg As System.Windows.Forms.Button
    Friend WithEvents CBCMA As System.Windows.Forms.CheckBox
    Friend WithEvents CBInclHst As System.Windows.Forms.CheckBox
    Friend WithEvents CBAnalyseHdr As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TBSrcExt As System.Windows.Forms.TextBox
    Friend WithEvents TBHdrExt As System.Windows.Forms.TextBox
    Friend WithEvents HMWarnings As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Personalities As System.Windows.Forms.TabPage
    Friend WithEvents Display As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TBAdditionalVia As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAdditionalVia As System.Windows.Forms.Button
    Friend WithEvents BEComp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BEMsg As System.Windows.Forms.Button
    Friend WithEvents BEAdd As System.Windows.Forms.Button
    Friend WithEvents Button_Help As System.Windows.Forms.Button
    Private product As String
    Private QAConfigLoc As String
    ''' <summary>
    ''' Shared across all instances, so each new dialog overwrites the path the previous one
    ''' resolved.
    ''' </summary>
    Private Shared prodPath As String
    <STAThread()> _
    Public Shared Sub Main()
        ' The constructor closes, and so disposes, the form when the environment cannot be read.
        Dim dialog As New ConfigurationQA
        If Not dialog.IsDisposed Then Application.Run(dialog)
    End Sub
End Class
