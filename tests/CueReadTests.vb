Imports MKAConv

''' <summary>
''' Calls Cue2Output directly on sheets built by Cue and compares the returned name, with no form
''' involved.
''' </summary>
Public Class CueReadTests
    Inherits ProgramTest

    <Fact>
    Public Sub Cue2Output_FillsArtistTitleAndFormatFromTheFirstEntries()
        MKAConv.My.Settings.Cue2FileNameFormat = "%A - %T (%F)"
        ' Disc-level PERFORMER and TITLE come first, so the track's Title and Other are ignored.
        ' CDTEXTFILE is skipped, and x.flac, the first FILE, gives flac+cue.
        Dim sheet = Cue("ReEnc.cue", "CDTEXTFILE ""a.cdt""", "PERFORMER ""Artist""", "TITLE ""Title""", "FILE ""x.flac"" WAVE",
                        "  TRACK 01 AUDIO", "    TITLE ""Track""", "    PERFORMER ""Other""", "FILE ""y.wav"" WAVE")
        Assert.Equal("Artist - Title (flac+cue)", Mod_CueRead.Cue2Output(sheet))
    End Sub

    <Fact>
    Public Sub Cue2Output_MakesReservedCharactersFullWidth()
        ' The output follows a "%A - %T" format, and each reserved character, backslash included,
        ' becomes its full-width form.
        Dim sheet = Cue("ReEnc.cue", "PERFORMER ""A:B""", "TITLE ""1/2?*<>|\""", "FILE ""x.tta"" WAVE")
        Assert.Equal("A：B - 1／2？＊＜＞｜￥", Mod_CueRead.Cue2Output(sheet))
    End Sub

    <Fact>
    Public Sub Cue2Output_WithoutTitleOrPerformer_UsesUnknowns()
        Dim sheet = Cue("ReEnc.cue", "FILE ""x.wv"" WAVE", "  TRACK 01 AUDIO")
        Assert.Equal("Unknown Artist - Unknown Title", Mod_CueRead.Cue2Output(sheet))
    End Sub
End Class
