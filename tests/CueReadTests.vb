Imports MKAConv

Public Class CueReadTests
    Implements IDisposable

    Private ReadOnly Folder As String = Ui.NewFolder()

    Public Sub New()
        MKAConv.My.Settings.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    Private Function Cue(ByVal ParamArray lines() As String) As String
        Return Ui.WriteFile(Folder, "ReEnc.cue", String.Join(vbCrLf, lines) & vbCrLf)
    End Function

    <Fact>
    Public Sub Cue2Output_FillsArtistTitleAndFormatFromTheFirstEntries()
        MKAConv.My.Settings.Cue2FileNameFormat = "%A - %T (%F)"
        Dim sheet = Cue("CDTEXTFILE ""a.cdt""", "PERFORMER ""Artist""", "TITLE ""Title""", "FILE ""x.flac"" WAVE",
                        "  TRACK 01 AUDIO", "    TITLE ""Track""", "    PERFORMER ""Other""", "FILE ""y.wav"" WAVE")
        Assert.Equal("Artist - Title (flac+cue)", Mod_CueRead.Cue2Output(sheet))
    End Sub

    <Fact>
    Public Sub Cue2Output_MakesReservedCharactersFullWidth()
        Dim sheet = Cue("PERFORMER ""A:B""", "TITLE ""1/2?*<>|\""", "FILE ""x.tta"" WAVE")
        Assert.Equal("A：B - 1／2？＊＜＞｜￥", Mod_CueRead.Cue2Output(sheet))
    End Sub

    <Fact>
    Public Sub Cue2Output_WithoutTitleOrPerformer_UsesUnknowns()
        Dim sheet = Cue("FILE ""x.wv"" WAVE", "  TRACK 01 AUDIO")
        Assert.Equal("Unknown Artist - Unknown Title", Mod_CueRead.Cue2Output(sheet))
    End Sub
End Class
