' Drives a batch converter that turns lossless audio files and CUE sheets into Matroska audio
' (MKA) files and back, by running the command-line encoders and MKVToolNix tools kept in the bin
' folder under the program directory. Files are added through a settings dialog, either from the
' open-file button or by drag and drop. Each one is stored in the list as a DictionaryEntry whose
' value packs its paths and tags into one "|"-separated string. Btn_Convert_Click checks and
' converts the first item, removes it and repeats, using SingleConv/SingleConv2 for codec changes,
' CueRewrite for FILE lines, and MKAMerge and MKAExtract for the container. Every external tool
' runs through DOSCmd, which redirects the tool's standard output to log.txt and pumps the message
' loop while it waits, so a ForceEnd click is noticed between steps.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Diagnostics
Imports System.Management

Public Class Form_Main
    ''' <summary>
    ''' Native function used only by Compare, which passes it a file path and treats equal return
    ''' values for two files as a match.
    ''' </summary>
    Public Declare Function GetFileCRC16 Lib "compenc.dll" (ByRef str As String) As Long

    ''' <summary>
    ''' Program folder, always ending in a backslash after Form_Main_Load. The tools, both logs and
    ''' most temporary files (MKAConv.tmp, MKAChapter, MKAChapter2, OriginalCue.cue, FileCheck) are
    ''' addressed relative to it.
    ''' </summary>
    Dim Path As String
    ''' <summary>
    ''' Drop buffer. ConvList_DragDrop stores each accepted path at the index it had in the drop,
    ''' and DDTimer_Tick opens and clears all 1001 slots (0 to 1000).
    ''' </summary>
    Dim DDCue(1000) As String
    ''' <summary>
    ''' Set only by the Exit button, so that FormClosing lets the form close even while ForceEnd is
    ''' visible.
    ''' </summary>
    Dim CloseFalse As Boolean
    ''' <summary>
    ''' Held for the life of the form, so that no other start can own it.
    ''' </summary>
    Dim mt As Threading.Mutex

    ''' <summary>
    ''' Waits about st milliseconds without freezing the window. It keeps calling DoEvents with 10
    ''' ms sleeps, which is how clicks such as ForceEnd reach their handlers while DOSCmd polls an
    ''' external process. Example: st = 1000 runs roughly a hundred DoEvents/Sleep passes.
    ''' </summary>
    Private Sub sWaitTime(ByVal st As Long)
        Dim start As Long
        start = System.Environment.TickCount
        While System.Environment.TickCount - start < st
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        End While
    End Sub
    ''' <summary>
    ''' Shows the message in the status label and appends it, prefixed with the current date, time
    ''' and two spaces, to MKAConvSystem.log in the program folder. The file is reopened in append
    ''' mode on each call and is only emptied at startup.
    ''' </summary>
    Private Sub StatusView(ByVal Comment As String)
        Status.Text = Comment

        Dim sw As StreamWriter
        sw = New StreamWriter(Path & "MKAConvSystem.log", True, System.Text.Encoding.Default)
        sw.Write(DateTime.Now & Space(2) & Comment & vbCrLf)
        sw.Close()
    End Sub

    ''' <summary>
    ''' This wrapper and the ones below each log a status text and hand DOSCmd a fully quoted
    ''' command line for one tool in the bin folder. The mode is "e" for encoders and "d" for
    ''' decoders, so the progress bar can scale the expected output size.
    ''' </summary>
    Private Sub TTAEnc(ByVal Input As String, ByVal Output As String)
        StatusView("TTAファイルにエンコードしています")
        Me.DOSCmd("""" & Path & "bin\TTA\ttaenc.exe"" -e """ & Input & """ -o """ & Output & """", Input, Output, "e")
    End Sub

    Private Sub TTADec(ByVal Input As String, ByVal Output As String)
        StatusView("TTAファイルをデコードしています")
        Me.DOSCmd("""" & Path & "bin\TTA\ttaenc.exe"" -d """ & Input & """ -o """ & Output & """", Input, Output, "d")
    End Sub

    Private Sub APEEnc(ByVal Input As String, ByVal Output As String)
        StatusView("APEファイルにエンコードしています")
        ' Only the first six characters of the APEComLv setting go onto the command line; anything
        ' after them is ignored.
        Me.DOSCmd("""" & Path & "bin\MAC\MAC.exe""" & Space(1) & """" & Input & """ " & """" & Output & """ " & Strings.Left(My.Settings.APEComLv, 6), Input, Output, "e")
    End Sub

    Private Sub APEDec(ByVal Input As String, ByVal Output As String)
        StatusView("APEファイルをデコードしています")
        Me.DOSCmd("""" & Path & "bin\MAC\MAC.exe""" & Space(1) & """" & Input & """ " & """" & Output & """ -d", Input, Output, "d")
    End Sub

    Private Sub FLACEnc(ByVal Input As String, ByVal Output As String)
        StatusView("FLACファイルにエンコードしています")
        ' Only the first two characters of FLACComLv are passed as the level switch; -f lets flac
        ' overwrite an existing output.
        Me.DOSCmd("""" & Path & "bin\FLAC\flac.exe"" -f " & Strings.Left(My.Settings.FLACComLv, 2) & Space(1) & """" & Input & """ -o """ & Output & """", Input, Output, "e")
    End Sub

    Private Sub FLACDec(ByVal Input As String, ByVal Output As String)
        StatusView("FLACファイルをデコードしています")
        ' --output-name sets the WAV target; -f again allows an existing file to be replaced.
        Me.DOSCmd("""" & Path & "bin\FLAC\flac.exe"" -f -d """ & Input & """ --output-name """ & Output & """", Input, Output, "d")
    End Sub

    Private Sub OggFLACDec(ByVal Input As String, ByVal Output As String)
        StatusView("FLACファイルをデコードしています")
        ' Same as FLACDec plus --ogg, so the input is read as Ogg FLAC; only SingleConv2 calls it,
        ' for audio taken out of an MKA.
        Me.DOSCmd("""" & Path & "bin\FLAC\flac.exe"" -f -d """ & Input & """ --ogg --output-name """ & Output & """", Input, Output, "d")
    End Sub

    Private Sub WvEnc(ByVal Input As String, ByVal Output As String)
        StatusView("WVファイルにエンコードしています")
        ' The first three characters of WVComLv are the option passed to wavpack; -y answers yes
        ' to overwrite prompts.
        Me.DOSCmd("""" & Path & "bin\WV\wavpack.exe""" & Space(1) & Strings.Left(My.Settings.WVComLv, 3) & " -y """ & Input & """" & Space(1) & """" & Output & """", Input, Output, "e")
    End Sub

    Private Sub WvDec(ByVal Input As String, ByVal Output As String)
        StatusView("WVファイルをデコードしています")
        Me.DOSCmd("""" & Path & "bin\WV\wvunpack.exe"" -y """ & Input & """" & Space(1) & """" & Output & """", Input, Output, "d")
    End Sub

    Private Sub TakEnc(ByVal Input As String, ByVal Output As String)
        StatusView("TAKファイルにエンコードしています")
        ' The first three characters of TAKComLv are the preset; -overwrite replaces an existing
        ' output.
        Me.DOSCmd("""" & Path & "bin\TAK\Takc.exe""" & Space(1) & "-e -overwrite" & Space(1) & Strings.Left(My.Settings.TAKComLv, 3) & Space(1) & """" & Input & """" & Space(1) & """" & Output & """", Input, Output, "e")
    End Sub

    Private Sub TakDec(ByVal Input As String, ByVal Output As String)
        StatusView("TAKファイルをデコードしています")
        Me.DOSCmd("""" & Path & "bin\TAK\Takc.exe"" -d -overwrite """ & Input & """" & Space(1) & """" & Output & """", Input, Output, "d")
    End Sub

    ''' <summary>
    ''' Copies the CUE sheet Input to Output, rewriting every line that names the audio file.
    ''' Matching is case-sensitive and the whole line is replaced, whatever FILE type or indentation
    ''' it had. Example: with IntInput C:\a\disc.wav and IntOutput C:\b\disc.tta, the line FILE
    ''' "disc.wav" WAVE becomes FILE "disc.tta" WAVE. Both files are read and written in the system
    ''' default encoding.
    ''' </summary>
    Private Sub CueRewrite(ByVal Input As String, ByVal Output As String, ByVal IntInput As String, ByVal IntOutput As String)
        Dim sr As StreamReader
        Dim sw As StreamWriter
        Dim strLine As String
        Dim strData As String
        Dim inputFile As String
        Dim outputFile As String

        inputFile = System.IO.Path.GetFileName(IntInput)
        outputFile = System.IO.Path.GetFileName(IntOutput)
        strData = ""
        sr = New StreamReader(Input, System.Text.Encoding.Default)

        Do While sr.EndOfStream <> True
            'CUEファイルを1行ずつ読み込む
            strLine = sr.ReadLine
            ' The full IntInput path is tested first; a line holding it gets the full IntOutput
            ' path. Otherwise a line holding only the file name gets only the new file name.
            If InStr(strLine, IntInput, vbBinaryCompare) <> 0 Then
                strLine = "FILE """ & IntOutput & """" & Space(1) & "WAVE"
            ElseIf InStr(strLine, inputFile, vbBinaryCompare) <> 0 Then
                strLine = "FILE """ & outputFile & """" & Space(1) & "WAVE"
            End If

            ' Every line, changed or not, is kept with a CRLF ending, so Output has the same
            ' number of lines as Input.
            strData = strData & strLine & vbCrLf
        Loop
        sr.Close()

        ' False truncates any existing Output rather than appending to it.
        sw = New StreamWriter(Output, False, System.Text.Encoding.Default)
        sw.Write(strData)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Builds one MKA file with mkvmerge from the audio file InternalFile, the CUE sheet Input as
    ''' chapters, an optional jacket picture and extra attachments. TimeScale, when not empty, is
    ''' passed as --timecode-scale; Btn_Convert_Click retries with other values when its lossless
    ''' check fails. The temporary files MKAChapter and cover.&lt;ext&gt; in the program folder are
    ''' removed after mkvmerge returns.
    ''' </summary>
    Private Sub MKAMerge(ByVal Input As String, ByVal Output As String, ByVal InternalFile As String, ByVal JacketPic As String, ByVal AttFiles() As String, ByVal TimeScale As String)
        StatusView("MKAファイルに変換しています")
        Dim sr1 As StreamReader
        Dim sw As StreamWriter
        Dim ChapterFile As String
        Dim JacketMKA As String
        Dim AttMKA As String
        Dim n As Integer
        Dim TimeScaleComm As String


        ' The sheet is read in the system default encoding and rewritten as UTF-8, to match the
        ' --chapter-charset UTF-8 switch given to mkvmerge below.
        sr1 = New StreamReader(Input, System.Text.Encoding.Default)
        sw = New StreamWriter(Path & "MKAChapter", False, System.Text.Encoding.UTF8)
        ChapterFile = sr1.ReadToEnd()
        sw.Write(ChapterFile)
        sw.Close()
        sr1.Close()

        JacketMKA = ""
        Dim JacketPic2 As String
        ' The picture is copied under the fixed name cover plus its lower-cased extension, so it
        ' is attached under that name whatever the source was called. Example: D:\scan\Front.JPG
        ' becomes cover.jpg in the program folder.
        JacketPic2 = Path & "cover" & LCase(System.IO.Path.GetExtension(JacketPic))
        If JacketPic <> "" Then
            System.IO.File.Copy(JacketPic, JacketPic2, True)
            JacketMKA = " --attach-file """ & JacketPic2 & """"
        End If

        AttMKA = ""
        ' Empty entries are skipped, including the spare last slot that Btn_Convert_Click may
        ' leave unfilled. Files ending in .log are given an explicit text/plain MIME type; other
        ' files carry no type switch.
        For n = 0 To UBound(AttFiles)
            If AttFiles(n) <> "" Then
                If LCase(System.IO.Path.GetExtension(AttFiles(n))) = ".log" Then
                    AttMKA = AttMKA & " --attachment-mime-type text/plain --attach-file """ & AttFiles(n) & """"
                Else
                    AttMKA = AttMKA & " --attach-file """ & AttFiles(n) & """"
                End If
            End If
        Next

        TimeScaleComm = ""
        If TimeScale = "" Then
            TimeScaleComm = ""
        Else
            ' Trailing space keeps the scale value apart from the next switch in the concatenated
            ' command.
            TimeScaleComm = " --timecode-scale " & TimeScale & Space(1)
        End If

        ' -a 0 keeps audio track 0, while -D and -S drop any video and subtitle tracks of
        ' InternalFile. Progress is measured against InternalFile's size with factor 1 (mode "n").
        Me.DOSCmd("""" & Path & "bin\MKVToolnix\mkvmerge.exe"" -o """ & Output & """ -a 0 -D -S """ & InternalFile & """ --track-order 0:0" & JacketMKA & AttMKA & TimeScaleComm & " --chapter-charset UTF-8 --chapters """ & Path & "MKAChapter""", InternalFile, Output, "n")

        System.IO.File.Delete(Path & "MKAChapter")
        System.IO.File.Delete(JacketPic2)
    End Sub

    ''' <summary>
    ''' Splits an MKA file into OutputFolder: the attachments under their stored names, the audio
    ''' track as "Output" plus an extension chosen from its codec, and a restored CUE sheet written
    ''' to MKAChapter2 in the program folder. It returns that extension (".tta", ".flac", ".wv",
    ''' ".wav", or empty when no codec matched), which callers append to "Output" to find the audio.
    ''' OutputFolder must end with a backslash, because names are appended to it directly.
    ''' </summary>
    Private Function MKAExtract(ByVal Input As String, ByVal OutputFolder As String)
        StatusView("MKAファイルの情報を読み取っています")
        Dim Attachment As String
        Dim AttachmentName() As String
        Dim AttachmentID() As String
        Dim AttachNo As Integer
        Dim AttachNo2 As Integer

        Dim InternalFileExt As String
        Dim sr As StreamReader
        Dim srcue As StreamReader
        Dim swcue As StreamWriter
        Dim strLine As String

        'MKAファイル解析（添付・トラック確認）
        Me.DOSCmd("""" & Path & "bin\MKVToolnix\mkvinfo.exe""" & Space(1) & """" & Input & """", "NoProg", "NoProg", "NoProg")

        Dim CodecID As String
        Dim CueFile As String
        Dim CueContents As String
        Dim CueTitle As String
        Dim CuePerformer As String
        Dim CueTrack As String
        Dim CmpPoint As Integer
        Dim CmpPoint2 As Integer
        Dim CueTr As Integer
        Dim CueTr2 As Integer

        CodecID = ""
        ' Slot 0 is never filled. Attachments are numbered from 1, so each index matches the
        ' number passed to mkvextract below, and up to 1000 attachments fit.
        AttachmentName = New String(1000) {}
        AttachmentID = New String(1000) {}
        AttachNo = 0

        sr = New StreamReader(Path & "log.txt", System.Text.Encoding.UTF8)

        Do While sr.EndOfStream <> True
            strLine = sr.ReadLine
            ' The markers are fixed-width prefixes in mkvinfo's tree output, so each value starts
            ' right after them. "|  + Codec ID: " is 15 characters, hence Mid from 16; "|  + File
            ' name: " is 16 characters, hence Mid from 17. If several tracks are listed, the last
            ' Codec ID seen wins.
            If InStr(strLine, "|  + Codec ID: ", vbBinaryCompare) <> 0 Then
                CodecID = Mid(strLine, 16, Len(strLine))
            End If
            If InStr(strLine, "|  + File name: ", vbBinaryCompare) <> 0 Then
                AttachNo = AttachNo + 1
                AttachmentName(AttachNo) = Mid(strLine, 17, Len(strLine))
            End If
            ' A UID is stored under the number of the most recent File name line, so this relies
            ' on the name coming before the UID in each attachment block.
            If InStr(strLine, "|  + File UID: ", vbBinaryCompare) <> 0 Then
                AttachmentID(AttachNo) = Mid(strLine, 16, Len(strLine))
            End If
        Loop

        sr.Close()

        InternalFileExt = ""
        ' Substring tests run in this order. Example: an ID containing "WAVPACK" gives ".wv". An
        ' ID containing none of the four leaves the extension empty, and the track is then written
        ' as a bare "Output".
        If InStr(CodecID, "TTA", vbBinaryCompare) <> 0 Then
            InternalFileExt = ".tta"
        ElseIf InStr(CodecID, "FLAC", vbBinaryCompare) <> 0 Then
            InternalFileExt = ".flac"
        ElseIf InStr(CodecID, "WAVPACK", vbBinaryCompare) <> 0 Then
            InternalFileExt = ".wv"
        ElseIf InStr(CodecID, "WAVE", vbBinaryCompare) <> 0 Then
            InternalFileExt = ".wav"
        End If

        'MKAファイルから添付ファイルを分離
        Attachment = ""
        For AttachNo2 = 1 To AttachNo
            ' Each entry is the attachment's number, counted from 1 in the mkvinfo order, a colon
            ' and the quoted target path. The name goes through AttachmentFileName so it stays a
            ' single file name inside OutputFolder.
            Attachment = Attachment & AttachNo2 & ":""" & OutputFolder & AttachmentFileName(AttachmentName(AttachNo2)) & """" & Space(1)
        Next

        'MKAファイルから添付ファイルを分離(Matroska形式)
        StatusView("MKAファイルから添付ファイルを分離しています")
        ' All attachments are extracted in one mkvextract call, one number:path pair for each name
        ' collected above; with no attachments, the list after the file name is empty.
        Me.DOSCmd("""" & Path & "bin\MKVToolnix\mkvextract.exe"" attachments" & Space(1) & """" & Input & """" & Space(1) & Attachment, "NoProg", "NoProg", "NoProg")

        'MKAファイルから音声ファイルを分離(Matroska形式)
        StatusView("MKAファイルを分離しています")
        ' mkvextract writes the track plus a CUE sheet named after it, Output.cue, which the next
        ' step reads. Progress compares the growing track against the whole MKA size with factor
        ' 1.
        Me.DOSCmd("""" & Path & "bin\MKVToolnix\mkvextract.exe"" tracks" & Space(1) & """" & Input & """ --cuesheet 1:""" & OutputFolder & "Output" & InternalFileExt & """", Input, OutputFolder & "Output" & InternalFileExt, "n")

        'CueSheetの復元
        srcue = New StreamReader(OutputFolder & "Output.cue", System.Text.Encoding.UTF8)
        ' The restored sheet goes to MKAChapter2 in the program folder, in the system default
        ' encoding. Callers feed it to CueRewrite and delete it afterwards.
        swcue = New StreamWriter(Path & "MKAChapter2", False, System.Text.Encoding.Default)

        ' The whole sheet is kept in CueFile so a track's block can be searched across lines, and
        ' the file is then opened a second time for the line-by-line pass.
        CueFile = srcue.ReadToEnd()
        srcue.Close()
        srcue = New StreamReader(OutputFolder & "Output.cue", System.Text.Encoding.UTF8)
        strLine = ""
        CueContents = ""
        CueTitle = ""
        CuePerformer = ""


        ' cntr is the number of the next track expected. It only advances when that track's line
        ' is found, so tracks are matched in ascending order starting at 01.
        Dim cntr As Integer = 1
        Dim Owari As String
        Dim Owari2 As String

        Owari = ""
        Owari2 = ""

        'CueSheetを1行ずつ読み込む
        Do While srcue.EndOfStream <> True
            strLine = srcue.ReadLine
            If InStr(strLine, "TITLE """, vbBinaryCompare) <> 0 Then
                'Titleが確定していないとき
                If CueTitle = "" Then
                    ' Only the first TITLE and the first PERFORMER in the sheet are kept; these
                    ' are the disc-level ones when the sheet lists them before its first TRACK.
                    ' The value is the text between the first two double quotes, e.g. TITLE "Live"
                    ' gives Live.
                    CmpPoint = InStr(strLine, """", vbBinaryCompare) + 1
                    CmpPoint2 = InStr(CmpPoint, strLine, """", vbBinaryCompare)
                    CueTitle = Mid(strLine, CmpPoint, CmpPoint2 - CmpPoint)
                End If
            End If
            If InStr(strLine, "PERFORMER """, vbBinaryCompare) <> 0 Then
                'Performerが確定していないとき
                If CuePerformer = "" Then
                    CmpPoint = InStr(strLine, """", vbBinaryCompare) + 1
                    CmpPoint2 = InStr(CmpPoint, strLine, """", vbBinaryCompare)
                    CuePerformer = Mid(strLine, CmpPoint, CmpPoint2 - CmpPoint)
                End If

            End If

            ' Track numbers are matched in two-digit form: cntr 3 gives "03", while 12 stays "12";
            ' Owari2 is the same for the following track.
            If cntr < 10 Then
                Owari = "0" & cntr
            Else
                Owari = cntr
            End If
            If cntr + 1 < 10 Then
                Owari2 = "0" & cntr + 1
            Else
                Owari2 = cntr + 1
            End If


            ' For track N, the block from "TRACK N AUDIO" up to "TRACK N+1 AUDIO" (or the end of
            ' the sheet for the last track) is searched. A missing TITLE or PERFORMER is filled in
            ' from the disc-level values, added as indented lines right after the TRACK line.
            ' Example: track 03 with a TITLE but no PERFORMER gets one PERFORMER line with the
            ' album performer below TRACK 03 AUDIO.
            If InStr(strLine, "TRACK " & Owari & " AUDIO", vbBinaryCompare) <> 0 Then
                CueTr = InStr(CueFile, "TRACK " & Owari & " AUDIO", vbBinaryCompare)
                CueTr2 = InStr(CueFile, "TRACK " & Owari2 & " AUDIO", vbBinaryCompare)
                If CueTr2 = 0 Then
                    CueTr2 = Len(CueFile)
                End If

                CueTrack = Mid(CueFile, CueTr, CueTr2 - CueTr)
                If InStr(CueTrack, "TITLE """, vbBinaryCompare) = 0 Then
                    'Titleが含まれていない場合
                    '作成したTitleを追加する
                    strLine = strLine & vbCrLf & "    TITLE """ & CueTitle & """"
                End If
                If InStr(CueTrack, "PERFORMER """, vbBinaryCompare) = 0 Then
                    'Performerが含まれていない場合
                    '作成したPerformeを追加する
                    strLine = strLine & vbCrLf & "    PERFORMER """ & CuePerformer & """"
                End If
                cntr = cntr + 1
            End If
            ' Every line, with any inserted lines attached, is collected with CRLF endings and
            ' written once at the end.
            CueContents = CueContents & strLine & vbCrLf
        Loop
        swcue.Write(CueContents)
        swcue.Close()
        srcue.Close()
        ' Output.cue is removed, so only the audio file and the attachments remain in
        ' OutputFolder.
        System.IO.File.Delete(OutputFolder & "Output.cue")

        MKAExtract = InternalFileExt
    End Function

    ''' <summary>
    ''' Turns an attachment name read from mkvinfo into one usable file name. Each character in
    ''' GetInvalidFileNameChars becomes "_", Nothing becomes empty, and a name that is empty or only
    ''' dots and spaces gets a leading "_". Examples: "a/b.txt" gives "a_b.txt", ".." gives "_..",
    ''' and "" gives "_".
    ''' </summary>
    Private Function AttachmentFileName(ByVal Name As String) As String
        Dim c As Char
        If Name Is Nothing Then
            Name = ""
        End If
        For Each c In System.IO.Path.GetInvalidFileNameChars()
            Name = Name.Replace(c, "_"c)
        Next
        If Name.Trim("."c, " "c) = "" Then
            Name = "_" & Name
        End If
        Return Name
    End Function

    ''' <summary>
    ''' Converts one audio file according to the extensions of Input and Output, case ignored. From
    ''' WAV it encodes directly and to WAV it decodes directly. Between two compressed formats it
    ''' decodes into a temporary file in the program folder, encodes that file, then deletes it.
    ''' Pairs not listed, such as any input other than WAV to .tak, do nothing and raise no error.
    ''' </summary>
    Private Sub SingleConv(ByVal Input As String, ByVal Output As String)
        Dim InputFileExt As String
        Dim OutputFileExt As String
        Dim tmp1 As String
        ' Routes that encode to APE or decode TAK use MKAConv.tmp.wav as the temporary name; the
        ' other routes use MKAConv.tmp without a .wav extension.
        tmp1 = Path & "MKAConv.tmp"
        InputFileExt = LCase(System.IO.Path.GetExtension(Input))
        OutputFileExt = LCase(System.IO.Path.GetExtension(Output))

        Select Case InputFileExt
            Case ".wav"
                Select Case OutputFileExt
                    Case ".tta"
                        TTAEnc(Input, Output)
                    Case ".ape"
                        APEEnc(Input, Output)
                    Case ".flac"
                        FLACEnc(Input, Output)
                    Case ".wv"
                        WvEnc(Input, Output)
                    Case ".wav"
                        ' Same format on both sides: the source is only moved to the new name, and
                        ' only if Output does not exist yet and Input does. In the CUE to MKA
                        ' route, Btn_Convert_Click later moves it back.
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case ".tak"
                        TakEnc(Input, Output)
                    Case Else
                End Select

            Case ".tta"
                Select Case OutputFileExt
                    Case ".wav"
                        TTADec(Input, Output)
                    Case ".ape"
                        TTADec(Input, tmp1 & ".wav")
                        APEEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".flac"
                        TTADec(Input, tmp1)
                        FLACEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".wv"
                        TTADec(Input, tmp1)
                        WvEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".tta"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select

            Case ".ape"
                Select Case OutputFileExt
                    Case ".tta"
                        APEDec(Input, tmp1)
                        TTAEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".wav"
                        APEDec(Input, Output)
                    Case ".flac"
                        APEDec(Input, tmp1)
                        FLACEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".wv"
                        APEDec(Input, tmp1)
                        WvEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".ape"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select

            Case ".flac"
                Select Case OutputFileExt
                    Case ".tta"
                        FLACDec(Input, tmp1)
                        TTAEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".ape"
                        FLACDec(Input, tmp1 & ".wav")
                        APEEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".wav"
                        FLACDec(Input, Output)
                    Case ".wv"
                        FLACDec(Input, tmp1)
                        WvEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".flac"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select

            Case ".wv"
                Select Case OutputFileExt
                    Case ".tta"
                        WvDec(Input, tmp1)
                        TTAEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".ape"
                        WvDec(Input, tmp1 & ".wav")
                        APEEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".flac"
                        WvDec(Input, tmp1)
                        FLACEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".wav"
                        WvDec(Input, Output)
                    Case ".wv"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select


            Case ".tak"
                Select Case OutputFileExt
                    Case ".tta"
                        TakDec(Input, tmp1 & ".wav")
                        TTAEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".ape"
                        TakDec(Input, tmp1 & ".wav")
                        APEEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".flac"
                        TakDec(Input, tmp1 & ".wav")
                        FLACEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".wav"
                        TakDec(Input, Output)
                    Case ".wv"
                        TakDec(Input, tmp1 & ".wav")
                        WvEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".tak"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Variant of SingleConv for audio taken out of an MKA. It has no TAK routes at all, and it
    ''' decodes FLAC input with --ogg through OggFLACDec. For FLAC to FLAC it decodes and re-encodes
    ''' instead of renaming; every other route matches SingleConv.
    ''' </summary>
    Private Sub SingleConv2(ByVal Input As String, ByVal Output As String)
        Dim InputFileExt As String
        Dim OutputFileExt As String
        Dim tmp1 As String
        tmp1 = Path & "MKAConv.tmp"
        InputFileExt = LCase(System.IO.Path.GetExtension(Input))
        OutputFileExt = LCase(System.IO.Path.GetExtension(Output))

        Select Case InputFileExt
            Case ".wav"
                Select Case OutputFileExt
                    Case ".tta"
                        TTAEnc(Input, Output)
                    Case ".ape"
                        APEEnc(Input, Output)
                    Case ".flac"
                        FLACEnc(Input, Output)
                    Case ".wv"
                        WvEnc(Input, Output)
                    Case ".wav"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select

            Case ".tta"
                Select Case OutputFileExt
                    Case ".wav"
                        TTADec(Input, Output)
                    Case ".ape"
                        TTADec(Input, tmp1 & ".wav")
                        APEEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".flac"
                        TTADec(Input, tmp1)
                        FLACEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".wv"
                        TTADec(Input, tmp1)
                        WvEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".tta"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select

            Case ".ape"
                Select Case OutputFileExt
                    Case ".tta"
                        APEDec(Input, tmp1)
                        TTAEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".wav"
                        APEDec(Input, Output)
                    Case ".flac"
                        APEDec(Input, tmp1)
                        FLACEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".wv"
                        APEDec(Input, tmp1)
                        WvEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".ape"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select

            Case ".flac"
                Select Case OutputFileExt
                    Case ".tta"
                        OggFLACDec(Input, tmp1)
                        TTAEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".ape"
                        OggFLACDec(Input, tmp1 & ".wav")
                        APEEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".wav"
                        OggFLACDec(Input, Output)
                    Case ".wv"
                        OggFLACDec(Input, tmp1)
                        WvEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".flac"
                        ' FLAC to FLAC goes through a full decode and encode here, so the result
                        ' carries the current FLACComLv setting.
                        OggFLACDec(Input, tmp1)
                        FLACEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case Else
                End Select

            Case ".wv"
                Select Case OutputFileExt
                    Case ".tta"
                        WvDec(Input, tmp1)
                        TTAEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".ape"
                        WvDec(Input, tmp1 & ".wav")
                        APEEnc(tmp1 & ".wav", Output)
                        System.IO.File.Delete(tmp1 & ".wav")
                    Case ".flac"
                        WvDec(Input, tmp1)
                        FLACEnc(tmp1, Output)
                        System.IO.File.Delete(tmp1)
                    Case ".wav"
                        WvDec(Input, Output)
                    Case ".wv"
                        If System.IO.File.Exists(Output) = False And System.IO.File.Exists(Input) = True Then
                            Rename(Input, Output)
                        End If
                    Case Else
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Runs Cmd through the command interpreter named by ComSpec, without a window, and waits until
    ''' it exits while the UI stays responsive. Standard output goes to log.txt in the program
    ''' folder, which each call overwrites. Input and Output are used only to draw progress, and
    ''' "NoProg" as Input turns the bar off. Mode sets the expected output size relative to the
    ''' input: "e" 0.8, "d" 1.5, "n" 1.
    ''' </summary>
    Private Sub DOSCmd(ByVal Cmd As String, ByVal Input As String, ByVal Output As String, ByVal Mode As String)
        Dim DosProcess As Process
        Dim DosProcessInfo As ProcessStartInfo
        Dim fi As System.IO.FileInfo
        Dim fi2 As System.IO.FileInfo
        Dim ProgFactor As Double
        Dim EncMode As Double
        Dim DecMode As Double
        EncMode = 0.8
        DecMode = 1.5

        DosProcessInfo = New ProcessStartInfo
        DosProcessInfo.FileName = System.Environment.GetEnvironmentVariable("ComSpec")
        DosProcessInfo.UseShellExecute = False
        DosProcessInfo.CreateNoWindow = True
        ' The whole command is wrapped in one more pair of quotes, because cmd /c strips the outer
        ' pair when the line starts with a quote; this keeps the quoted tool path intact.
        DosProcessInfo.Arguments = "/c " & """" & Cmd & " 1>""" & Path & "log.txt"""""
        DosProcess = Process.Start(DosProcessInfo)
        Me.Focus()

        'プログレスバーアクション
        If Input <> "NoProg" Then
            If Mode = "e" Then
                ProgFactor = EncMode
            ElseIf Mode = "d" Then
                ProgFactor = DecMode
            ElseIf Mode = "n" Then
                ProgFactor = 1
            End If

            Label3.Text = "0%"
            ProgressBar.Value = 0
            fi = New System.IO.FileInfo(Input)
            ' Example: encoding a 50,000,000-byte WAV in mode "e" sets the maximum to 40,000,000.
            ' An output of 10,000,000 bytes then shows 25%.
            ProgressBar.Maximum = fi.Length * ProgFactor
            Do While DosProcess.HasExited = False
                sWaitTime(1000)
                ' TextBox1 counts the seconds spent in this progress loop; Btn_Convert_Click
                ' resets it for each item and reports it as the conversion time.
                TextBox1.Text = Val(TextBox1.Text) + 1
                fi2 = New System.IO.FileInfo(Output)
                If System.IO.File.Exists(Output) = True Then
                    ' The bar follows the growing output file and stops at the maximum.
                    If fi2.Length < ProgressBar.Maximum Then
                        ProgressBar.Value = fi2.Length
                        Label3.Text = (Int((fi2.Length / ProgressBar.Maximum) * 100)) & "%"
                    Else
                        ProgressBar.Value = ProgressBar.Maximum
                    End If
                End If

                ' Once the output has reached the estimate, the bar is disabled and a wait message
                ' is shown until the tool exits.
                If ProgressBar.Maximum = ProgressBar.Value Then
                    ProgressBar.Enabled = False
                    StatusView("処理中です。しばらくお待ちください")
                End If
            Loop
            ' After the tool exits, the bar is filled and re-enabled whatever the real output size
            ' was.
            ProgressBar.Enabled = True
            ProgressBar.Value = fi.Length * ProgFactor
            Label3.Text = "100%"

        Else
            'プログレスバーなし
            Do While DosProcess.HasExited = False
                sWaitTime(1000)
            Loop
        End If
        ' Close frees the Process object; the tool has already exited by this point.
        DosProcess.Close()
    End Sub

    Private Sub ConvList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ConvList.DragEnter
        ' Only file drops show a drop effect; anything else is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub ConvList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ConvList.DragDrop
        ' ドロップされたデータを取り出してリストに追加する
        Dim n As Integer

        ' Unsupported extensions are logged as errors and leave their slot empty. The accepted
        ' ones are opened later by DDTimer_Tick, each through the FileOpen dialog, after this
        ' event has returned.
        Dim AddList() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        For n = 0 To AddList.Length - 1
            If LCase(System.IO.Path.GetExtension(AddList(n))) = ".wav" Or LCase(System.IO.Path.GetExtension(AddList(n))) = ".tta" Or LCase(System.IO.Path.GetExtension(AddList(n))) = ".ape" Or LCase(System.IO.Path.GetExtension(AddList(n))) = ".flac" Or LCase(System.IO.Path.GetExtension(AddList(n))) = ".wv" Or LCase(System.IO.Path.GetExtension(AddList(n))) = ".tak" Or LCase(System.IO.Path.GetExtension(AddList(n))) = ".cue" Or LCase(System.IO.Path.GetExtension(AddList(n))) = ".mka" Then
                DDCue(n) = AddList(n)
            Else
                StatusView("ERROR:" & AddList(n) & "ファイルには対応していません")
            End If
        Next
        DDTimer.Enabled = True
    End Sub

    Private Sub Btn_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Exit.Click
        CloseFalse = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the queue. After two checks over all items, it converts the first list item, removes it
    ''' and jumps back to R000 for the next, until the list is empty or a step fails. An item value
    ''' is "|"-separated: 0 input, 1 output, 2 audio named in the CUE, 3 converted audio path, 4
    ''' jacket, 5 title, 6 artist, 7 onward attachments. Every failure or cancel jumps to R100 and
    ''' leaves that item at the top.
    ''' </summary>
    Private Sub Btn_Convert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Convert.Click
        StatusView("変換を開始します")

        '２つアイテムが同じファイル名なら警告を出す
        Dim l1 As Integer
        Dim l2 As Integer
        Dim m As DictionaryEntry
        Dim m2() As String
        Dim m3 As DictionaryEntry
        Dim m4() As String
        ' Pairwise check of output paths (field 1). On the first duplicate found for item l1, OK
        ' skips that item's remaining pairs and goes on to its existing-file check; Cancel stops
        ' the whole run.
        For l1 = 0 To ConvList.Items.Count - 1
            m = CType(ConvList.Items(l1), DictionaryEntry)
            m2 = Split(m.Value, "|")
            For l2 = l1 + 1 To ConvList.Items.Count - 1
                m3 = CType(ConvList.Items(l2), DictionaryEntry)
                m4 = Split(m3.Value, "|")
                If m2(1) = m4(1) Then
                    Dim msgResult As Object = MsgBox("変換リストに同じ名前の出力ファイルが存在します。処理を続行しますか？", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "確認")
                    If msgResult = MsgBoxResult.Ok Then
                        GoTo R001
                    ElseIf msgResult = MsgBoxResult.Cancel Then
                        StatusView("変換処理がキャンセルされました。")
                        GoTo R100
                    End If
                End If
            Next
' Reached after the duplicate scan for item l1 or after OK on its first duplicate.
R001:

            'すでに同名のファイルが存在した場合にも警告を出す
            If System.IO.File.Exists(m2(1)) = True Then
                Dim msgResult As Object = MsgBox(m2(1) & vbCrLf & "保存フォルダに同じファイル名のファイルが存在します。上書き保存しますか？", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "上書き保存確認")
                If msgResult = MsgBoxResult.Ok Then
                ElseIf msgResult = MsgBoxResult.Cancel Then
                    StatusView("変換処理がキャンセルされました。")
                    GoTo R100
                End If
            End If
        Next

        Dim Conv As DictionaryEntry
        Dim s() As String
        Dim InputFileExt As String
        Dim OutputFileName As String
        Dim OutputFileExt As String
        Dim OutputFolder As String
        Dim InternalFileExt As String
        Dim Attachment() As String
        Dim c As Integer
        Dim OutputFileExt4 As String
        Dim InternalFileName As String
        Dim AttachFile As String
        Dim AttachNo As Integer
        Dim AttachNo2 As Integer

' Loop head: each pass handles whatever item is currently at index 0.
R000:
        ForceEnd.Visible = True
        Btn_Convert.Enabled = False
        Btn_Settings.Enabled = False
        Btn_Exit.Enabled = False
        Btn_FileOpen.Enabled = False
        Btn_Edit.Enabled = False
        Btn_ListDel.Enabled = False
        Btn_ListClear.Enabled = False
        ConvList.Enabled = False
        ConvList.ClearSelected()

        ProgressBar.Value = 0
        Label3.Text = "0%"
        TextBox1.Text = "0"

        'リスト数確認
        If ConvList.Items.Count = 0 Then
            StatusView("ERROR:変換リストが空です。ファイルを開いてください。")
            GoTo R100
        End If

        ' Owner drawing is turned on so that ConvList_DrawItem can highlight item 0, the one being
        ' converted.
        ConvList.DrawMode = DrawMode.OwnerDrawFixed
        Conv = CType(ConvList.Items(0), DictionaryEntry)
        Me.Text = "MKA変換機 - (変換中)" & Conv.Key

        s = Split(Conv.Value, "|")

        InputFileExt = LCase(System.IO.Path.GetExtension(s(0)))
        OutputFileName = System.IO.Path.GetFileName(s(1))
        OutputFileExt = LCase(System.IO.Path.GetExtension(s(1)))
        OutputFolder = System.IO.Path.GetDirectoryName(s(1))
        ' GetDirectoryName returns no trailing backslash except at a drive root, so one is added
        ' for the direct concatenation used below.
        If Strings.Right(OutputFolder, 1) <> "\" Then
            OutputFolder = OutputFolder & "\"
        End If
        InternalFileExt = LCase(System.IO.Path.GetExtension(s(2)))
        InternalFileName = System.IO.Path.GetFileName(s(3))
        OutputFileExt4 = LCase(System.IO.Path.GetExtension(s(3)))
        ' Attachment gets one slot more than there are attachment fields. Fields 7 onward fill
        ' slots 0 to UBound(s)-7, and the last slot is left for the original CUE copy in the CUE
        ' to MKA route. Example: fields 0 to 8 give slots 0 to 2, with slot 2 left empty.
        ReDim Attachment(UBound(s) - 6)
        For c = 7 To UBound(s)
            Attachment(c - 7) = s(c)
        Next

        StatusView("変換ファイル：" & s(1))
        'ファイル実在チェック
        If System.IO.File.Exists(Path & "bin\MKVToolnix\mkvmerge.exe") = False Then
            StatusView("ERROR:Matroska実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(Path & "bin\MKVToolnix\mkvinfo.exe") = False Then
            StatusView("ERROR:Matroska実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(Path & "bin\MKVToolnix\mkvextract.exe") = False Then
            StatusView("ERROR:Matroska実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(Path & "bin\WV\wvunpack.exe") = False Then
            StatusView("ERROR:WavPack実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(Path & "bin\WV\wavpack.exe") = False Then
            StatusView("ERROR:WavPack実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(Path & "bin\FLAC\flac.exe") = False Then
            StatusView("ERROR:FLAC実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(Path & "bin\MAC\MAC.exe") = False Then
            StatusView("ERROR:Monkey'sAudio実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(Path & "bin\TTA\ttaenc.exe") = False Then
            StatusView("ERROR:TTA実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(Path & "bin\TAK\Takc.exe") = False Then
            StatusView("ERROR:TAK実行ファイルが見つかりません。フォルダ構成を確認してください。")
            GoTo R100
        End If

        ' The input must exist and be non-empty. The CUE's audio file, the jacket and each
        ' attachment must meet the same rule when given, and empty fields are skipped.
        If System.IO.File.Exists(s(0)) = False Then
            StatusView("ERROR:入力ファイルが見つかりません。ファイルを確認してください。")
            GoTo R100
        End If

        If System.IO.File.Exists(s(0)) = True Then
            If FileLen(s(0)) = 0 Then
                StatusView("ERROR:入力ファイルが無効です。ファイルを確認してください。")
                GoTo R100
            End If
        End If

        If s(2) <> "" And System.IO.File.Exists(s(2)) = False Then
            StatusView("ERROR:内部指定ファイルが見つかりません。CUEシートを確認してください。")
            GoTo R100
        End If

        If s(2) <> "" And System.IO.File.Exists(s(2)) = True Then
            If FileLen(s(2)) = 0 Then
                StatusView("ERROR:内部指定ファイルが無効です。ファイルを確認してください。")
                GoTo R100
            End If
        End If

        If System.IO.Directory.Exists(OutputFolder) = False Then
            StatusView("ERROR:出力フォルダが見つかりません。保存先を確認してください。")
            GoTo R100
        End If

        If s(4) <> "" And System.IO.File.Exists(s(4)) = False Then
            StatusView("ERROR:ジャケット画像が見つかりません。画像を確認してください。")
            GoTo R100
        End If

        If s(4) <> "" And System.IO.File.Exists(s(4)) = True Then
            If FileLen(s(4)) = 0 Then
                StatusView("ERROR:ジャケット画像が無効です。画像を確認してください。")
                GoTo R100
            End If
        End If

        For AttachNo2 = 0 To UBound(s) - 6
            If Attachment(AttachNo2) <> "" And System.IO.File.Exists(Attachment(AttachNo2)) = False Then
                StatusView("ERROR:添付ファイルが見つかりません。 " & Attachment(AttachNo2))
                GoTo R100
            End If
            If Attachment(AttachNo2) <> "" And System.IO.File.Exists(Attachment(AttachNo2)) = True Then
                If FileLen(Attachment(AttachNo2)) = 0 Then
                    StatusView("ERROR:添付ファイルが無効です。 " & Attachment(AttachNo2))
                    GoTo R100
                End If
            End If
        Next

        ' Each drive involved (input, output and program folder) needs at least 1,400,000,000
        ' bytes free. Only the first two characters of the root are passed, so "C:\" becomes "C:".
        If FreeDisk(Strings.Left(System.IO.Path.GetPathRoot(s(0)), 2)) < 1400000000 Then
            StatusView("ERROR:HDD容量（入力側）が少なくなっています。容量を空けてください。")
            GoTo R100
        End If
        If FreeDisk(Strings.Left(System.IO.Path.GetPathRoot(s(1)), 2)) < 1400000000 Then
            StatusView("ERROR:HDD容量（出力側）が少なくなっています。容量を空けてください。")
            GoTo R100
        End If
        If FreeDisk(Strings.Left(System.IO.Path.GetPathRoot(Path), 2)) < 1400000000 Then
            StatusView("ERROR:HDD容量（プログラム側）が少なくなっています。容量を空けてください。")
            GoTo R100
        End If

        ' A ForceEnd click made while the previous item's last tool was running is first seen
        ' here, before the next item starts.
        If ForceEnd.Enabled = False Then
            GoTo R100
        End If


        Try
            Select Case InputFileExt
                Case ".cue"
                    Select Case OutputFileExt
                        Case ".cue"
                            '音声変換の始まり
                            'CUE to CUE
                            CueRewrite(s(0), s(1), s(2), s(3))

                            If ForceEnd.Enabled = False Then
                                GoTo R100
                            End If
                            SingleConv(s(2), s(3))

                        Case ".mka"
                            ''''''''''''''''''''''''''''''''''''''''''''
                            'MKA作成（CUE to MKA）
                            ''''''''''''''''''''''''''''''''''''''''''''

                            'MKA元CueSheetの待避
                            '元音声ファイル指定の可否
                            If My.Settings.OriginalCueAtt = True Then
                                ' With OriginalCueAtt set, a copy of the source sheet goes into
                                ' the spare last Attachment slot, so it is stored inside the MKA.
                                System.IO.File.Copy(s(0), Path & "OriginalCue.cue", True)
                                Attachment(UBound(s) - 6) = Path & "OriginalCue.cue"
                            End If

                            ' SingleConv writes the audio in the chosen internal format to s(3);
                            ' when the format is unchanged it just moves s(2) to s(3).
                            SingleConv(s(2), s(3))

                            If ForceEnd.Enabled = False Then
                                GoTo R100
                            End If

                            MKAMerge(s(0), s(1), s(3), s(4), Attachment, "")

                            ' Lossless check, run only for TTA internal audio with FileCheck on.
                            ' The new MKA is unpacked into FileCheck\ in the program folder and
                            ' its audio compared with s(3). On each mismatch the folder is deleted
                            ' and the MKA is built again with the next --timecode-scale value from
                            ' a fixed list. That gives six attempts in all, the first with no
                            ' scale; Label1 shows the attempt number up to the fifth.
                            If OutputFileExt4 = ".tta" Then
                                If My.Settings.FileCheck = True Then
                                    Dim OutputFileExt3 As String
                                    Label1.Text = "ファイルチェック中(1)"
                                    OutputFileExt3 = MKAExtract(s(1), Path & "FileCheck\")
                                    ' The extracted audio is named Output plus the extension
                                    ' MKAExtract returned; Compare renames both files temporarily
                                    ' while it checks them.
                                    If Compare(s(3), Path & "FileCheck\Output" & OutputFileExt3) = False Then
                                        System.IO.Directory.Delete(Path & "FileCheck\", True)

                                        Label1.Text = "ファイルチェック中(2)"
                                        If ForceEnd.Enabled = False Then
                                            GoTo R100
                                        End If
                                        MKAMerge(s(0), s(1), s(3), s(4), Attachment, "52340")
                                        OutputFileExt3 = MKAExtract(s(1), Path & "FileCheck\")
                                        If Compare(s(3), Path & "FileCheck\Output" & OutputFileExt3) = False Then
                                            System.IO.Directory.Delete(Path & "FileCheck\", True)

                                            Label1.Text = "ファイルチェック中(3)"
                                            If ForceEnd.Enabled = False Then
                                                GoTo R100
                                            End If
                                            MKAMerge(s(0), s(1), s(3), s(4), Attachment, "22674")
                                            OutputFileExt3 = MKAExtract(s(1), Path & "FileCheck\")
                                            If Compare(s(3), Path & "FileCheck\Output" & OutputFileExt3) = False Then
                                                System.IO.Directory.Delete(Path & "FileCheck\", True)

                                                Label1.Text = "ファイルチェック中(4)"
                                                If ForceEnd.Enabled = False Then
                                                    GoTo R100
                                                End If
                                                MKAMerge(s(0), s(1), s(3), s(4), Attachment, "52341")
                                                OutputFileExt3 = MKAExtract(s(1), Path & "FileCheck\")
                                                If Compare(s(3), Path & "FileCheck\Output" & OutputFileExt3) = False Then
                                                    System.IO.Directory.Delete(Path & "FileCheck\", True)

                                                    Label1.Text = "ファイルチェック中(5)"
                                                    If ForceEnd.Enabled = False Then
                                                        GoTo R100
                                                    End If
                                                    MKAMerge(s(0), s(1), s(3), s(4), Attachment, "52342")
                                                    OutputFileExt3 = MKAExtract(s(1), Path & "FileCheck\")
                                                    If Compare(s(3), Path & "FileCheck\Output" & OutputFileExt3) = False Then
                                                        System.IO.Directory.Delete(Path & "FileCheck\", True)

                                                        MKAMerge(s(0), s(1), s(3), s(4), Attachment, "22675")
                                                        OutputFileExt3 = MKAExtract(s(1), Path & "FileCheck\")
                                                        If Compare(s(3), Path & "FileCheck\Output" & OutputFileExt3) = False Then

                                                            System.IO.Directory.Delete(Path & "FileCheck\", True)
                                                            ' The error is logged after the sixth mismatch. The
                                                            ' same clean-up as the success path then runs before
                                                            ' R100, so the item stays at the top of the list.
                                                            StatusView("ERROR:ロスレス変換できませんでした。")
                                                            Label1.Text = ""

                                                            ' After the last mismatch the re-encoded internal
                                                            ' file is removed, or, when SingleConv only moved
                                                            ' s(2) there, renamed back. The MKA output itself
                                                            ' stays.
                                                            If InternalFileExt <> OutputFileExt4 Then
                                                                System.IO.File.Delete(s(3))
                                                            Else
                                                                Rename(s(3), s(2))
                                                            End If
                                                            If System.IO.File.Exists(Path & "OriginalCue.cue") = True Then
                                                                System.IO.File.Delete(Path & "OriginalCue.cue")
                                                            End If

                                                            System.IO.File.Delete(Path & "MKAChapter2")

                                                            GoTo R100
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Each MKAExtract call left MKAChapter2 in the program folder,
                                    ' and this route has no further use for it.
                                    If System.IO.Directory.Exists(Path & "FileCheck\") = True Then
                                        System.IO.Directory.Delete(Path & "FileCheck\", True)
                                    End If
                                    System.IO.File.Delete(Path & "MKAChapter2")
                                    Label1.Text = ""
                                End If
                            End If

                            ' s(3) is either a newly encoded file, which is deleted now that its
                            ' audio is inside the MKA, or s(2) itself moved by SingleConv's
                            ' rename, which is moved back so the source keeps its name.
                            If InternalFileExt <> OutputFileExt4 Then
                                'MKA復元指定ファイルの削除
                                System.IO.File.Delete(s(3))
                            Else
                                '内部指定ファイル名の復元
                                Rename(s(3), s(2))
                            End If

                            If System.IO.File.Exists(Path & "OriginalCue.cue") = True Then
                                System.IO.File.Delete(Path & "OriginalCue.cue")
                            End If

                        Case Else
                    End Select

                Case ".mka"
                    Select Case OutputFileExt
                        Case ".cue"
                            ''''''''''''''''''''''''''''''''''''''''''''
                            'MKAから分離（MKA to CUE）
                            ''''''''''''''''''''''''''''''''''''''''''''

                            If My.Settings.Makefolder = True Then
                                'ファイル名のフォルダを作成
                                OutputFolder = OutputFolder & System.IO.Path.GetFileNameWithoutExtension(s(0)) & "\"
                                ' With Makefolder set, everything goes into a subfolder named
                                ' after the MKA. Example: D:\out\Album.mka with output folder
                                ' D:\out\ uses D:\out\Album\.
                                System.IO.Directory.CreateDirectory(OutputFolder)
                            End If

                            If ForceEnd.Enabled = False Then
                                GoTo R100
                            End If

                            Dim InternalFileExt2 As String
                            ' The extracted Output.<ext> is converted to InternalFileName, the
                            ' file name from field 3, and then removed. When SingleConv2 only
                            ' renamed it, the file is already gone and the existence check skips
                            ' the delete.
                            InternalFileExt2 = MKAExtract(s(0), OutputFolder)
                            SingleConv2(OutputFolder & "Output" & InternalFileExt2, OutputFolder & InternalFileName)
                            If System.IO.File.Exists(OutputFolder & "Output" & InternalFileExt2) = True Then
                                System.IO.File.Delete(OutputFolder & "Output" & InternalFileExt2)
                            End If

                            If ForceEnd.Enabled = False Then
                                GoTo R100
                            End If

                            ' MKAChapter2 from MKAExtract becomes the output sheet, with its FILE
                            ' line pointing at the converted audio file.
                            CueRewrite(Path & "MKAChapter2", OutputFolder & OutputFileName, OutputFolder & "Output" & InternalFileExt2, OutputFolder & InternalFileName)

                            System.IO.File.Delete(Path & "MKAChapter2")

                        Case ".mka"
                            ''''''''''''''''''''''''''''''''''''''''''''
                            'MKA再構成（MKA to MKA）
                            ''''''''''''''''''''''''''''''''''''''''''''
                            Dim InternalFileExt2 As String

                            Dim AttachFile2() As String
                            Dim AttachFileNo2 As Integer

                            ' Everything is unpacked into a ReEnc\ subfolder of the output folder,
                            ' which is deleted with its contents once the new MKA is built.
                            InternalFileExt2 = MKAExtract(s(0), OutputFolder & "ReEnc\")
                            SingleConv2(OutputFolder & "ReEnc\" & "Output" & InternalFileExt2, OutputFolder & "ReEnc\" & InternalFileName)
                            If System.IO.File.Exists(OutputFolder & "ReEnc\" & "Output" & InternalFileExt2) = True Then
                                System.IO.File.Delete(OutputFolder & "ReEnc\" & "Output" & InternalFileExt2)
                            End If

                            If ForceEnd.Enabled = False Then
                                GoTo R100
                            End If

                            CueRewrite(Path & "MKAChapter2", OutputFolder & "ReEnc\" & Replace(OutputFileName, ".mka", ".cue"), OutputFolder & "ReEnc\" & "Output" & InternalFileExt2, OutputFolder & "ReEnc\" & InternalFileName)

                            System.IO.File.Delete(Path & "MKAChapter2")

                            AttachFileNo2 = 0
                            ReDim AttachFile2(1000)

                            ' Every other file left in ReEnc\ is attached again; only the rebuilt
                            ' sheet and the converted audio are left out. AttachFile2 holds up to
                            ' 1001 entries, and its unused entries stay empty, which MKAMerge
                            ' skips.
                            For Each AttachFile In System.IO.Directory.GetFiles(OutputFolder & "ReEnc\")

                                If OutputFolder & "ReEnc\" & Replace(OutputFileName, ".mka", ".cue") <> OutputFolder & "ReEnc\" & System.IO.Path.GetFileName(AttachFile) And OutputFolder & "ReEnc\" & InternalFileName <> OutputFolder & "ReEnc\" & System.IO.Path.GetFileName(AttachFile) Then
                                    AttachFile2(AttachFileNo2) = OutputFolder & "ReEnc\" & System.IO.Path.GetFileName(AttachFile)

                                    AttachFileNo2 = AttachFileNo2 + 1
                                End If
                            Next

                            If ForceEnd.Enabled = False Then
                                GoTo R100
                            End If

                            ' With Cue2FileName set, the MKA is named by Mod_CueRead.Cue2Output
                            ' from the rebuilt sheet, plus .mka; otherwise the name from the list
                            ' item is used. No jacket argument is passed, so a picture stored
                            ' earlier returns only as one of the attachments.
                            If My.Settings.Cue2FileName = True Then
                                Dim CueOutputName As String
                                CueOutputName = Mod_CueRead.Cue2Output(OutputFolder & "ReEnc\" & Replace(OutputFileName, ".mka", ".cue"))
                                MKAMerge(OutputFolder & "ReEnc\" & Replace(OutputFileName, ".mka", ".cue"), OutputFolder & CueOutputName & ".mka", OutputFolder & "ReEnc\" & InternalFileName, "", AttachFile2, "")
                            Else
                                MKAMerge(OutputFolder & "ReEnc\" & Replace(OutputFileName, ".mka", ".cue"), OutputFolder & OutputFileName, OutputFolder & "ReEnc\" & InternalFileName, "", AttachFile2, "")
                            End If

                            System.IO.Directory.Delete(OutputFolder & "ReEnc\", True)

                        Case Else
                    End Select

                Case Else
                    ''''''''''''''''''''''''''''''''''''''''''''''
                    ''単一音声変換
                    ''''''''''''''''''''''''''''''''''''''''''''''

                    If ForceEnd.Enabled = False Then
                        GoTo R100
                    End If
                    ' Plain audio to audio: SingleConv picks the route from the two extensions. A
                    ' pair it does not handle produces no output, which the existence check
                    ' further down reports as an error.
                    SingleConv(s(0), s(1))

            End Select
        Catch ex As Exception
            ' --- プログラム中断
            StatusView("ERROR:不明なエラーが発生しました。")
            ' Any exception from the conversion steps ends the run here, leaving temporary files
            ' and the list item as they are.
            GoTo R100
        End Try


        Try
            ' Source files are deleted only when OriginalFileDelete is set, the item got this far
            ' without error, and input and output paths differ. The CUE's audio file, the jacket
            ' and every attachment are removed as well.
            If My.Settings.OriginalFileDelete = True Then
                If s(0) <> s(1) Then
                    ' --- 正常終了のみ元ファイルの削除
                    If System.IO.File.Exists(s(0)) = True Then
                        System.IO.File.Delete(s(0))
                    End If

                    If System.IO.File.Exists(s(2)) = True Then
                        System.IO.File.Delete(s(2))
                    End If

                    If System.IO.File.Exists(s(4)) = True Then
                        System.IO.File.Delete(s(4))
                    End If

                    For AttachNo = 0 To UBound(s) - 6
                        If System.IO.File.Exists(Attachment(AttachNo)) = True Then
                            System.IO.File.Delete(Attachment(AttachNo))
                        End If
                    Next

                End If
            End If
        Catch ex As Exception
            StatusView("ERROR:元ファイルを削除できませんでした。手動で削除して下さい。")
            GoTo R100
        End Try

        ' log.txt holds only the last tool's output and is removed after each finished item.
        If System.IO.File.Exists(Path & "log.txt") = True Then
            System.IO.File.Delete(Path & "log.txt")
        End If


        ' MKA input is exempt because its results are written under other names (the Makefolder
        ' subfolder, the Cue2Output name or the ReEnc rebuild), so s(1) itself need not exist.
        If InputFileExt <> ".mka" Then
            If System.IO.File.Exists(s(1)) = False Then
                'ファイル存在していない場合
                StatusView("ERROR:不明なエラーが発生しました。")
                GoTo R100
            End If
        End If

        StatusView("変換完了　変換時間 " & TextBox1.Text & " 秒")

        ' The finished item is removed; the next one, now at index 0, is processed from R000.
        ConvList.Items.RemoveAt(0)
        If ConvList.Items.Count <> 0 Then
            GoTo R000
        Else
            StatusView("全ファイル変換が完了しました。")
        End If

' Common exit for success, failure, cancel and ForceEnd; it restores the window title, the list
' drawing and every disabled control.
R100:
        If My.Settings.Beep = True Then
            Beep()
        End If

        Me.Text = "MKA変換機"
        ConvList.DrawMode = DrawMode.Normal

        ' ForceEnd still enabled means the run ended by itself. Disabled means it was clicked, and
        ' it is re-enabled below for the next run.
        If ForceEnd.Enabled = True Then
            'ボタン表示
        Else
            StatusView("強制中断しました")
        End If

        ForceEnd.Visible = False
        ForceEnd.Enabled = True
        Btn_Convert.Enabled = True
        Btn_Settings.Enabled = True
        Btn_Exit.Enabled = True
        Btn_FileOpen.Enabled = True
        Btn_Edit.Enabled = True
        Btn_ListDel.Enabled = True
        Btn_ListClear.Enabled = True
        ConvList.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns True when GetFileCRC16 gives the same value for both files. For the call, each file
    ''' is renamed to a fixed name (CompareFile1, CompareFile2) in its own folder and renamed back
    ''' afterwards. Neither folder may already hold a file with that fixed name, or the rename
    ''' fails.
    ''' </summary>
    Private Function Compare(ByVal File1 As String, ByVal File2 As String) As Boolean
        Dim FilePath1 As String
        Dim FilePath2 As String
        FilePath1 = System.IO.Path.GetDirectoryName(File1)
        If Strings.Right(FilePath1, 1) <> "\" Then
            FilePath1 = FilePath1 & "\"
        End If

        FilePath2 = System.IO.Path.GetDirectoryName(File2)
        If Strings.Right(FilePath2, 1) <> "\" Then
            FilePath2 = FilePath2 & "\"
        End If

        StatusView("ファイル比較中・・・")
        Rename(File1, FilePath1 & "CompareFile1")
        Rename(File2, FilePath2 & "CompareFile2")
        If GetFileCRC16(FilePath1 & "CompareFile1") = GetFileCRC16(FilePath2 & "CompareFile2") Then
            Compare = True
        Else
            Compare = False
        End If
        Rename(FilePath1 & "CompareFile1", File1)
        Rename(FilePath2 & "CompareFile2", File2)
    End Function

    ''' <summary>
    ''' FreeSpace of a Win32_LogicalDisk instance is in bytes. Drive must be a device ID like "C:";
    ''' any other, such as the "\\" of a network share, cannot be asked, and its space is not checked.
    ''' </summary>
    Private Function FreeDisk(ByVal Drive As String) As Double

        'WindowsのWMIを使う
        Dim MyQuery As ManagementObject
        Try
            MyQuery = New ManagementObject("Win32_LogicalDisk=""" + Drive + """")
            ' The WMI property value is converted through its string form to a 64-bit integer; any
            ' failure in the lookup or conversion goes to the Catch branch.
            FreeDisk = System.Convert.ToInt64(MyQuery.Properties("FreeSpace").Value.ToString())
        Catch ex As Exception
            FreeDisk = Double.MaxValue
        End Try

    End Function

    ''' <summary>
    ''' Each chosen file gets its own settings dialog through FileOpen. The filter index is saved
    ''' even when the dialog is cancelled.
    ''' </summary>
    Private Sub Btn_FileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_FileOpen.Click
        Dim ofd As OpenFileDialog = New OpenFileDialog

        With ofd
            .Title = "ファイルを開く"
            .Filter = "CUEシート(*.cue)|*.cue|MKAファイル(*.mka)|*.mka|音声ファイル(*.wav,*.tta,*.ape,*.flac,*.wv,*.tak)|*.wav;*.tta;*.ape;*.flac;*.wv;*.tak"
            .FilterIndex = My.Settings.FilterIndexNo
            .InitialDirectory = My.Settings.PrevFileOpen
            .Multiselect = True
        End With

        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim strFile As String
            Dim strFiles() As String = ofd.FileNames
            For Each strFile In strFiles
                FileOpen(strFile)
            Next
        End If

        My.Settings.FilterIndexNo = ofd.FilterIndex

    End Sub

    ''' <summary>
    ''' Shows the conversion-settings dialog for one file and, on OK, appends a list item built from
    ''' its fields. The key is the output file name shown in the list, and the value holds the
    ''' "|"-separated fields read by Btn_Convert_Click. PrevFileOpen is updated whether or not OK
    ''' was pressed.
    ''' </summary>
    Private Sub FileOpen(ByVal nFileName As String)
        Dim FConvSetting As New Form_ConvSetting
        Dim InputFileExt As String
        Dim OutputFile As String
        Dim OutputFileName As String
        Dim OutputExt As String
        Dim OutputFileExt As String
        Dim OutputFileName2 As String
        Dim AttachAllTemp As String
        Dim AttachAllNo As Integer

        If FConvSetting.ShowDialog(Me, nFileName) = DialogResult.OK Then


            InputFileExt = LCase(System.IO.Path.GetExtension(FConvSetting.Input.Text))
            ' The container extension comes from the first four characters of the selected output
            ' item with spaces removed; characters from 6 on give the internal format used for %F
            ' and OutputFileExt.
            OutputExt = "." & Replace(Strings.Left(FConvSetting.OutputConv.SelectedItem, 4), " ", "")
            ' The input extension is replaced case-insensitively by "(%F)" plus the new extension,
            ' and the marker is then removed unless Cue2 naming replaces the whole name. Example:
            ' song.WAV with output folder D:\out\ and ".flac" gives D:\out\song(%F).flac, then
            ' D:\out\song.flac.
            OutputFile = FConvSetting.OutputFolder.Text & Replace(System.IO.Path.GetFileName(FConvSetting.Input.Text), InputFileExt, "(%F)" & OutputExt, 1, -1, CompareMethod.Text)

            'CUE変換時のファイル名
            Select Case InputFileExt
                Case ".cue"
                    If My.Settings.Cue2FileName = True Then
                        'Cue2ファイル名
                        OutputFile = My.Settings.Cue2FileNameFormat
                        ' Cue2 naming replaces %A, %T and %F in the format with artist, title and
                        ' internal format. Then \ / : * ? < > | are swapped for their full-width
                        ' forms, so the result stays a single name inside the output folder.
                        OutputFile = Replace(OutputFile, "%A", FConvSetting.Artist.Text)
                        OutputFile = Replace(OutputFile, "%T", FConvSetting.Title.Text)
                        OutputFile = Replace(OutputFile, "%F", Replace(Mid(FConvSetting.OutputConv.SelectedItem, 6, 9), " ", ""))


                        OutputFile = Replace(OutputFile, "\", "￥")
                        OutputFile = Replace(OutputFile, "/", "／")
                        OutputFile = Replace(OutputFile, ":", "：")
                        OutputFile = Replace(OutputFile, "*", "＊")
                        OutputFile = Replace(OutputFile, "?", "？")
                        OutputFile = Replace(OutputFile, "<", "＜")
                        OutputFile = Replace(OutputFile, ">", "＞")
                        OutputFile = Replace(OutputFile, "|", "｜")
                        OutputFile = FConvSetting.OutputFolder.Text & OutputFile & OutputExt

                    Else
                        'Cue2バージョン
                        OutputFile = Replace(OutputFile, "(%F)", "")
                    End If
                Case Else
                    OutputFile = Replace(OutputFile, "(%F)", "")
            End Select

            OutputFileName = System.IO.Path.GetFileNameWithoutExtension(OutputFile)
            OutputFileExt = "." & Replace(Mid(FConvSetting.OutputConv.SelectedItem, 6, 4), " ", "")

            ' Field 3 is the converted internal audio file: the output folder, the output base
            ' name and the internal format's extension, e.g. D:\out\Album.tta beside
            ' D:\out\Album.mka for TTA.
            OutputFileName2 = FConvSetting.OutputFolder.Text & OutputFileName & OutputFileExt


            AttachAllTemp = ""
            ' Attachment paths are joined with "|" and the trailing separator is cut off. With
            ' none, the last field is empty but still present, so every value has at least eight
            ' fields.
            If FConvSetting.Att_List.Items.Count <> 0 Then
                For AttachAllNo = 0 To FConvSetting.Att_List.Items.Count - 1
                    AttachAllTemp = AttachAllTemp & FConvSetting.Att_List.Items(AttachAllNo) & "|"
                Next
                AttachAllTemp = Strings.Left(AttachAllTemp, Len(AttachAllTemp) - 1)
            End If


            ConvList.Items.Add(New DictionaryEntry(System.IO.Path.GetFileName(OutputFile), FConvSetting.Input.Text & "|" & OutputFile & "|" & FConvSetting.InternalFile.Text & "|" & OutputFileName2 & "|" & FConvSetting.JacketFile.Text & "|" & FConvSetting.Title.Text & "|" & FConvSetting.Artist.Text & "|" & AttachAllTemp))


        End If
        My.Settings.PrevFileOpen = nFileName
    End Sub


    Private Sub Form_Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' While a run is going (ForceEnd visible), closing is refused unless the Exit button has
        ' set CloseFalse.
        If CloseFalse <> True Then
            If ForceEnd.Visible = True Then
                MsgBox("処理中です。終了できません。")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Mutexクラスの作成（プロセス名を使う）
        mt = New Threading.Mutex(False, Process.GetCurrentProcess.ProcessName)
        ' Mutexの所有権を要求する
        If mt.WaitOne(0, False) = False Then
            'すでに起動していると判断する 
            MsgBox("MKA変換機はすでに起動しています。")
            ' WaitOne(0) returned at once with False, so another running copy with the same
            ' process name owns the mutex, and this window closes.
            mt.Close()
            Close()
        End If

        ' Path gets a trailing backslash because every other method appends file and folder names
        ' to it directly.
        Path = Application.StartupPath
        If Strings.Right(Path, 1) <> "\" Then
            Path = Path & "\"
        End If

        ' The system log starts empty at each launch; a failure to delete it is ignored.
        Try
            'システムログ削除
            System.IO.File.Delete(Path & "MKAConvSystem.log")
        Catch ex As Exception

        End Try
        Me.Text = "MKA変換機"
        ' List items are DictionaryEntry values, so the list shows each Key, the output file name.
        ConvList.DisplayMember = "Key"
        ConvList.ValueMember = "Value"
    End Sub

    Private Sub ConvList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ConvList.MouseDoubleClick
        ' A double click opens the same edit dialog as the Edit button for the selected item.
        Btn_Edit_Click(sender, e)
    End Sub

    Private Sub Btn_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Settings.Click
        Dim FSetting As New Form_Setting
        FSetting.ShowDialog(Me)
    End Sub

    Private Sub Btn_Version_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Version.Click
        Dim FVersion As New Form_Version
        FVersion.ShowDialog(Me)
    End Sub

    Private Sub Btn_ListClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ListClear.Click
        ConvList.Items.Clear()
    End Sub

    Private Sub Btn_ListDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ListDel.Click
        Dim n As Integer

        ' The list is walked from its end, so a removal moves no item that is still to be checked;
        ' Mono's ListBox does not shift the selection of the items after a removed one.
        For n = ConvList.Items.Count - 1 To 0 Step -1
            If ConvList.GetSelected(n) = True Then
                ConvList.Items.RemoveAt(n)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Reopens the settings dialog for the selected item, passing "editmode|" plus its packed
    ''' value. On OK, the item is replaced in place with fields rebuilt the same way FileOpen builds
    ''' them. With nothing selected the value is empty and nothing happens.
    ''' </summary>
    Private Sub Btn_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Edit.Click
        Dim ConvListTmp As DictionaryEntry
        ConvListTmp = ConvList.SelectedItem
        Dim ConvIndex As Integer
        ConvIndex = ConvList.SelectedIndex

        If ConvListTmp.Value <> "" Then
            Dim FConvSetting As New Form_ConvSetting
            Dim InputFileExt As String
            Dim OutputFile As String
            Dim OutputFileName As String
            Dim OutputExt As String
            Dim OutputFileExt As String
            Dim OutputFileName2 As String
            Dim AttachAllTemp As String
            Dim AttachAllNo As Integer

            If FConvSetting.ShowDialog(Me, "editmode|" & ConvListTmp.Value) = DialogResult.OK Then


                InputFileExt = LCase(System.IO.Path.GetExtension(FConvSetting.Input.Text))
                OutputExt = "." & Replace(Strings.Left(FConvSetting.OutputConv.SelectedItem, 4), " ", "")
                OutputFile = FConvSetting.OutputFolder.Text & Replace(System.IO.Path.GetFileName(FConvSetting.Input.Text), InputFileExt, "(%F)" & OutputExt, 1, -1, CompareMethod.Text)
                'CUE変換時のファイル名
                Select Case InputFileExt
                    Case ".cue"
                        If My.Settings.Cue2FileName = True Then
                            'Cue2ファイル名
                            OutputFile = My.Settings.Cue2FileNameFormat
                            OutputFile = Replace(OutputFile, "%A", FConvSetting.Artist.Text)
                            OutputFile = Replace(OutputFile, "%T", FConvSetting.Title.Text)
                            OutputFile = Replace(OutputFile, "%F", Replace(Mid(FConvSetting.OutputConv.SelectedItem, 6, 9), " ", ""))


                            OutputFile = Replace(OutputFile, "\", "￥")
                            OutputFile = Replace(OutputFile, "/", "／")
                            OutputFile = Replace(OutputFile, ":", "：")
                            OutputFile = Replace(OutputFile, "*", "＊")
                            OutputFile = Replace(OutputFile, "?", "？")
                            OutputFile = Replace(OutputFile, "<", "＜")
                            OutputFile = Replace(OutputFile, ">", "＞")
                            OutputFile = Replace(OutputFile, "|", "｜")
                            OutputFile = FConvSetting.OutputFolder.Text & OutputFile & OutputExt

                        Else
                            'Cue2バージョン
                            OutputFile = Replace(OutputFile, "(%F)", "")
                        End If
                    Case Else
                        OutputFile = Replace(OutputFile, "(%F)", "")
                End Select

                OutputFileName = System.IO.Path.GetFileNameWithoutExtension(OutputFile)
                OutputFileExt = "." & Replace(Mid(FConvSetting.OutputConv.SelectedItem, 6, 4), " ", "")

                OutputFileName2 = FConvSetting.OutputFolder.Text & OutputFileName & OutputFileExt

                AttachAllTemp = ""
                If FConvSetting.Att_List.Items.Count <> 0 Then
                    For AttachAllNo = 0 To FConvSetting.Att_List.Items.Count - 1
                        AttachAllTemp = AttachAllTemp & FConvSetting.Att_List.Items(AttachAllNo) & "|"
                    Next
                    AttachAllTemp = Strings.Left(AttachAllTemp, Len(AttachAllTemp) - 1)
                End If

                ConvList.Items(ConvIndex) = New DictionaryEntry(System.IO.Path.GetFileName(OutputFile), FConvSetting.Input.Text & "|" & OutputFile & "|" & FConvSetting.InternalFile.Text & "|" & OutputFileName2 & "|" & FConvSetting.JacketFile.Text & "|" & FConvSetting.Title.Text & "|" & FConvSetting.Artist.Text & "|" & AttachAllTemp)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Only flags the request: Btn_Convert_Click sees the disabled button at its next check, jumps
    ''' to R100 and re-enables it there.
    ''' </summary>
    Private Sub ForceEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForceEnd.Click
        ForceEnd.Enabled = False
        StatusView("強制中断しています・・・")
    End Sub


    ''' <summary>
    ''' The timer fires once per drop. It stops itself, opens every filled slot in index order, and
    ''' clears all 1001 slots for the next drop.
    ''' </summary>
    Private Sub DDTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDTimer.Tick
        Dim n As Integer
        DDTimer.Enabled = False
        For n = 0 To 1000
            If DDCue(n) <> "" Then
                FileOpen(DDCue(n))
            End If
            DDCue(n) = ""
        Next
    End Sub

    ''' <summary>
    ''' Owner drawing is on only during a run. The first item, the one in progress, gets a
    ''' light-blue background unless it is selected, and each item's Key is drawn as its text.
    ''' </summary>
    Private Sub ConvList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ConvList.DrawItem
        Dim m As DictionaryEntry
        m = CType(ConvList.Items(e.Index), DictionaryEntry)

        e.DrawBackground()
        If (e.State And DrawItemState.Selected) <> DrawItemState.Selected Then
            If e.Index = 0 Then
                e.Graphics.FillRectangle(Brushes.LightBlue, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            End If
        End If
        e.Graphics.DrawString(m.Key, e.Font, New SolidBrush(e.ForeColor), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
        e.DrawFocusRectangle()
    End Sub

End Class
