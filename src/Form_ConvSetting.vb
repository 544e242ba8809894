' Dialog that gathers conversion settings for one input file: output format, output folder, title,
' artist, a jacket image and attachment files. Several of these are remembered in My.Settings. The
' caller passes either a plain input path or an "editmode|..." pipe-separated record through the
' ShowDialog overload. Load unpacks that text, fills the format list for the source's extension
' and picks the starting selection. Changing the selected format switches which tag, jacket and
' attachment controls are enabled. Jacket images from Load, the dialog and drag and drop share the
' same fit-to-box sizing, and only the OK button writes remembered formats and folders back.
Imports System.IO
Public Class Form_ConvSetting
    ''' <summary>
    ''' Input.Text is set before the base ShowDialog runs because the Load handler, raised while the
    ''' form is being shown, reads it to choose between a plain input path and an edit-mode record.
    ''' The base call's result is returned unchanged.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal Owner As IWin32Window, ByVal Input As String) As System.Windows.Forms.DialogResult
        Me.Input.Text = Input
        Return ShowDialog(Owner)
    End Function

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        ' The remembered format is split by source type: a .cue source stores to PrevConvFormat2,
        ' and every other extension, .mka included, stores to PrevConvFormat1. This matches which
        ' setting Load reads back for that extension. In edit mode Load has already replaced
        ' Input.Text with the source path, so that extension is the one tested.
        If LCase(Path.GetExtension(Input.Text)) <> ".cue" Then
            My.Settings.PrevConvFormat1 = OutputConv.Text
        Else
            My.Settings.PrevConvFormat2 = OutputConv.Text
        End If

        If JacketFile.Text <> "" Then
            ' The image's folder is saved for the jacket dialog; an empty jacket leaves it
            ' unchanged, so a reset does not clear it.
            My.Settings.PrevJacket = Path.GetDirectoryName(JacketFile.Text)
        End If

        If Att_List.Items.Count <> 0 Then
            ' Only the last list entry's folder is saved; the attachment dialog starts there.
            My.Settings.PrevAtt = Path.GetDirectoryName(Att_List.Items(Att_List.Items.Count - 1))
        End If

        ' The output folder is saved even when it came from an edit-mode record. It becomes the
        ' starting folder next time unless nothing was saved or OutputOrg is on.
        My.Settings.PrevOutPut = OutputFolder.Text

        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing any setting, so formats and folders chosen in this session are not
    ''' remembered.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the form from Input.Text before it is shown. In edit mode the text is a pipe-separated
    ''' record. Field 0 starts with "editmode", 1 is the source file and 2 an existing output file.
    ''' Field 3 is shown as the internal file of a cue source, and 4 gives the internal extension of
    ''' the existing output. Field 5 is the jacket path, 6 the title, 7 the artist, and 8 onward are
    ''' attachments, so at least eight fields must be present. The format list then depends on the
    ''' source extension.
    ''' </summary>
    Private Sub Form_ConvSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim EditFlg As Boolean = False
        Dim Previus_Format1 As String
        Dim Previus_Format2 As String
        Dim AllInputFiles As String() = Nothing
        Dim CurrentFolder As String = ""
        Dim CurrentOutPutFormat As String = ""

        'ドラッグ＆ドロップ許可
        PictureBox.AllowDrop = True
        PictureBox1.AllowDrop = True
        jacketOpen.AllowDrop = True

        ' Split runs in both modes. A plain path without "|" gives a one-element array, and only
        ' edit mode reads past index 0.
        AllInputFiles = Split(Input.Text, "|")

        'editmodeだったら
        If Microsoft.VisualBasic.Left(Input.Text, 8) = "editmode" Then
            EditFlg = True
            ' Field 2 describes the output being edited: its extension picks the current format
            ' and its folder becomes the output folder. The trailing backslash matches the form
            ' OutputFolder keeps elsewhere in this form.
            Dim Ext As String = LCase(Path.GetExtension(AllInputFiles(2)))
            CurrentFolder = Path.GetDirectoryName(AllInputFiles(2))
            If Microsoft.VisualBasic.Right(CurrentFolder, 1) <> "\" Then
                CurrentFolder = CurrentFolder & "\"
            End If

            Dim InternalExt As String = LCase(Path.GetExtension(AllInputFiles(4)))

            ' This composed text survives only when neither Select below matches. Otherwise it is
            ' replaced by the exact padded list entry, because the selection must equal a whole
            ' item string. Example: field 2 "album.mka" and field 4 "album.flac" give Ext ".mka"
            ' and InternalExt ".flac", so the value becomes "mka (flac+ cue)".
            CurrentOutPutFormat = Replace(Ext, ".", "") & "(" & Replace(InternalExt, ".", "") & "+cue)"
            ' Single-file formats are padded to four characters ("wv  ", "tak ") exactly as the
            ' list items are added later in Load.
            Select Case Ext
                Case ".wav"
                    CurrentOutPutFormat = "wav "
                Case ".tta"
                    CurrentOutPutFormat = "tta "
                Case ".ape"
                    CurrentOutPutFormat = "ape "
                Case ".flac"
                    CurrentOutPutFormat = "flac"
                Case ".wv"
                    CurrentOutPutFormat = "wv  "
                Case ".tak"
                    CurrentOutPutFormat = "tak "
                Case ".cue"
                    Select Case InternalExt
                        Case ".wav"
                            CurrentOutPutFormat = "cue (wav + cue)"
                        Case ".tta"
                            CurrentOutPutFormat = "cue (tta + cue)"
                        Case ".ape"
                            CurrentOutPutFormat = "cue (ape + cue)"
                        Case ".flac"
                            CurrentOutPutFormat = "cue (flac+ cue)"
                        Case ".wv"
                            CurrentOutPutFormat = "cue (wv  + cue)"
                        Case ".tak"
                            CurrentOutPutFormat = "cue (tak + cue)"
                        Case Else
                    End Select
                Case ".mka"
                    Select Case InternalExt
                        Case ".wav"
                            CurrentOutPutFormat = "mka (wav + cue)"
                        Case ".tta"
                            CurrentOutPutFormat = "mka (tta + cue)"
                        Case ".ape"
                            CurrentOutPutFormat = "mka (ape + cue)"
                        Case ".flac"
                            CurrentOutPutFormat = "mka (flac+ cue)"
                        Case ".wv"
                            CurrentOutPutFormat = "mka (wv  + cue)"
                        Case Else
                    End Select
                Case Else
            End Select

            ' Attachments start at field 8, and empty fields, such as one left by a trailing "|",
            ' are skipped. With exactly eight fields the loop runs zero times.
            For i = 8 To UBound(AllInputFiles)
                If AllInputFiles(i) <> "" Then
                    Att_List.Items.Add(AllInputFiles(i))
                End If
            Next

            ' An empty jacket field means no image. A path that no longer exists only shows a
            ' warning, and the picture and JacketFile stay empty so the user can pick again.
            If Not AllInputFiles(5) = "" Then
                If Not System.IO.File.Exists(AllInputFiles(5)) Then
                    MsgBox("画像ファイルが見つかりません。再度指定してください。", MsgBoxStyle.Critical, "ファイルが見つかりません")
                    'はめ込んだ画像をを表示
                Else
                    ' The placeholder control is hidden while a real image is shown; Button1_Click
                    ' makes it visible again.
                    jacketOpen.Visible = False

                    JacketFile.Text = AllInputFiles(5)
                    Dim PB As PictureBox
                    PB = PictureBox

                    PB.Visible = False
                    PB.SizeMode = PictureBoxSizeMode.AutoSize

                    PB.Image = Image.FromFile(AllInputFiles(5))
                    ' Mono's AutoSize leaves a hidden box at its old size, so the image's size is
                    ' set as well.
                    PB.Size = PB.Image.Size
                    ' Fits the image into the 100 x 100 area with top-left (340, 9) and centre
                    ' (390, 59), keeping its aspect ratio. Portrait or square images get height
                    ' 100 and are centred horizontally; landscape ones get width 100 and are
                    ' centred vertically. Example: 600 x 400 is landscape, so height = 400*100/600
                    ' = 66.7 and top = 59 - 33.3 = 25.7, which the Integer parameters round to 67
                    ' and 26. A 500 x 500 image fills the whole square at (340, 9).
                    If PB.Height >= PB.Width Then
                        PB.SetBounds(390 - (PB.Width * 100 / PB.Height) / 2, 9, PB.Width * 100 / PB.Height, 100)
                    Else
                        PB.SetBounds(340, 59 - (PB.Height * 100 / PB.Width) / 2, 100, PB.Height * 100 / PB.Width)
                    End If

                    'ピクチャーボックスのサイズモードをズームにする
                    PB.SizeMode = PictureBoxSizeMode.StretchImage
                    PB.Visible = True
                    PB = Nothing
                End If
            End If

            ' Only after the record is unpacked does Input.Text hold the source path. The rest of
            ' Load, the OK handler, the jacket and attachment dialogs and the format handler all
            ' read this path, not the record.
            Input.Text = AllInputFiles(1)
            Title.Text = AllInputFiles(6)
            Artist.Text = AllInputFiles(7)

        End If

        ' Output folder precedence: start with the remembered folder. Replace it with the source's
        ' own folder when nothing is remembered or OutputOrg is set. In edit mode the existing
        ' output's folder replaces both.
        OutputFolder.Text = My.Settings.PrevOutPut

        If OutputFolder.Text = "" Or My.Settings.OutputOrg Then
            OutputFolder.Text = Path.GetDirectoryName(Input.Text)
            If Microsoft.VisualBasic.Right(OutputFolder.Text, 1) <> "\" Then
                OutputFolder.Text = OutputFolder.Text & "\"
            End If
        End If

        If EditFlg = True Then
            OutputFolder.Text = CurrentFolder
        End If

        'ファイルのフォーマットを取得
        Dim Ext2 As String
        ' From here on the same code serves both modes, keyed on the source extension. An
        ' extension outside the listed cases leaves the format list empty.
        Ext2 = LCase(Path.GetExtension(Input.Text))

        ' Selection is set up to three times in order of priority: a fixed default, then the
        ' remembered format if it is not empty, then the edit-mode format.
        Previus_Format1 = My.Settings.PrevConvFormat1
        Previus_Format2 = My.Settings.PrevConvFormat2
        ' Each single-file source lists the five other single-file formats, never its own. Saved
        ' or edit-mode values must match the four-character padding to be selected.
        Select Case Ext2
            Case ".wav"
                With OutputConv
                    .Items.Add("tta ")
                    .Items.Add("ape ")
                    .Items.Add("flac")
                    .Items.Add("wv  ")
                    .Items.Add("tak ")

                    ' Each later assignment overrides the earlier one. Each change of selection
                    ' raises SelectedIndexChanged, so the control states end up following the last
                    ' selection made here.
                    .SelectedItem = "tta "

                    If Previus_Format1 <> "" Then
                        .SelectedItem = Previus_Format1
                    End If
                    If EditFlg = True Then
                        .SelectedItem = CurrentOutPutFormat
                    End If
                End With
            Case ".tta"
                With OutputConv
                    .Items.Add("wav ")
                    .Items.Add("ape ")
                    .Items.Add("flac")
                    .Items.Add("wv  ")
                    .Items.Add("tak ")
                    .SelectedItem = "wav "
                    If Previus_Format1 <> "" Then
                        .SelectedItem = Previus_Format1
                    End If
                    If EditFlg = True Then
                        .SelectedItem = CurrentOutPutFormat
                    End If
                End With
            Case ".ape"
                With OutputConv
                    .Items.Add("wav ")
                    .Items.Add("tta ")
                    .Items.Add("flac")
                    .Items.Add("wv  ")
                    .Items.Add("tak ")
                    .SelectedItem = "wav "
                    If Previus_Format1 <> "" Then
                        .SelectedItem = Previus_Format1
                    End If
                    If EditFlg = True Then
                        .SelectedItem = CurrentOutPutFormat
                    End If
                End With
            Case ".flac"
                With OutputConv
                    .Items.Add("wav ")
                    .Items.Add("tta ")
                    .Items.Add("ape ")
                    .Items.Add("wv  ")
                    .Items.Add("tak ")
                    .SelectedItem = "wav "
                    If Previus_Format1 <> "" Then
                        .SelectedItem = Previus_Format1
                    End If
                    If EditFlg = True Then
                        .SelectedItem = CurrentOutPutFormat
                    End If
                End With
            Case ".wv"
                With OutputConv
                    .Items.Add("wav ")
                    .Items.Add("tta ")
                    .Items.Add("ape ")
                    .Items.Add("flac")
                    .Items.Add("tak ")
                    .SelectedItem = "wav "
                    If Previus_Format1 <> "" Then
                        .SelectedItem = Previus_Format1
                    End If
                    If EditFlg = True Then
                        .SelectedItem = CurrentOutPutFormat
                    End If
                End With
            Case ".tak"
                With OutputConv
                    .Items.Add("wav ")
                    .Items.Add("tta ")
                    .Items.Add("ape ")
                    .Items.Add("flac")
                    .Items.Add("wv  ")
                    .SelectedItem = "wav "
                    If Previus_Format1 <> "" Then
                        .SelectedItem = Previus_Format1
                    End If
                    If EditFlg = True Then
                        .SelectedItem = CurrentOutPutFormat
                    End If
                End With
            ' A cue source's list depends on the audio file the sheet points to, so InternalFile
            ' must be known before the list is built. Normally it is read from the sheet; in edit
            ' mode it comes from field 3.
            Case ".cue"
                If EditFlg = False Then
                    ReadCue(Input.Text)
                Else
                    InternalFile.Text = AllInputFiles(3)
                End If

                Dim Ext3 As String
                ' If the internal file's extension is not one of the six handled below, no formats
                ' are added.
                Ext3 = LCase(Path.GetExtension(InternalFile.Text))
                Select Case Ext3
                    Case ".wav"
                        With OutputConv
                            .Items.Add("cue (tta + cue)")
                            .Items.Add("cue (ape + cue)")
                            .Items.Add("cue (flac+ cue)")
                            .Items.Add("cue (wv  + cue)")
                            .Items.Add("cue (tak + cue)")
                            .Items.Add("mka (tta + cue)")
                            .Items.Add("mka (flac+ cue)")
                            .Items.Add("mka (wv  + cue)")
                            ' Every cue source defaults to "mka (flac+ cue)" and remembers its
                            ' choice in PrevConvFormat2. The cue options omit the internal file's
                            ' own format, while the mka options are always tta, flac and wv.
                            .SelectedItem = "mka (flac+ cue)"
                            If Previus_Format2 <> "" Then
                                .SelectedItem = Previus_Format2
                            End If
                            If EditFlg = True Then
                                .SelectedItem = CurrentOutPutFormat
                            End If
                        End With
                    Case ".tta"
                        With OutputConv
                            .Items.Add("cue (wav + cue)")
                            .Items.Add("cue (ape + cue)")
                            .Items.Add("cue (flac+ cue)")
                            .Items.Add("cue (wv  + cue)")
                            .Items.Add("cue (tak + cue)")
                            .Items.Add("mka (tta + cue)")
                            .Items.Add("mka (flac+ cue)")
                            .Items.Add("mka (wv  + cue)")
                            .SelectedItem = "mka (flac+ cue)"
                            If Previus_Format2 <> "" Then
                                .SelectedItem = Previus_Format2
                            End If
                            If EditFlg = True Then
                                .SelectedItem = CurrentOutPutFormat
                            End If
                        End With
                    Case ".ape"
                        With OutputConv
                            .Items.Add("cue (wav + cue)")
                            .Items.Add("cue (tta + cue)")
                            .Items.Add("cue (flac+ cue)")
                            .Items.Add("cue (wv  + cue)")
                            .Items.Add("cue (tak + cue)")
                            .Items.Add("mka (tta + cue)")
                            .Items.Add("mka (flac+ cue)")
                            .Items.Add("mka (wv  + cue)")
                            .SelectedItem = "mka (flac+ cue)"
                            If Previus_Format2 <> "" Then
                                .SelectedItem = Previus_Format2
                            End If
                            If EditFlg = True Then
                                .SelectedItem = CurrentOutPutFormat
                            End If
                        End With
                    Case ".flac"
                        With OutputConv
                            .Items.Add("cue (wav + cue)")
                            .Items.Add("cue (tta + cue)")
                            .Items.Add("cue (ape + cue)")
                            .Items.Add("cue (wv  + cue)")
                            .Items.Add("cue (tak + cue)")
                            .Items.Add("mka (tta + cue)")
                            .Items.Add("mka (flac+ cue)")
                            .Items.Add("mka (wv  + cue)")
                            .SelectedItem = "mka (flac+ cue)"
                            If Previus_Format2 <> "" Then
                                .SelectedItem = Previus_Format2
                            End If
                            If EditFlg = True Then
                                .SelectedItem = CurrentOutPutFormat
                            End If
                        End With
                    Case ".wv"
                        With OutputConv
                            .Items.Add("cue (wav + cue)")
                            .Items.Add("cue (tta + cue)")
                            .Items.Add("cue (ape + cue)")
                            .Items.Add("cue (flac+ cue)")
                            .Items.Add("cue (tak + cue)")
                            .Items.Add("mka (tta + cue)")
                            .Items.Add("mka (flac+ cue)")
                            .Items.Add("mka (wv  + cue)")
                            .SelectedItem = "mka (flac+ cue)"
                            If Previus_Format2 <> "" Then
                                .SelectedItem = Previus_Format2
                            End If
                            If EditFlg = True Then
                                .SelectedItem = CurrentOutPutFormat
                            End If
                        End With
                    Case ".tak"
                        With OutputConv
                            .Items.Add("cue (wav + cue)")
                            .Items.Add("cue (tta + cue)")
                            .Items.Add("cue (ape + cue)")
                            .Items.Add("cue (flac+ cue)")
                            .Items.Add("mka (tta + cue)")
                            .Items.Add("mka (flac+ cue)")
                            .Items.Add("mka (wv  + cue)")
                            .SelectedItem = "mka (flac+ cue)"
                            If Previus_Format2 <> "" Then
                                .SelectedItem = Previus_Format2
                            End If
                            If EditFlg = True Then
                                .SelectedItem = CurrentOutPutFormat
                            End If
                        End With
                End Select

            ' A .mka source gets every cue option and every mka option, defaulting to "cue (wav +
            ' cue)". It reads PrevConvFormat1 because the OK handler stores every non-.cue choice
            ' there.
            Case ".mka"
                With OutputConv
                    .Items.Add("cue (wav + cue)")
                    .Items.Add("cue (tta + cue)")
                    .Items.Add("cue (ape + cue)")
                    .Items.Add("cue (flac+ cue)")
                    .Items.Add("cue (wv  + cue)")
                    .Items.Add("cue (tak + cue)")
                    .Items.Add("mka (tta + cue)")
                    .Items.Add("mka (flac+ cue)")
                    .Items.Add("mka (wv  + cue)")

                    .SelectedItem = "cue (wav + cue)"
                    If Previus_Format1 <> "" Then
                        .SelectedItem = Previus_Format1
                    End If
                    If EditFlg = True Then
                        .SelectedItem = CurrentOutPutFormat
                    End If
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Scans a cue sheet line by line and fills InternalFile, Title and Artist from the first
    ''' matching quoted value of each, only while that box is still empty. A relative FILE name is
    ''' made absolute against the sheet's own folder. The sheet is decoded with Encoding.Default.
    ''' Afterwards, a missing Title or Artist gets placeholder text.
    ''' </summary>
    Public Sub ReadCue(ByVal input As String)
        Dim Path As String = System.IO.Path.GetDirectoryName(input)
        Dim line As String


        ' The backslash is added so the folder can be prefixed directly to a relative file name.
        If Microsoft.VisualBasic.Right(Path, 1) <> "\" Then
            Path = Path & "\"
        End If

        Using sr As New System.IO.StreamReader(input, System.Text.Encoding.Default)

            Do Until sr.EndOfStream
                line = sr.ReadLine
                ' CDTEXTFILE lines are excluded first because their text also contains FILE
                ' followed by a quote and would otherwise be read as the audio file.
                If InStr(line, "CDTEXTFILE """) = 0 Then
                    If Not InStr(line, "FILE """) = 0 Then
                        If InternalFile.Text = "" Then
                            Dim CurrentPos As Integer
                            Dim PrevPos As Integer
                            ' Takes the text between the first two quotes. Example: in FILE
                            ' "disc.flac" WAVE the first quote is at 6, so PrevPos = 7. The
                            ' closing quote is found at 16, and Mid(line, 7, 9) gives disc.flac.
                            PrevPos = InStr(line, """") + 1
                            CurrentPos = InStr(PrevPos, line, """")
                            InternalFile.Text = Mid(line, PrevPos, CurrentPos - PrevPos)
                            ''ファイル名指定にフォルダが含まれていない場合は、以前指定ファイル名を前につける
                            If Not System.IO.Path.IsPathRooted(InternalFile.Text) Then
                                InternalFile.Text = Path & InternalFile.Text
                            End If
                        End If
                    End If
                End If

                If Not InStr(line, "TITLE """) = 0 Then
                    ' Only the first TITLE line is used, because later ones find the box already
                    ' filled. The PERFORMER check below follows the same rule.
                    If Title.Text = "" Then
                        Dim CurrentPos As Integer
                        Dim PrevPos As Integer
                        PrevPos = InStr(line, """") + 1
                        CurrentPos = InStr(PrevPos, line, """")
                        Title.Text = Mid(line, PrevPos, CurrentPos - PrevPos)
                    End If
                End If

                If Not InStr(line, "PERFORMER """) = 0 Then
                    If Artist.Text = "" Then
                        Dim CurrentPos As Integer
                        Dim PrevPos As Integer
                        PrevPos = InStr(line, """") + 1
                        CurrentPos = InStr(PrevPos, line, """")
                        Artist.Text = Mid(line, PrevPos, CurrentPos - PrevPos)
                    End If
                End If
            Loop

        End Using

        ' Only a warning is shown. InternalFile stays empty, its extension is empty, and Load then
        ' adds no formats for the cue source.
        If InternalFile.Text = "" Then
            MsgBox("CUEシート内にファイル指定がみつからない")
        End If

        If Title.Text = "" Then
            Title.Text = "Unknown Title"
        End If

        If Artist.Text = "" Then
            Artist.Text = "Unknown Artist"
        End If

    End Sub

    ''' <summary>
    ''' Opens an image through a file dialog and shows it fitted in the jacket area. The start
    ''' folder is PrevJacket, or the input's folder when JackAttOrg is set. The chosen folder is
    ''' remembered only by the OK handler, and cancelling the dialog changes nothing.
    ''' </summary>
    Private Sub PictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox.Click
        Dim dlg As OpenFileDialog
        dlg = New OpenFileDialog
        With dlg
            .Title = "ジャケット画像を開く"
            .Filter = "画像ファイル(*.jpg,*.gif,*.bmp,*.png)|*.jpg;*.gif;*.bmp;*.png"
            .FilterIndex = 1
            .InitialDirectory = My.Settings.PrevJacket
            If My.Settings.JackAttOrg() = True Then
                .InitialDirectory = Path.GetDirectoryName(Input.Text)
            End If
        End With


        Dim PB As PictureBox
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            jacketOpen.Visible = False

            JacketFile.Text = dlg.FileName

            PB = PictureBox

            PB.Visible = False
            PB.SizeMode = PictureBoxSizeMode.AutoSize

            ' Disposing the previous image first releases the file Image.FromFile keeps open for
            ' it, so replacing the jacket leaves the old file unlocked.
            If PB.Image IsNot Nothing Then PB.Image.Dispose()
            PB.Image = Image.FromFile(dlg.FileName)
            PB.Size = PB.Image.Size
            ' Same 100 x 100 fit as in Load. Example: a 300 x 900 portrait gets width 300*100/900
            ' = 33.3, rounded to 33, and left = 390 - 16.7 = 373.3, rounded to 373.
            If PB.Height >= PB.Width Then
                PB.SetBounds(390 - (PB.Width * 100 / PB.Height) / 2, 9, PB.Width * 100 / PB.Height, 100)
            Else
                PB.SetBounds(340, 59 - (PB.Height * 100 / PB.Width) / 2, 100, PB.Height * 100 / PB.Width)
            End If

            'ピクチャーボックスのサイズモードをズームにする
            PB.SizeMode = PictureBoxSizeMode.StretchImage
            PB.Visible = True
            PB = Nothing
        End If
    End Sub

    Private Sub PictureBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox.DragDrop
        ' Only the first dropped item is used, and only if its extension is .bmp, .jpg, .gif or
        ' .png in any case. Anything else is ignored without a message. The jacketOpen and
        ' PictureBox1 drop handlers also end here.
        If LCase(Path.GetExtension(e.Data.GetData(DataFormats.FileDrop)(0))) = ".bmp" Or LCase(Path.GetExtension(e.Data.GetData(DataFormats.FileDrop)(0))) = ".jpg" Or LCase(Path.GetExtension(e.Data.GetData(DataFormats.FileDrop)(0))) = ".gif" Or LCase(Path.GetExtension(e.Data.GetData(DataFormats.FileDrop)(0))) = ".png" Then
            jacketOpen.Visible = False

            JacketFile.Text = e.Data.GetData(DataFormats.FileDrop)(0)

            Dim PB As PictureBox
            PB = PictureBox

            PB.Visible = False
            PB.SizeMode = PictureBoxSizeMode.AutoSize

            If PB.Image IsNot Nothing Then PB.Image.Dispose()
            PB.Image = Image.FromFile(e.Data.GetData(DataFormats.FileDrop)(0))
            PB.Size = PB.Image.Size
            If PB.Height >= PB.Width Then
                PB.SetBounds(390 - (PB.Width * 100 / PB.Height) / 2, 9, PB.Width * 100 / PB.Height, 100)

            Else
                PB.SetBounds(340, 59 - (PB.Height * 100 / PB.Width) / 2, 100, PB.Height * 100 / PB.Width)
            End If

            'ピクチャーボックスのサイズモードをズームにする
            PB.SizeMode = PictureBoxSizeMode.StretchImage
            PB.Visible = True
            PB = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Only drops that carry file paths are accepted, and they are offered as a copy.
    ''' </summary>
    Private Sub PictureBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Forwards to the main jacket drop handler so both picture areas accept the same images the
    ''' same way.
    ''' </summary>
    Private Sub PictureBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox1.DragDrop
        PictureBox_DragDrop(sender, e)
    End Sub

    Private Sub PictureBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Adds attachments chosen in a multi-select dialog that starts in PrevAtt, or in the input's
    ''' folder when JackAttOrg is set. Each file is checked on its own. A name with full-width
    ''' characters, or a size of 1,500,000,000 bytes or more, is refused with a message; the rest
    ''' are appended. No extension check is made beyond the dialog's filter, and a file already in
    ''' the list is added again.
    ''' </summary>
    Private Sub Btn_AttOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AttOpen.Click
        Dim dlg As OpenFileDialog
        dlg = New OpenFileDialog
        With dlg
            .Title = "添付ファイルの追加"
            .Filter = "Matroska対応ファイル|*.jpg;*.gif;*.bmp;*.png;*.log;*.htm;*.html;*.txt;*.pdf;*.xls;*.lzh;*.zip;*.doc;*.exe;*.ppt;*.cue;*.bin;*.mid;*.mp3;*.wma;*.mpg;*.wav"
            .FilterIndex = 1
            .InitialDirectory = My.Settings.PrevAtt
            If My.Settings.JackAttOrg = True Then
                .InitialDirectory = Path.GetDirectoryName(Input.Text)
            End If
            .Multiselect = True
        End With

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim fileNames As String() = dlg.FileNames
            Dim name As String
            For Each name In fileNames
                ' Only the file name is tested, so full-width characters in folder names do not
                ' block a file.
                If IsZenkaku(Path.GetFileName(name)) Then
                    MsgBox(name & vbCrLf & "全角文字が含まれています。文字化けの可能性があるのでリネーム後添付してください。")
                Else
                    ' FileLen returns a Long, so files larger than 2 GB still compare correctly
                    ' against the limit.
                    If FileLen(name) < 1500000000 Then
                        Att_List.Items.Add(name)
                    Else
                        MsgBox(name & vbCrLf & "容量オーバーです。")
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub Btn_AttDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AttDel.Click
        Dim max As Integer = Att_List.Items.Count - 1

        ' The list is walked from its end, so a removal moves no item that is still to be checked;
        ' Mono's ListBox does not shift the selection of the items after a removed one.
        For i As Integer = max To 0 Step -1
            If Att_List.GetSelected(i) Then
                Att_List.Items.RemoveAt(i)
            End If
        Next
    End Sub

    Private Sub Btn_AttClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AttClear.Click
        Att_List.Items.Clear()
    End Sub

    ''' <summary>
    ''' Handles files and folders dropped on the attachment list. Every file, including those found
    ''' inside folders, goes through Check_att, so each refused file shows its own message box.
    ''' </summary>
    Private Sub Att_List_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Att_List.DragDrop
        Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        Dim i As Integer
        For i = 0 To files.Length - 1
            ' A folder is walked recursively; every other entry is checked on its own.
            If Directory.Exists(files(i)) Then
                GetAllFiles(files(i))
            Else
                Check_att(files(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Validates one attachment path and appends it to Att_List. Checks run in order: full-width
    ''' characters in the file name, then the extension against the fixed list below, then the size
    ''' limit. The first failure shows a message and stops.
    ''' </summary>
    Private Sub Check_att(ByVal Files As String)
        If IsZenkaku(Path.GetFileName(Files)) Then
            MsgBox(Files & vbCrLf & "全角文字が含まれています。文字化けの可能性があるのでリネーム後添付してください。")
        Else
            ' The accepted extensions equal the open dialog's filter except .wav. That extension
            ' is in the filter but not here, so a .wav can be added only through the dialog.
            If LCase(Path.GetExtension(Files)) = ".log" Or _
                LCase(Path.GetExtension(Files)) = ".htm" Or _
                LCase(Path.GetExtension(Files)) = ".html" Or _
                LCase(Path.GetExtension(Files)) = ".txt" Or _
                LCase(Path.GetExtension(Files)) = ".jpg" Or _
                LCase(Path.GetExtension(Files)) = ".png" Or _
                LCase(Path.GetExtension(Files)) = ".gif" Or _
                LCase(Path.GetExtension(Files)) = ".bmp" Or _
                LCase(Path.GetExtension(Files)) = ".pdf" Or _
                LCase(Path.GetExtension(Files)) = ".xls" Or _
                LCase(Path.GetExtension(Files)) = ".lzh" Or _
                LCase(Path.GetExtension(Files)) = ".zip" Or _
                LCase(Path.GetExtension(Files)) = ".doc" Or _
                LCase(Path.GetExtension(Files)) = ".exe" Or _
                LCase(Path.GetExtension(Files)) = ".ppt" Or _
                LCase(Path.GetExtension(Files)) = ".cue" Or _
                LCase(Path.GetExtension(Files)) = ".bin" Or _
                LCase(Path.GetExtension(Files)) = ".mid" Or _
                LCase(Path.GetExtension(Files)) = ".mp3" Or _
                LCase(Path.GetExtension(Files)) = ".wma" Or _
                LCase(Path.GetExtension(Files)) = ".mpg" Then
                If FileLen(Files) < 1500000000 Then
                    Att_List.Items.Add(Files)
                Else
                    MsgBox(Files & vbCrLf & "容量オーバーです。")
                End If
            Else
                MsgBox(Files & vbCrLf & "対応していないファイルです。")
            End If
        End If
    End Sub

    Private Sub Att_List_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Att_List.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick the output folder, starting from the current text. A cancelled dialog
    ''' keeps the old value.
    ''' </summary>
    Private Sub Btn_OutputFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OutputFolder.Click
        Dim fd As New FolderBrowserDialog
        With fd
            .SelectedPath = OutputFolder.Text
            .ShowNewFolderButton = True
            .Description = "下記からファイルを保存するフォルダを選択して下さい。"
        End With

        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            OutputFolder.Text = fd.SelectedPath

            ' The trailing backslash keeps the folder in the same form as the one built in Load.
            If Microsoft.VisualBasic.Right(OutputFolder.Text, 1) <> "\" Then
                OutputFolder.Text = OutputFolder.Text & "\"
            End If
        End If

        fd = Nothing
    End Sub

    '出力形式設定によりボタンの非活性化
    Private Sub OutputConv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputConv.SelectedIndexChanged
        ' Enables or disables the tag, jacket and attachment controls for the chosen format. A
        ' .mka source disables all of them whatever is chosen. Otherwise a "cue" choice disables
        ' jacket and attachments, an "mka" choice enables them, and a single-file choice disables
        ' everything. This handler never enables Lbl_Title, Lbl_artist, Title or Artist; the cue
        ' and mka branches leave them as they are.
        Dim tmp As String

        tmp = CType(OutputConv.SelectedItem, String)

        ' Tested before the selection because a .mka source ignores the chosen format here.
        If LCase(Path.GetExtension(Input.Text)) = ".mka" Then
            Lbl_Title.Enabled = False
            Lbl_artist.Enabled = False
            Title.Enabled = False
            Artist.Enabled = False
            Label1.Enabled = False
            Att_List.Enabled = False
            jacketOpen.Enabled = False
            PictureBox.Enabled = False
            Btn_AttOpen.Enabled = False
            Btn_AttDel.Enabled = False
            Btn_AttClear.Enabled = False

        ElseIf Microsoft.VisualBasic.Left(tmp, 3) = "cue" Then
            ' The first three characters name the container; for example "cue (flac+ cue)" gives
            ' "cue".
            Label1.Enabled = False
            Att_List.Enabled = False
            jacketOpen.Enabled = False
            PictureBox.Enabled = False
            Btn_AttOpen.Enabled = False
            Btn_AttDel.Enabled = False
            Btn_AttClear.Enabled = False

        ElseIf Microsoft.VisualBasic.Left(tmp, 3) = "mka" Then
            Label1.Enabled = True
            Att_List.Enabled = True
            jacketOpen.Enabled = True
            PictureBox.Enabled = True
            Btn_AttOpen.Enabled = True
            Btn_AttDel.Enabled = True
            Btn_AttClear.Enabled = True
        Else
            Lbl_Title.Enabled = False
            Lbl_artist.Enabled = False
            Title.Enabled = False
            Artist.Enabled = False
            Label1.Enabled = False
            Att_List.Enabled = False
            jacketOpen.Enabled = False
            PictureBox.Enabled = False
            Btn_AttOpen.Enabled = False
            Btn_AttDel.Enabled = False
            Btn_AttClear.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Clicking the placeholder opens the same jacket dialog as the picture.
    ''' </summary>
    Private Sub jacketOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles jacketOpen.Click
        PictureBox_Click(sender, e)
    End Sub

    Private Sub jacketOpen_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles jacketOpen.DragDrop
        PictureBox_DragDrop(sender, e)
    End Sub

    Private Sub jacketOpen_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles jacketOpen.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If

    End Sub

    '全角文字の確認
    Private Function IsZenkaku(ByVal Value As String) As Boolean
        ' Returns True when the text has any character that takes two bytes in Shift_JIS, found by
        ' comparing the character count with the encoded byte count. Example: "abc.jpg" has 7
        ' characters and 7 bytes, so False; "あ.jpg" has 5 characters and 6 bytes, so True. An
        ' empty name gives 0 and 0, so False.
        Dim bytes As Integer

        'バイト数を取得
        bytes = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Value)

        '文字列の長さとバイト数が同じならば、全て半角文字
        Return Len(Value) <> bytes
    End Function

    '選択した画像を未選択状態に戻す
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Clears the jacket. The placeholder is shown again, the path is emptied, and the image is
        ' disposed so its file is released. The box returns to the full 100 x 100 square the fit
        ' code works within.
        jacketOpen.Visible = True
        JacketFile.Text = ""
        If PictureBox.Image IsNot Nothing Then PictureBox.Image.Dispose()
        PictureBox.Image = Nothing
        PictureBox.SetBounds(340, 9, 100, 100)
    End Sub

    ''' <summary>
    ''' The second picture area opens the same jacket dialog.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        PictureBox_Click(sender, e)
    End Sub


    ''' <summary>
    ''' Walks a dropped folder depth-first: files directly inside it are checked first, then each
    ''' subfolder is processed the same way. Each path is rebuilt from the folder, with a trailing
    ''' backslash, plus the bare file name, which gives Check_att a full path.
    ''' </summary>
    Private Sub GetAllFiles(ByVal sourDirectory As String)
        ' ファイルの処理
        Dim files() As String = IO.Directory.GetFiles(sourDirectory)
        Dim sdir As String = sourDirectory
        Dim file As String
        If Not sdir.EndsWith("\") Then
            sdir += "\"
        End If
        For Each file In files
            Check_att(sdir & System.IO.Path.GetFileName(file))
        Next file
        ' ディレクトリの処理
        Dim dirs() As String = IO.Directory.GetDirectories(sourDirectory)
        Dim dir As String
        For Each dir In dirs
            ' ディレクトリにも再帰的に
            GetAllFiles(dir)
        Next dir
    End Sub

End Class
