Imports System.Drawing
Imports System.Text.RegularExpressions
Imports QANetAddin

' The settings dialog, started as its users start it, in the tests' virtual display: xdotool finds
' its new window by title and clicks where the form's layout puts each control. The settings files are
' put back after each test.
Public Class ConfigTests
    Implements IDisposable

    ''' <summary>
    ''' Original bytes of the three settings files, written back by Dispose.
    ''' </summary>
    Private ReadOnly saved As New Dictionary(Of String, Byte())()
    ''' <summary>
    ''' The dialog's standard output, line by line; it is locked because the handler runs on another
    ''' thread while tests read it.
    ''' </summary>
    Private ReadOnly output As New System.Text.StringBuilder()
    ''' <summary>
    ''' The dialog process last started; Dispose kills it if it is still running, so a failed test
    ''' leaves no window behind.
    ''' </summary>
    Private dialog As Diagnostics.Process
    ''' <summary>
    ''' The ratio of the shown window's size to the layout's 496 by 424, set by Open and used by
    ''' ClickAt.
    ''' </summary>
    Private scaleX, scaleY As Double

    ' Where the controls are on the form, in the layout's units (ConfigurationQA.resx).
    Private Shared ReadOnly OK As Point = New Point(272, 400), Cancel As New Point(360, 400), Help As New Point(448, 400)
    ''' <summary>
    ''' Like OK, Cancel and Help above, these points are in layout units and are scaled before
    ''' clicking.
    ''' </summary>
    Private Shared ReadOnly DisplayTab As New Point(98, 18), BrowseCompiler As New Point(401, 69), EditCompiler As New Point(451, 69)
    Private Shared ReadOnly DiagnosticMode As New Point(119, 176)

    Public Sub New()
        ' Each file must exist when the test class is created.
        For Each f As String In {Path.Combine(Root, "QAC", "qanet.cfg"), Path.Combine(Root, "QACPP", "qanet.cfg"), Bin("QANetConfig.exe.config")}
            saved(f) = File.ReadAllBytes(f)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If dialog IsNot Nothing AndAlso Not dialog.HasExited Then dialog.Kill()
        For Each f As KeyValuePair(Of String, Byte()) In saved
            File.WriteAllBytes(f.Key, f.Value)
        Next
    End Sub

    ' Starts the dialog with the arguments; True once a window of that title shows.
    Private Function Open(ByVal arguments As String, ByVal title As String) As Boolean
        ' PATH is given the stubs WordPad folder first, so a program the dialog starts by name is
        ' looked up there first; ':' is the Unix separator.
        Dim info As New Diagnostics.ProcessStartInfo(Bin("QANetConfig.exe"), arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.EnvironmentVariables("PATH") = Path.Combine(Root, "stubs", "WordPad") & ":" & Environment.GetEnvironmentVariable("PATH")
        Dim before As String() = Windows(Regex.Escape(title))
        dialog = Diagnostics.Process.Start(info)
        ' The handler is attached before BeginOutputReadLine, so no line is lost.
        AddHandler dialog.OutputDataReceived, Sub(sender, e)
                                                  SyncLock output
                                                      output.AppendLine(e.Data)
                                                  End SyncLock
                                              End Sub
        dialog.BeginOutputReadLine()
        Dim window As String = Shown(Regex.Escape(title), before)
        If window Is Nothing Then Return False
        ' The size comes from xdotool's "Geometry: WxH" line. A 992x848 window gives scales of
        ' 2.0, so OK at (272,400) is clicked at (544,800).
        Dim size As Match = Regex.Match(Xdo("getwindowgeometry " & window), "Geometry: (\d+)x(\d+)")
        scaleX = CInt(size.Groups(1).Value) / 496
        scaleY = CInt(size.Groups(2).Value) / 424
        Return True
    End Function

    Private Sub ClickAt(ByVal place As Point)
        Xdo("mousemove " & CInt(place.X * scaleX) & " " & CInt(place.Y * scaleY) & " click 1")
        ' The half-second pause gives the dialog time to react before the next action.
        Threading.Thread.Sleep(500)
    End Sub

    Private Function Closed() As Boolean
        ' Waits up to 15 seconds; False means the dialog is still open.
        Return dialog.WaitForExit(15000)
    End Function

    Private Shared Function Setting(ByVal file As String, ByVal key As String) As String
        ' A new MySettings is made for each read, so each value comes from the file as it is now.
        Dim settings As New MySettings()
        settings.DocumentName = file
        Return settings.MyGet(key)
    End Function

    Private Shared Sub SetSetting(ByVal file As String, ByVal key As String, ByVal value As String)
        Dim settings As New MySettings()
        settings.DocumentName = file
        settings.MyPut(key, value)
    End Sub

    <Theory>
    <InlineData("QAC", "QAC")>
    <InlineData("QACPP", "QACPP")>
    <InlineData("qac++", "QACPP")>
    Public Sub OpensWithTheProductsSettings(ByVal argument As String, ByVal folder As String)
        ' A title unique to the folder lets Open find the dialog's window, and shows that "qac++"
        ' loads QACPP's settings.
        SetSetting(Path.Combine(Root, folder, "qanet.cfg"), "ConfigurationQA.Text", "Settings of " & folder & " (test)")
        Assert.True(Open(argument, "Settings of " & folder & " (test)"))
        ClickAt(Cancel)
        Assert.True(Closed())
    End Sub

    ' Without a product the usage is shown, and without the integration's registry key the error;
    ' once it is answered, the program ends.
    <Theory>
    <InlineData("", False)>
    <InlineData("QAC", True)>
    Public Sub WithoutAProductOrTheIntegrationsKeyABoxIsShownAndTheProgramEnds(ByVal arguments As String, ByVal withoutKey As Boolean)
        Dim info As New Diagnostics.ProcessStartInfo(Bin("QANetConfig.exe"), arguments)
        info.UseShellExecute = False
        ' Pointing MONO_REGISTRY_PATH at an empty folder leaves the dialog without the
        ' integration's key.
        If withoutKey Then info.EnvironmentVariables("MONO_REGISTRY_PATH") = NewFolder()
        Dim before As String() = Windows("QA C/C\+\+ VS \.NET Integration")
        dialog = Diagnostics.Process.Start(info)
        ' Return answers the box; the program must then end, with exit code 0.
        TypeInto(Shown("QA C/C\+\+ VS \.NET Integration", before), "key Return")
        Assert.True(Closed())
        Assert.Equal(0, dialog.ExitCode)
    End Sub

    <Fact>
    Public Sub OkSavesEveryValueAndNamesTheProductForHeaders()
        Dim qacpp As String = Path.Combine(Root, "QACPP", "qanet.cfg"), qac As String = Path.Combine(Root, "QAC", "qanet.cfg")
        ' Both products start with header analysis on, so the last assertion can show that OK on
        ' QACPP switches it off for QAC.
        SetSetting(qacpp, "CBAnalyseHdr.Checked", "True")
        SetSetting(qacpp, "TBSrcExt.Text", ".cpp;.cc")
        SetSetting(qac, "CBAnalyseHdr.Checked", "True")
        Assert.True(Open("QACPP", Setting(qacpp, "ConfigurationQA.Text")))
        ' Diagnostic mode is on the Display tab, so the tab is clicked first.
        ClickAt(DisplayTab)
        ClickAt(DiagnosticMode)
        ClickAt(OK)
        Assert.True(Closed())
        ' The values not touched in the dialog must come back unchanged, and RBHtml must be
        ' written as False.
        Assert.Equal({"True", "True", ".cpp;.cc", "False"}, {Setting(qacpp, "CBDiagMode.Checked"), Setting(qacpp, "CBAnalyseHdr.Checked"), Setting(qacpp, "TBSrcExt.Text"), Setting(qacpp, "RBHtml.Checked")})
        Assert.Equal("QACPP", Setting(Bin("QANetConfig.exe.config"), "ProductForHeaders.Text"))
        Assert.Equal("False", Setting(qac, "CBAnalyseHdr.Checked"))
    End Sub

    <Fact>
    Public Sub CancelWritesNothing()
        Dim qac As String = Path.Combine(Root, "QAC", "qanet.cfg")
        ' Compared byte for byte, so even a rewrite with the same values would fail.
        Dim before As Byte() = File.ReadAllBytes(qac)
        Assert.True(Open("QAC", Setting(qac, "ConfigurationQA.Text")))
        ClickAt(DisplayTab)
        ClickAt(DiagnosticMode)
        ClickAt(Cancel)
        Assert.True(Closed())
        Assert.Equal(before, File.ReadAllBytes(qac))
    End Sub

    <Fact>
    Public Sub BrowseChoosesAPersonalityAndEditAndHelpOpenTheirFilesWithWrite()
        Dim personality As String = Path.Combine(NewFolder(), "mine.p_c")
        File.WriteAllText(personality, "-si ""c:\mine""" & vbLf)
        Dim qacpp As String = Path.Combine(Root, "QACPP", "qanet.cfg")
        Assert.True(Open("QACPP", Setting(qacpp, "ConfigurationQA.Text")))
        Dim before As String() = Windows("Open Compiler Personality")
        ClickAt(BrowseCompiler)
        ' The path is typed into the file dialog's box, with a 20 ms delay between keys.
        TypeInto(Shown("Open Compiler Personality", before), "type --delay 20 """ & personality & """")
        Xdo("key Return")
        ' The pause lets the file dialog close and the choice reach the form before Edit is
        ' clicked.
        Threading.Thread.Sleep(1000)
        ClickAt(EditCompiler)
        ClickAt(Help)
        Threading.Thread.Sleep(1000)
        ClickAt(OK)
        Assert.True(Closed())
        Assert.Equal(personality, Setting(qacpp, "TBCompiler.Text"))
        Dim written As String = output.ToString()
        ' The output shows that Edit opened the chosen personality with the stubs program and
        ' passed it the file's contents.
        Assert.Contains("write (stand-in): " & personality & vbLf & "-si ""c:\mine""", written)
        Assert.Contains("write (stand-in): " & Root & "/NET 2003 Integration Readme.txt", written)
    End Sub

End Class

' How the dialog fills its lists from a compiler personality and shows a product's settings, in
' this process: the form is made as Main makes it, and the product it would take from the command
' line is set on it.
Public Class PopulateTests

    Private Shared Function Member(ByVal form As QANetConfig.ConfigurationQA, ByVal name As String) As Object
        ' Controls are reached as non-public instance properties, by name.
        Return GetType(QANetConfig.ConfigurationQA).GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
    End Function

    Private Shared Function Made(ByVal product As String) As QANetConfig.ConfigurationQA
        Dim form As New QANetConfig.ConfigurationQA()
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static
        ' Made sets the fields that Main fills from the command line: the product, its settings
        ' folder with a trailing slash, and prodPath, which is static and so is set with Nothing
        ' as its target.
        GetType(QANetConfig.ConfigurationQA).GetField("product", flags).SetValue(form, product)
        GetType(QANetConfig.ConfigurationQA).GetField("QAConfigLoc", flags).SetValue(form, Path.Combine(Root, product) & "/")
        GetType(QANetConfig.ConfigurationQA).GetField("prodPath", flags).SetValue(Nothing, PrlEnv.getProductPath(product))
        Return form
    End Function

    Private Shared Function Items(ByVal form As QANetConfig.ConfigurationQA, ByVal list As String) As String()
        ' The list's items are cast to String, so every item must be a string.
        Return CType(Member(form, list), Windows.Forms.ListBox).Items.Cast(Of String)().ToArray()
    End Function

    <Theory>
    <InlineData("QAC", "c:\inc|c:\two", "FOO=1|BAR")>
    <InlineData("QACPP", "c:\sys|c:\long", "SD=2| plain| long=3")>
    Public Sub PopulateReadsTheProductsOwnLines(ByVal product As String, ByVal includes As String, ByVal macros As String)
        Dim file As String = Path.Combine(NewFolder(), "p.p_c")
        ' QAC takes -i and -d or -D, with paths lower-cased and macros upper-cased ("Foo=1"
        ' becomes "FOO=1"). QACPP takes -si, -systeminclude, -sd and -systemdefine, keeps the
        ' macros' case, and gets " plain" with a leading space from the unquoted line. The blank
        ' line and -sdep are ignored.
        IO.File.WriteAllText(file, String.Join(vbLf, {"-i ""C:\Inc""", "-d ""Foo=1""", "", "-D ""bar""", "-i ""c:\two""", _
                                                      "-si ""C:\Sys""", "-systeminclude ""c:\long""", "-sd ""SD=2""", "-sd plain", _
                                                      "-systemdefine long=3", "-sdep ""c:\dep"""}) & vbLf)
        Using form As QANetConfig.ConfigurationQA = Made(product)
            form.Populate(file)
            Assert.Equal(includes.Split("|"c), Items(form, "LBInclPath"))
            Assert.Equal(macros.Split("|"c), Items(form, "LBMacroDef"))
        End Using
    End Sub

    <Theory>
    <InlineData("QAC", False)>
    <InlineData("QACPP", True)>
    Public Sub LoadShowsTheSettingsAndHidesMacroWarningsButForQacpp(ByVal product As String, ByVal macroWarnings As Boolean)
        Using form As QANetConfig.ConfigurationQA = Made(product)
            ' Show raises Load, which fills the form from the product's qanet.cfg; tab 1 is then
            ' selected.
            form.Show()
            CType(Member(form, "TabControl1"), Windows.Forms.TabControl).SelectedIndex = 1
            Dim cfg As New MySettings()
            cfg.DocumentName = Path.Combine(Root, product, "qanet.cfg")
            Assert.Equal(cfg.MyGet("ConfigurationQA.Text"), form.Text)
            Assert.Equal(cfg.MyGet("TBSrcExt.Text"), CType(Member(form, "TBSrcExt"), Windows.Forms.TextBox).Text)
            ' HMWarnings is visible only when the product is QACPP.
            Assert.Equal(macroWarnings, CType(Member(form, "HMWarnings"), Windows.Forms.CheckBox).Visible)
            form.Close()
        End Using
    End Sub

End Class
