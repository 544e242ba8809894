''' <summary>
''' Dialog for editing the application's persisted options and installing foobar2000 playback
''' components. On load it fills the four compression-level combo boxes, then copies each
''' My.Settings value into its control. The save button writes every control back to My.Settings and
''' calls Save; the cancel button closes without saving. The install button copies DLLs from the
''' application's bin\FB2K folder into the foobar2000 directory read from the registry, using the
''' Path field that Load sets.
''' </summary>
Public Class Form_Setting

    ''' <summary>
    ''' Application folder with a trailing backslash; it is set only in Form_Setting_Load, so
    ''' Button1_Click relies on Load having run first.
    ''' </summary>
    Dim Path As String

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Every option is copied back before Save, so a value left unchanged is rewritten as it
        ' was.
        My.Settings.OriginalFileDelete = OriginalFileDel.Checked
        My.Settings.Cue2FileName = Cue2FileName.Checked
        My.Settings.Cue2FileNameFormat = Cue2FileNameFormat.Text
        My.Settings.Beep = Beep.Checked
        My.Settings.OutputOrg = Output_Org.Checked
        My.Settings.OriginalCueAtt = OriginalCueAtt.Checked
        My.Settings.FileCheck = FileCheck.Checked
        My.Settings.Makefolder = MakeFolder.Checked
        My.Settings.JackAttOrg = Jack_Att_Org.Checked
        ' The combo text is stored as shown, including the label in parentheses, for example
        ' "-5(normal)".
        My.Settings.FLACComLv = FLACComLv.Text
        My.Settings.APEComLv = APEComLv.Text
        My.Settings.WVComLv = WVComLv.Text
        My.Settings.TAKComLv = TakComLv.Text

        My.Settings.Save()
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Close()
    End Sub

    Private Sub Form_Setting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The choice lists are built in code on every Load, before the saved text is assigned
        ' below.
        With FLACComLv
            .Items.Add("-0(fast)")
            .Items.Add("-1")
            .Items.Add("-2")
            .Items.Add("-3")
            .Items.Add("-4")
            .Items.Add("-5(normal)")
            .Items.Add("-6")
            .Items.Add("-7")
            .Items.Add("-8(best)")
        End With
        With APEComLv
            .Items.Add("-c1000(fast)")
            .Items.Add("-c2000(normal)")
            .Items.Add("-c3000(high)")
            .Items.Add("-c4000(extra high)")
            .Items.Add("-c5000(insane)")
        End With
        With WVComLv
            .Items.Add("-x1(normal)")
            .Items.Add("-x2")
            .Items.Add("-x3")
            .Items.Add("-x4")
            .Items.Add("-x5")
            .Items.Add("-x6")
        End With
        With TakComLv
            .Items.Add("-p0(Turbo)")
            .Items.Add("-p1(Fast)")
            .Items.Add("-p2(Normal)")
            .Items.Add("-p3(High)")
            .Items.Add("-p4(Extra)")
        End With

        Path = Application.StartupPath '実行ファイルのパスを取得
        ' Guarantees the separator so later concatenations such as Path & "bin\FB2K\..." form
        ' valid paths; "C:\App" becomes "C:\App\", while "C:\App\" is left as is.
        If (Microsoft.VisualBasic.Strings.Right(Path, 1) <> "\") Then Path = Path & "\"

        '初期化
        OriginalFileDel.Checked = My.Settings.OriginalFileDelete
        Cue2FileName.Checked = My.Settings.Cue2FileName
        Cue2FileNameFormat.Text = My.Settings.Cue2FileNameFormat
        Beep.Checked = My.Settings.Beep
        Output_Org.Checked = My.Settings.OutputOrg
        OriginalCueAtt.Checked = My.Settings.OriginalCueAtt
        FileCheck.Checked = My.Settings.FileCheck
        MakeFolder.Checked = My.Settings.Makefolder
        Jack_Att_Org.Checked = My.Settings.JackAttOrg
        FLACComLv.Text = My.Settings.FLACComLv
        APEComLv.Text = My.Settings.APEComLv
        WVComLv.Text = My.Settings.WVComLv
        TakComLv.Text = My.Settings.TAKComLv

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'foobar
        Dim foobar As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\foobar2000", "InstallDir", Nothing)

        ' In VB, Nothing = "" is True, so a missing key and an empty value both stop here.
        If foobar = "" Then
            MsgBox("foobar2000がインストールされていません。foobar2000をインストールして下さい。")
            Return
        End If

        ' Each copy overwrites an existing file. If one copy fails, the DLLs already copied
        ' remain, and the catch shows a single message.
        Try
            ' Matroska
            IO.File.Copy(Path & "bin\FB2K\foo_input_matroska.dll", foobar & "\components\foo_input_matroska_.dll", True)
            ' lwTTA
            IO.File.Copy(Path & "bin\FB2K\foo_input_tta.dll", foobar & "\components\foo_input_tta.dll", True)
            ' WavPack
            IO.File.Copy(Path & "bin\FB2K\foo_packet_decoder_wavpack.dll", foobar & "\components\foo_packet_decoder_wavpack.dll", True)
            ' TAK
            IO.File.Copy(Path & "bin\FB2K\foo_input_tak.dll", foobar & "\components\foo_input_tak.dll", True)
            ' The TAK decoder library goes to the foobar2000 root folder, not to components.
            IO.File.Copy(Path & "bin\FB2K\tak_deco_lib.dll", foobar & "\tak_deco_lib.dll", True)

            MsgBox("foobar2000のMatroska再生コンポーネントをインストールしました。")
        Catch ex As Exception
            MsgBox("foobar2000のMatroska再生コンポーネントのインストールに失敗しました。" & vbCrLf & _
                   "foobar2000が起動中の場合は終了させてください。")
        End Try

    End Sub

End Class
