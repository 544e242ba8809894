Module Mod_CueRead

    ''' <summary>
    ''' Builds the output name that FileOpen gives a cue input when Cue2FileName is on, from the
    ''' sheet's first TITLE, PERFORMER and FILE lines. No folder and no extension are added.
    ''' </summary>
    Public Function Cue2Output(ByVal Input As String) As String
        Dim sr As System.IO.StreamReader
        Dim line As String
        Dim CueFile As String = ""
        Dim CueTitle As String = ""
        Dim CuePerformer As String = ""
        Dim Output As String
        Dim Value As String
        Dim CurrentPos As Integer
        Dim PrevPos As Integer

        sr = New System.IO.StreamReader(Input, System.Text.Encoding.Default)

        Do Until sr.EndOfStream
            line = sr.ReadLine
            ' The value is the text between the line's first two double quotes, as in ReadCue.
            If InStr(line, "FILE """) <> 0 Or InStr(line, "TITLE """) <> 0 Or InStr(line, "PERFORMER """) <> 0 Then
                PrevPos = InStr(line, """") + 1
                CurrentPos = InStr(PrevPos, line, """")
                Value = Mid(line, PrevPos, CurrentPos - PrevPos)
                If InStr(line, "CDTEXTFILE """) = 0 And InStr(line, "FILE """) <> 0 And CueFile = "" Then
                    CueFile = Value
                End If
                If InStr(line, "TITLE """) <> 0 And CueTitle = "" Then
                    CueTitle = Value
                End If
                If InStr(line, "PERFORMER """) <> 0 And CuePerformer = "" Then
                    CuePerformer = Value
                End If
            End If
        Loop

        sr.Close()

        If CueTitle = "" Then
            CueTitle = "Unknown Title"
        End If

        If CuePerformer = "" Then
            CuePerformer = "Unknown Artist"
        End If

        Output = My.Settings.Cue2FileNameFormat
        Output = Replace(Output, "%A", CuePerformer)
        Output = Replace(Output, "%T", CueTitle)
        Output = Replace(Output, "%F", Replace(LCase(System.IO.Path.GetExtension(CueFile)), ".", "") & "+cue")

        Output = Replace(Output, "\", "￥")
        Output = Replace(Output, "/", "／")
        Output = Replace(Output, ":", "：")
        Output = Replace(Output, "*", "＊")
        Output = Replace(Output, "?", "？")
        Output = Replace(Output, "<", "＜")
        Output = Replace(Output, ">", "＞")
        Output = Replace(Output, "|", "｜")

        Return Output
    End Function

End Module
