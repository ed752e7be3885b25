' The converter's Tokenizer: how AdditionalOptions text splits into switches.
Public Class TokenizerTests

    <Fact>
    Public Sub SwitchesSplitOnDashesAndSlashesOutsideWordsAndQuotes()
        Dim t As New ProjectConverterNET.Tokenizer("-i my-dir" & vbTab & "/D X ""-q a-b /c"" -output o")
        Assert.Equal("my-dir", t("-i"))
        Assert.Equal("X ""-q a-b /c""", t("/d"))
        Assert.False(t.Switch("-q"))
        ' The first switch that starts with the text given wins.
        Assert.Equal("utput o", t("-o"))
        Assert.Equal("", t("-z"))
        Assert.True(New ProjectConverterNET.Tokenizer("-help").HelpRequested)
        Assert.False(t.HelpRequested)
    End Sub

    <Fact>
    Public Sub ValuesGathersEverySwitchAndEachAtStartsOne()
        Dim t As New ProjectConverterNET.Tokenizer("-d A -d B @one.rsp @two.rsp")
        Assert.Equal({"A", "B"}, t.Values("-d"))
        Assert.Equal({"one.rsp", "two.rsp"}, t.Values("-@"))
        Assert.Empty(t.Values("-i"))
        ' An @ glued to the text before it still starts a switch of its own.
        Dim glued As New ProjectConverterNET.Tokenizer("-d B@one.rsp")
        Assert.Equal({"B"}, glued.Values("-d"))
        Assert.Equal({"one.rsp"}, glued.Values("-@"))
    End Sub

End Class
