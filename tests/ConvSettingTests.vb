Imports System.Drawing
Imports MKAConv

''' <summary>
''' Drives the conversion-settings dialog end to end. Each test opens inputs through the main form,
''' answers the Form_ConvSetting dialog from a callback, then checks the ConvList entries and saved
''' settings that result. Queue entries are DictionaryEntry values: the Key is the output file name
''' and the Value packs the job's fields joined by "|".
''' </summary>
Public Class ConvSettingTests
    Inherits ProgramTest

    ''' <summary>
    ''' Opens file through FileOpen, the step ファイルを開く and a drop run for each file, and hands
    ''' the dialog to answer.
    ''' </summary>
    Private Shared Sub OpenFile(ByVal main As Form_Main, ByVal file As String, ByVal answer As Action(Of Form_ConvSetting))
        ' FileOpen is reached through Ui.CallHidden rather than called directly. Every answer
        ' passed in this class ends by clicking Btn_OK or Btn_Cancel.
        Assert.True(Ui.Dialog(answer, Sub() Ui.CallHidden(main, "FileOpen", file)))
    End Sub

    ''' <summary>
    ''' Returns the packed "|"-joined Value of each queue entry in list order, so whole jobs can be
    ''' compared before and after an edit.
    ''' </summary>
    Private Shared Function Values(ByVal main As Form_Main) As String()
        Return main.ConvList.Items.Cast(Of DictionaryEntry)().Select(Function(m) CStr(m.Value)).ToArray()
    End Function

    <Fact>
    Public Sub FileOpen_OkAppendsAnEntryNamedAfterTheOutput_CancelAddsNothing()
        Ui.Run(Sub()
                   ' The file holds only the text RIFF, and nothing in this test converts it.
                   Dim wav As String = Ui.WriteFile(Folder, "song.wav", "RIFF")
                   Using main As New Form_Main
                       main.Show()
                       ' OK with the defaults queues one entry. For a wav input tta is preselected
                       ' and the output folder is the input's own folder, so song.wav becomes
                       ' Folder\song.tta.
                       OpenFile(main, wav, Sub(d) d.Btn_OK.PerformClick())
                       Dim m = DirectCast(main.ConvList.Items(0), DictionaryEntry)
                       Assert.Equal("song.tta", m.Key)
                       ' StartsWith is used because the Value carries further "|"-separated fields
                       ' after the output path.
                       Assert.StartsWith(wav & "|" & Folder & "\song.tta|", CStr(m.Value))

                       ' Cancel adds nothing, leaving the single entry from the OK above.
                       OpenFile(main, wav, Sub(d) d.Btn_Cancel.PerformClick())
                       Assert.Equal(1, main.ConvList.Items.Count)
                       ' Save followed by Reload makes the next asserts read the persisted values,
                       ' not only the in-memory ones.
                       MKAConv.My.Settings.Save()
                       MKAConv.My.Settings.Reload()
                       Assert.Equal(wav, MKAConv.My.Settings.PrevFileOpen)
                       ' Format codes are stored padded to four characters, hence the trailing
                       ' space in "tta ".
                       Assert.Equal("tta ", MKAConv.My.Settings.PrevConvFormat1)

                       ' An upper-case .WAV is still accepted, and the output keeps the base name
                       ' as written, LOUD, with a lower-case tta extension.
                       OpenFile(main, Ui.WriteFile(Folder, "LOUD.WAV", "RIFF"), Sub(d) d.Btn_OK.PerformClick())
                       Assert.Equal("LOUD.tta", DirectCast(main.ConvList.Items(1), DictionaryEntry).Key)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Drop_QueuesSupportedFilesThroughTheDialog_AndReportsOthers()
        Ui.Run(Sub()
                   Dim wav As String = Ui.WriteFile(Folder, "song.wav", "RIFF")
                   Dim txt As String = Ui.WriteFile(Folder, "note.txt", "text")
                   Using main As New Form_Main
                       main.Show()
                       Assert.True(Ui.Dialog(Of Form_ConvSetting)(Sub(d) d.Btn_OK.PerformClick(),
                                                                   Sub()
                                                                       ' Both paths arrive in one drop and one dialog run
                                                                       ' is answered with OK.
                                                                       Ui.Drop(main.ConvList, wav, txt)
                                                                       Ui.Pump(500)
                                                                   End Sub))
                       ' Only song.wav is queued, while note.txt leaves an error in the status
                       ' line that embeds its full path.
                       Assert.Equal("ERROR:" & txt & "ファイルには対応していません", main.Status.Text)
                       Assert.Equal("song.tta", DirectCast(main.ConvList.Items(0), DictionaryEntry).Key)
                       Assert.Equal(1, main.ConvList.Items.Count)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub FormatList_FollowsTheInputType_AndEnablesTheControlsOfTheChosenFormat()
        Ui.Run(Sub()
                   Dim wav As String = Ui.WriteFile(Folder, "song.wav", "RIFF")
                   Dim mka As String = Ui.WriteFile(Folder, "album.mka", "MKA")
                   Dim sheet As String = Cue("album.cue", "TITLE ""T""", "PERFORMER ""P""", "FILE ""x.flac"" WAVE")
                   Using main As New Form_Main
                       main.Show()
                       OpenFile(main, wav, Sub(d)
                                               ' A plain audio input offers the five audio codes in
                                               ' this order and preselects tta, with the title and
                                               ' attachment controls disabled.
                                               Assert.Equal({"tta ", "ape ", "flac", "wv  ", "tak "}, d.OutputConv.Items.Cast(Of String)().ToArray())
                                               Assert.Equal("tta ", d.OutputConv.SelectedItem)
                                               Assert.False(d.Title.Enabled Or d.Att_List.Enabled)
                                               d.Btn_Cancel.PerformClick()
                                           End Sub)
                       OpenFile(main, sheet, Sub(d)
                                                 ' A cue sheet offers eight choices, five cue outputs
                                                 ' and three mka outputs, and preselects mka (flac+
                                                 ' cue). Title, Att_List and PictureBox are all
                                                 ' enabled for that mka choice.
                                                 Assert.Equal({"cue (wav + cue)", "cue (tta + cue)", "cue (ape + cue)", "cue (wv  + cue)", "cue (tak + cue)", "mka (tta + cue)", "mka (flac+ cue)", "mka (wv  + cue)"},
                                                              d.OutputConv.Items.Cast(Of String)().ToArray())
                                                 Assert.Equal("mka (flac+ cue)", d.OutputConv.SelectedItem)
                                                 Assert.True(d.Title.Enabled And d.Att_List.Enabled And d.PictureBox.Enabled)
                                                 ' Switching to a cue output keeps Title enabled but
                                                 ' disables the attachment list and the jacket
                                                 ' picture. Enabling therefore follows the selected
                                                 ' item, not only the state when the dialog opened.
                                                 d.OutputConv.SelectedItem = "cue (tta + cue)"
                                                 Assert.True(d.Title.Enabled)
                                                 Assert.False(d.Att_List.Enabled Or d.PictureBox.Enabled)
                                                 d.Btn_Cancel.PerformClick()
                                             End Sub)
                       OpenFile(main, mka, Sub(d)
                                               ' An mka input gets nine choices and preselects the
                                               ' first cue output, with Title and attachments
                                               ' disabled as for plain audio.
                                               Assert.Equal(9, d.OutputConv.Items.Count)
                                               Assert.Equal("cue (wav + cue)", d.OutputConv.SelectedItem)
                                               Assert.False(d.Title.Enabled Or d.Att_List.Enabled)
                                               d.Btn_Cancel.PerformClick()
                                           End Sub)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub CueFormat_IsRememberedForTheNextCueInputOnly()
        Ui.Run(Sub()
                   ' The sheet names only a FILE; no TITLE or PERFORMER is needed here.
                   Dim sheet As String = Cue("album.cue", "FILE ""x.wav"" WAVE")
                   Dim wav As String = Ui.WriteFile(Folder, "song.wav", "RIFF")
                   Using main As New Form_Main
                       main.Show()
                       OpenFile(main, sheet, Sub(d)
                                                 d.OutputConv.SelectedItem = "cue (wv  + cue)"
                                                 d.Btn_OK.PerformClick()
                                             End Sub)
                       ' Choosing a format for a cue input records it in PrevConvFormat2, while
                       ' PrevConvFormat1, which held the wav choice in the first test, stays
                       ' empty.
                       Assert.Equal("cue (wv  + cue)", MKAConv.My.Settings.PrevConvFormat2)
                       Assert.Equal("", MKAConv.My.Settings.PrevConvFormat1)
                       OpenFile(main, sheet, Sub(d)
                                                 ' The next cue input preselects the remembered
                                                 ' choice.
                                                 Assert.Equal("cue (wv  + cue)", d.OutputConv.SelectedItem)
                                                 d.Btn_Cancel.PerformClick()
                                             End Sub)
                       OpenFile(main, wav, Sub(d)
                                               ' A wav input is unaffected and still falls back to
                                               ' tta.
                                               Assert.Equal("tta ", d.OutputConv.SelectedItem)
                                               d.Btn_Cancel.PerformClick()
                                           End Sub)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ReadCue_JoinsABareFileNameToTheSheetFolder_SkipsCdTextFile_AndFillsUnknownTitle()
        Ui.Run(Sub()
                   ' The CDTEXTFILE line also contains FILE followed by a quote, yet the expected
                   ' InternalFile is disc 1.tta, so that line is skipped. Taking the value between
                   ' quotes keeps the space in the name.
                   Dim sheet As String = Cue("album.cue", "CDTEXTFILE ""album.cdt""", "PERFORMER ""P""", "FILE ""disc 1.tta"" WAVE", "  TRACK 01 AUDIO")
                   Using main As New Form_Main
                       main.Show()
                       OpenFile(main, sheet, Sub(d)
                                                 ' The bare name is joined to the sheet's folder.
                                                 ' With no TITLE line the title becomes Unknown
                                                 ' Title, while the artist comes from PERFORMER.
                                                 Assert.Equal({Folder & "\disc 1.tta", "Unknown Title", "P"}, {d.InternalFile.Text, d.Title.Text, d.Artist.Text})
                                                 Assert.Equal(8, d.OutputConv.Items.Count)
                                                 d.Btn_Cancel.PerformClick()
                                             End Sub)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ReadCue_WithoutFile_SaysSoAndOffersNoFormat()
        Ui.Run(Sub()
                   Dim noFile As String = Cue("nofile.cue", "TITLE ""T""")
                   Using main As New Form_Main
                       main.Show()
                       ' count starts at -1, so reading 0 afterwards shows the dialog's answer ran
                       ' and saw an empty format list.
                       Dim count As Integer = -1
                       ' Ui.Message answers the message box with OK and returns its text. The box
                       ' comes from the same FileOpen call that opens the dialog.
                       Dim text = Ui.Message(DialogResult.OK, Sub() OpenFile(main, noFile, Sub(d)
                                                                                               count = d.OutputConv.Items.Count
                                                                                               d.Btn_Cancel.PerformClick()
                                                                                           End Sub))
                       Assert.Equal("CUEシート内にファイル指定がみつからない", text)
                       Assert.Equal(0, count)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub CueOutputName_WithCue2FileName_FillsTheFormatAndMakesReservedCharactersFullWidth()
        Ui.Run(Sub()
                   ' With Cue2FileName on, the output name is built from the sheet through the
                   ' format: %A takes PERFORMER, %T takes TITLE and %F a format tag.
                   MKAConv.My.Settings.Cue2FileName = True
                   MKAConv.My.Settings.Cue2FileNameFormat = "%A - %T [%F]"
                   Dim sheet As String = Cue("album.cue", "PERFORMER ""P""", "TITLE ""A/B?""", "FILE ""x.wav"" WAVE")
                   Using main As New Form_Main
                       main.Show()
                       OpenFile(main, sheet, Sub(d) d.Btn_OK.PerformClick())
                       Dim m = DirectCast(main.ConvList.Items(0), DictionaryEntry)
                       ' Worked: "%A - %T [%F]" with P and A/B? gives "P - A／B？ [flac+cue]". The
                       ' slash and question mark, reserved in Windows file names, become
                       ' full-width forms, and .mka follows the preselected mka format.
                       Assert.Equal("P - A／B？ [flac+cue].mka", m.Key)
                       Dim s = Split(CStr(m.Value), "|")
                       ' The first four fields are the input sheet, the output file, the audio
                       ' named in the sheet joined to the sheet's folder, and an intermediate file
                       ' that shares the output's name with a .flac extension.
                       Assert.Equal({sheet, Folder & "\P - A／B？ [flac+cue].mka", Folder & "\x.wav", Folder & "\P - A／B？ [flac+cue].flac"}, s.Take(4).ToArray())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OutputFolder_IsTheSavedOne_UnlessNoneIsSavedOrOutputOrgIsSet()
        Ui.Run(Sub()
                   Dim wav As String = Ui.WriteFile(Folder, "song.wav", "RIFF")
                   Dim folders As New List(Of String)
                   Using main As New Form_Main
                       main.Show()
                       Dim showFolder = Sub() OpenFile(main, wav, Sub(d)
                                                                      folders.Add(d.OutputFolder.Text)
                                                                      d.Btn_Cancel.PerformClick()
                                                                  End Sub)
                       ' Three runs of the same input record the folder shown: first with nothing
                       ' saved, then with a saved folder, then with a saved folder and OutputOrg
                       ' on.
                       showFolder()
                       ' The value /saved\ comes back exactly as stored, so the dialog takes
                       ' PrevOutPut without altering it.
                       MKAConv.My.Settings.PrevOutPut = "/saved\"
                       showFolder()
                       MKAConv.My.Settings.OutputOrg = True
                       showFolder()
                   End Using
                   ' Without a saved folder, and again with OutputOrg set, the folder is the
                   ' input's own folder with a trailing backslash.
                   Assert.Equal({Folder & "\", "/saved\", Folder & "\"}, folders.ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub Jacket_DroppedImageIsFittedIntoTheFrame_OtherFilesIgnored_ResetClears()
        Ui.Run(Sub()
                   Dim sheet As String = Cue("album.cue", "FILE ""x.wav"" WAVE")
                   Dim png As String = Path.Combine(Folder, "cover.png")
                   ' A 200 by 400 bitmap has a one-to-two aspect ratio, which sets the expected
                   ' frame size below.
                   Using bmp As New Bitmap(200, 400)
                       bmp.Save(png, Imaging.ImageFormat.Png)
                   End Using
                   Dim txt As String = Ui.WriteFile(Folder, "note.txt", "text")
                   Using main As New Form_Main
                       main.Show()
                       OpenFile(main, sheet, Sub(d)
                                                 Ui.Drop(d.PictureBox, png)
                                                 Assert.Equal(png, d.JacketFile.Text)
                                                 ' Worked: the 100 by 100 frame at x 340 fits the
                                                 ' image to height 100 and width 50, then centres it
                                                 ' at 340 + (100 - 50) / 2 = 365, with y left at 9.
                                                 Assert.Equal(New Rectangle(365, 9, 50, 100), d.PictureBox.Bounds)
                                                 ' jacketOpen hides once an image is shown.
                                                 Assert.False(d.jacketOpen.Visible)
                                                 ' A text file dropped on PictureBox1 leaves the
                                                 ' chosen jacket as it was.
                                                 Ui.Drop(d.PictureBox1, txt)
                                                 Assert.Equal(png, d.JacketFile.Text)
                                                 ' Button1 empties the jacket path, puts the frame
                                                 ' back at its square 100 by 100 size at x 340, and
                                                 ' shows jacketOpen again.
                                                 d.Button1.PerformClick()
                                                 Assert.Equal("", d.JacketFile.Text)
                                                 Assert.Equal(New Rectangle(340, 9, 100, 100), d.PictureBox.Bounds)
                                                 Assert.True(d.jacketOpen.Visible)
                                                 d.Btn_Cancel.PerformClick()
                                             End Sub)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Attachments_RefuseFullWidthNamesHugeAndUnsupportedFiles_DeleteAndClear()
        Ui.Run(Sub()
                   Dim sheet As String = Cue("album.cue", "FILE ""x.wav"" WAVE")
                   ' The folder's name contains a dot, yet the folder itself draws no message. Its
                   ' three files are checked one by one.
                   Dim dropped As String = Directory.CreateDirectory(Path.Combine(Folder, "extras.1")).FullName
                   Dim bare As String = Ui.WriteFile(Folder, "notes", "n")
                   Dim a As String = Ui.WriteFile(Folder, "a.txt", "a")
                   Dim b As String = Ui.WriteFile(Folder, "b.log", "b")
                   Ui.WriteFile(dropped, "c.pdf", "c")
                   Ui.WriteFile(dropped, "歌詞.txt", "d")
                   Ui.WriteFile(dropped, "e.xyz", "e")
                   ' SetLength gives huge.zip a length of 1,500,000,000 bytes without writing
                   ' content, which is enough to draw the size message.
                   Dim huge As String = Path.Combine(Folder, "huge.zip")
                   Using fs As New FileStream(huge, FileMode.Create)
                       fs.SetLength(1500000000)
                   End Using
                   Using main As New Form_Main
                       main.Show()
                       OpenFile(main, sheet, Sub(d)
                                                 ' Ui.Messages answers every box with OK and collects
                                                 ' the texts. There are four in all: the
                                                 ' extension-less file, the full-width name, the .xyz
                                                 ' extension and the oversize file.
                                                 Dim texts = Ui.Messages(DialogResult.OK, Sub() Ui.Drop(d.Att_List, a, b, dropped, huge, bare))
                                                 Assert.Equal(4, texts.Count)
                                                 Assert.Contains(bare & vbCrLf & "対応していないファイルです。", texts)
                                                 ' 歌詞.txt has an accepted extension but is refused
                                                 ' for its full-width characters. The folder path
                                                 ' before the name is matched loosely with EndsWith.
                                                 Assert.Contains(texts, Function(t) t.EndsWith("歌詞.txt" & vbCrLf & "全角文字が含まれています。文字化けの可能性があるのでリネーム後添付してください。"))
                                                 Assert.Contains(texts, Function(t) t.EndsWith("e.xyz" & vbCrLf & "対応していないファイルです。"))
                                                 Assert.Contains(huge & vbCrLf & "容量オーバーです。", texts)
                                                 ' Accepted files keep drop order. The folder
                                                 ' contributes only c.pdf, listed as a full path
                                                 ' under it.
                                                 Assert.Equal({a, b, dropped & "\c.pdf"}, d.Att_List.Items.Cast(Of String)().ToArray())

                                                 ' Worked: selecting indexes 0 and 2 removes a.txt
                                                 ' and c.pdf in one click, leaving b.log.
                                                 d.Att_List.SetSelected(0, True)
                                                 d.Att_List.SetSelected(2, True)
                                                 d.Btn_AttDel.PerformClick()
                                                 Assert.Equal({b}, d.Att_List.Items.Cast(Of String)().ToArray())
                                                 ' Btn_AttClear then empties what remains.
                                                 d.Btn_AttClear.PerformClick()
                                                 Assert.Equal(0, d.Att_List.Items.Count)
                                                 d.Btn_Cancel.PerformClick()
                                             End Sub)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Edit_OpensTheEntryInEditMode_AndOkReplacesItInPlace()
        Ui.Run(Sub()
                   Dim wav As String = Ui.WriteFile(Folder, "song.wav", "RIFF")
                   Dim sheet As String = Cue("album.cue", "TITLE ""T""", "PERFORMER ""P""", "FILE ""x.flac"" WAVE")
                   Dim att As String = Ui.WriteFile(Folder, "a.txt", "a")
                   Using main As New Form_Main
                       main.Show()
                       ' The first entry is a cue job with one attachment and the second a plain
                       ' wav job, so the edit must touch entry 0 only.
                       OpenFile(main, sheet, Sub(d)
                                                 Ui.Drop(d.Att_List, att)
                                                 d.Btn_OK.PerformClick()
                                             End Sub)
                       OpenFile(main, wav, Sub(d) d.Btn_OK.PerformClick())
                       Dim before = Values(main)

                       ' Btn_Edit opens the dialog on the selected entry and fills its controls
                       ' from that entry's packed Value.
                       main.ConvList.SetSelected(0, True)
                       Assert.True(Ui.Dialog(Of Form_ConvSetting)(Sub(d)
                                                                       Assert.Equal(sheet, d.Input.Text)
                                                                       Assert.Equal({"T", "P", "mka (flac+ cue)"}, {d.Title.Text, d.Artist.Text, CStr(d.OutputConv.SelectedItem)})
                                                                       Assert.Equal({att}, d.Att_List.Items.Cast(Of String)().ToArray())
                                                                       ' Changing the format and clicking OK rewrites that
                                                                       ' entry in place; entry 1's Value stays identical.
                                                                       d.OutputConv.SelectedItem = "mka (tta + cue)"
                                                                       d.Btn_OK.PerformClick()
                                                                   End Sub,
                                                                   Sub() main.Btn_Edit.PerformClick()))
                       Dim after = Values(main)
                       Assert.Equal(before(1), after(1))
                       ' Worked: the eight fields are the input sheet, album.mka named after the
                       ' sheet, the sheet's FILE in its folder, album.tta for the new tta choice,
                       ' an empty field, title T, artist P and the attachment path.
                       Assert.Equal({sheet, Folder & "\album.mka", Folder & "\x.flac", Folder & "\album.tta", "", "T", "P", att}, Split(after(0), "|"))

                       ' A double click on the list opens the same edit dialog, and Cancel leaves
                       ' every entry unchanged.
                       Assert.True(Ui.Dialog(Of Form_ConvSetting)(Sub(d) d.Btn_Cancel.PerformClick(),
                                                                   Sub() Ui.CallHidden(main.ConvList, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))))
                       Assert.Equal(after, Values(main))
                   End Using
               End Sub)
    End Sub
End Class
