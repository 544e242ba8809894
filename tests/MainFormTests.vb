Imports MKAConv
Imports Microsoft.Win32

''' <summary>
''' Exercises Form_Main and its small dialogs through clicks. The tests cover startup, deleting and
''' clearing the list, the convert button's early stops, the foobar2000 component install, closing,
''' and the version and settings dialogs.
''' </summary>
Public Class MainFormTests
    Inherits ProgramTest

    ''' <summary>
    ''' Builds a queue entry in the layout the settings dialog produces: the Key is the output's
    ''' file name and the Value has eight "|"-separated fields. Worked: Entry("/in/a.wav",
    ''' "/out/a.tta") gives Key a.tta and Value /in/a.wav|/out/a.tta||/out/a.tta||Title|Artist|.
    ''' </summary>
    Private Shared Function Entry(ByVal input As String, ByVal output As String) As DictionaryEntry
        Return New DictionaryEntry(Path.GetFileName(output), input & "|" & output & "||" & output & "||Title|Artist|")
    End Function

    <Fact>
    Public Sub Start_OpensMainFormWithTitleIconAndEmptyList_AndClearsTheOldLog()
        Ui.Run(Sub()
                   ' An old log is written first, so its absence after startup shows that startup
                   ' removes it.
                   Dim log As String = Path.Combine(Application.StartupPath, "MKAConvSystem.log")
                   IO.File.WriteAllText(log, "old")
                   Dim cwd As String = Environment.CurrentDirectory
                   ' The working directory is switched to the test folder and restored in Finally,
                   ' so later tests see the original one.
                   Environment.CurrentDirectory = Folder
                   Dim app As New MKAConv.My.MyApplication
                   ' OnCreateMainForm and the MainForm getter are protected members of the
                   ' application base, so they are reached through Ui.CallHidden. This builds the
                   ' form the way application startup does.
                   Ui.CallHidden(app, "OnCreateMainForm")
                   Dim main = DirectCast(Ui.CallHidden(app, "get_MainForm"), Form_Main)
                   Try
                       main.Show()
                       Assert.Equal("MKA変換機", main.Text)
                       Assert.NotNull(main.Icon)
                       Assert.Equal(0, main.ConvList.Items.Count)
                       Assert.False(IO.File.Exists(log))
                   Finally
                       Environment.CurrentDirectory = cwd
                       ' The form is disposed in Finally because it is not created in a Using
                       ' block.
                       main.Dispose()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub Delete_RemovesOnlyTheSelectedEntries()
        Ui.Run(Sub()
                   Using main As New Form_Main
                       main.Show()
                       For Each name In {"a", "b", "c", "d"}
                           main.ConvList.Items.Add(Entry("/in/" & name & ".wav", "/out/" & name & ".tta"))
                       Next
                       ' Worked: selecting indexes 0, 1 and 3 of a, b, c, d leaves only c, so a
                       ' non-contiguous selection removes exactly the selected entries.
                       main.ConvList.SetSelected(0, True)
                       main.ConvList.SetSelected(1, True)
                       main.ConvList.SetSelected(3, True)
                       main.Btn_ListDel.PerformClick()
                       Assert.Equal({"c.tta"}, main.ConvList.Items.Cast(Of DictionaryEntry)().Select(Function(m) CStr(m.Key)).ToArray())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearList_EmptiesTheQueue()
        Ui.Run(Sub()
                   Using main As New Form_Main
                       main.Show()
                       main.ConvList.Items.Add(Entry("/in/a.wav", "/out/a.tta"))
                       main.ConvList.Items.Add(Entry("/in/b.wav", "/out/b.tta"))
                       main.Btn_ListClear.PerformClick()
                       Assert.Equal(0, main.ConvList.Items.Count)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Convert_OnEmptyList_ReportsIt()
        Ui.Run(Sub()
                   Using main As New Form_Main
                       main.Show()
                       ' With nothing queued, the convert click stops at once with a status error
                       ' and leaves Btn_Convert enabled.
                       main.Btn_Convert.PerformClick()
                       Assert.Equal("ERROR:変換リストが空です。ファイルを開いてください。", main.Status.Text)
                       Assert.True(main.Btn_Convert.Enabled)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Convert_WithoutTheToolFiles_StopsAtTheCheckAndKeepsTheEntry()
        Ui.Run(Sub()
                   Dim input As String = Ui.WriteFile(Folder, "a.wav", "RIFF")
                   Using main As New Form_Main
                       main.Show()
                       ' The entry points at a real input file, so the run reaches the tool check,
                       ' and the check for the Matroska executables is the one that stops it.
                       main.ConvList.Items.Add(Entry(input, Folder & "\a.tta"))
                       main.Btn_Convert.PerformClick()
                       Assert.Equal("ERROR:Matroska実行ファイルが見つかりません。フォルダ構成を確認してください。", main.Status.Text)
                       ' The stopped run leaves the entry queued, ForceEnd hidden, the controls
                       ' enabled and the window title unchanged.
                       Assert.Equal(1, main.ConvList.Items.Count)
                       Assert.False(main.ForceEnd.Visible)
                       Assert.True(main.Btn_Convert.Enabled And main.Btn_FileOpen.Enabled And main.Btn_Exit.Enabled And main.ConvList.Enabled)
                       Assert.Equal("MKA変換機", main.Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Convert_CueToMkaPastTheChecks_GivesTheSourceAudioItsNameBack()
        Ui.Run(Sub()
                   Dim tools As String = Path.Combine(Application.StartupPath, "bin")
                   ' Split with no delimiter splits on spaces, giving nine tool paths in six
                   ' folders under the startup bin folder.
                   Dim toolFiles = Split("MKVToolnix/mkvmerge.exe MKVToolnix/mkvinfo.exe MKVToolnix/mkvextract.exe WV/wvunpack.exe WV/wavpack.exe FLAC/flac.exe MAC/MAC.exe TTA/ttaenc.exe TAK/Takc.exe")
                   Dim comSpec As String = Environment.GetEnvironmentVariable("ComSpec")
                   Dim audio As String = Ui.WriteFile(Folder, "x.FLAC", "audio")
                   Dim sheet As String = Cue("album.cue", "FILE ""x.FLAC"" WAVE", "  TRACK 01 AUDIO")
                   ' Empty files at each tool path get past the existence check that stops the
                   ' previous test.
                   For Each tool In toolFiles
                       Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(tools, tool)))
                       Ui.WriteFile(tools, tool, "")
                   Next
                   ' Each tool step starts and ends at once; the free space cannot be read under Mono.
                   Environment.SetEnvironmentVariable("ComSpec", "/bin/true")
                   Try
                       Using main As New Form_Main
                           main.Show()
                           Assert.True(Ui.Dialog(Of Form_ConvSetting)(Sub(d) d.Btn_OK.PerformClick(), Sub() Ui.CallHidden(main, "FileOpen", sheet)))
                           main.Btn_Convert.PerformClick()
                           ' Afterwards x.FLAC still holds its content under its own name, and no
                           ' album.flac remains, even though the run ends in the unknown-error
                           ' status.
                           Assert.Equal("audio", IO.File.ReadAllText(audio))
                           Assert.False(IO.File.Exists(Path.Combine(Folder, "album.flac")))
                           Assert.Equal("ERROR:不明なエラーが発生しました。", main.Status.Text)
                           ' The controls are enabled again after the error, so another run can be
                           ' started.
                           Assert.True(main.Btn_Convert.Enabled And main.ConvList.Enabled)
                       End Using
                   Finally
                       Environment.SetEnvironmentVariable("ComSpec", comSpec)
                       ' Cleanup deletes each of the six tool folders once. It removes bin only
                       ' when nothing else is left in it, so entries that were already there
                       ' survive.
                       For Each name In toolFiles.Select(Function(t) Split(t, "/")(0)).Distinct()
                           Directory.Delete(Path.Combine(tools, name), True)
                       Next
                       If Not Directory.EnumerateFileSystemEntries(tools).Any() Then Directory.Delete(tools)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub Convert_WithTwoEntriesOfOneOutput_AsksAndCancelStops()
        Ui.Run(Sub()
                   Using main As New Form_Main
                       main.Show()
                       ' Both entries produce /out/a.tta, which raises the duplicate-output
                       ' question. Answering Cancel sets the cancelled status and keeps both
                       ' entries.
                       main.ConvList.Items.Add(Entry("/in/a.wav", "/out/a.tta"))
                       main.ConvList.Items.Add(Entry("/in/a.flac", "/out/a.tta"))
                       Dim text = Ui.Message(DialogResult.Cancel, Sub() main.Btn_Convert.PerformClick())
                       Assert.Equal("変換リストに同じ名前の出力ファイルが存在します。処理を続行しますか？", text)
                       Assert.Equal("変換処理がキャンセルされました。", main.Status.Text)
                       Assert.Equal(2, main.ConvList.Items.Count)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub InstallFoobarComponents_NeedsInstallDir_CopiesTheDlls_AndReportsAFailedCopy()
        Ui.Run(Sub()
                   Dim fb2k As String = Path.Combine(Application.StartupPath, "bin", "FB2K")
                   ' Each DLL is written with its own name as content, so the copies can be told
                   ' apart at the destination.
                   Dim names = {"foo_input_matroska.dll", "foo_input_tta.dll", "foo_packet_decoder_wavpack.dll", "foo_input_tak.dll", "tak_deco_lib.dll"}
                   Dim foobar As String = Folder
                   ' The foobar2000 key is deleted first, without throwing if it is absent, so the
                   ' first click finds no install directory.
                   Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\foobar2000", False)
                   Directory.CreateDirectory(fb2k)
                   Try
                       For Each name In names
                           Ui.WriteFile(fb2k, name, name)
                       Next
                       Using setting As New Form_Setting
                           setting.Show()
                           Assert.Equal("foobar2000がインストールされていません。foobar2000をインストールして下さい。",
                                        Ui.Message(DialogResult.OK, Sub() setting.Button1.PerformClick()))

                           ' InstallDir points at the test folder, but with no components
                           ' subfolder the copy fails. StartsWith is used because the failure text
                           ' continues after this prefix.
                           Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\foobar2000", "InstallDir", foobar)
                           Assert.StartsWith("foobar2000のMatroska再生コンポーネントのインストールに失敗しました。",
                                             Ui.Message(DialogResult.OK, Sub() setting.Button1.PerformClick()))

                           ' Once components exists, the same click succeeds.
                           Directory.CreateDirectory(Path.Combine(foobar, "components"))
                           Assert.Equal("foobar2000のMatroska再生コンポーネントをインストールしました。",
                                        Ui.Message(DialogResult.OK, Sub() setting.Button1.PerformClick()))
                       End Using
                       ' Worked: foo_input_tta.dll is copied under its own name,
                       ' foo_input_matroska.dll lands as foo_input_matroska_.dll, and
                       ' tak_deco_lib.dll goes to the install folder itself rather than
                       ' components.
                       Assert.Equal("foo_input_tta.dll", IO.File.ReadAllText(Path.Combine(foobar, "components", "foo_input_tta.dll")))
                       Assert.Equal("foo_input_matroska.dll", IO.File.ReadAllText(Path.Combine(foobar, "components", "foo_input_matroska_.dll")))
                       Assert.Equal("tak_deco_lib.dll", IO.File.ReadAllText(Path.Combine(foobar, "tak_deco_lib.dll")))
                   Finally
                       ' The registry key and the FB2K folder are removed whatever the outcome;
                       ' bin goes only if it is empty.
                       Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\foobar2000", False)
                       Directory.Delete(fb2k, True)
                       If Not Directory.EnumerateFileSystemEntries(Path.GetDirectoryName(fb2k)).Any() Then Directory.Delete(Path.GetDirectoryName(fb2k))
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheWindow_ButClosingIsRefusedDuringAConversion()
        Ui.Run(Sub()
                   Using main As New Form_Main
                       main.Show()
                       ' With ForceEnd visible, Close is refused with a message and the window
                       ' stays shown.
                       main.ForceEnd.Visible = True
                       Assert.Equal("処理中です。終了できません。", Ui.Message(DialogResult.OK, Sub() main.Close()))
                       Assert.True(main.Visible)

                       main.ForceEnd.Visible = False
                       ' Once ForceEnd is hidden, Btn_Exit closes the form.
                       main.Btn_Exit.PerformClick()
                       Assert.False(main.Visible)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Version_ShowsNameAndAssemblyVersion_AndOkCloses()
        Ui.Run(Sub()
                   Using main As New Form_Main
                       main.Show()
                       Dim shown As String = Nothing
                       Dim version As Form_Version = Nothing
                       ' The dialog's two labels, joined by a space, must read the program name
                       ' and then the version label that Form_Version_Load fills from the assembly
                       ' version.
                       Assert.True(Ui.Dialog(Of Form_Version)(Sub(f)
                                                                  version = f
                                                                  shown = f.Lbl_Name.Text & " " & f.Lbl_Version.Text
                                                                  f.Btn_OK.PerformClick()
                                                              End Sub,
                                                              Sub() main.Btn_Version.PerformClick()))
                       Assert.Equal("MKA変換機 バージョン " & GetType(Form_Version).Assembly.GetName().Version.ToString, shown)
                       ' Btn_OK leaves the dialog no longer visible.
                       Assert.False(version.Visible)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Settings_ShowsStoredValues_OkSaves_CancelKeeps()
        Ui.Run(Sub()
                   Using main As New Form_Main
                       main.Show()
                       ' Makefolder is saved before the dialog opens, so the checked box shows the
                       ' dialog reads stored settings.
                       MKAConv.My.Settings.Makefolder = True
                       MKAConv.My.Settings.Save()

                       Assert.True(Ui.Dialog(Of Form_Setting)(Sub(f)
                                                                  ' Each combo box and the name format open on the
                                                                  ' stored value of their setting.
                                                                  Assert.Equal("-5(normal)", f.FLACComLv.SelectedItem)
                                                                  Assert.Equal("-c2000(normal)", f.APEComLv.SelectedItem)
                                                                  Assert.Equal("-x1(normal)", f.WVComLv.SelectedItem)
                                                                  Assert.Equal("-p2(Normal)", f.TakComLv.SelectedItem)
                                                                  Assert.Equal("%A - %T", f.Cue2FileNameFormat.Text)
                                                                  Assert.True(f.MakeFolder.Checked)
                                                                  Assert.False(f.Beep.Checked)
                                                                  f.Beep.Checked = True
                                                                  f.MakeFolder.Checked = False
                                                                  f.FLACComLv.SelectedItem = "-8(best)"
                                                                  f.Cue2FileNameFormat.Text = "%T"
                                                                  ' Button2 saves: after Reload, the Beep, MakeFolder,
                                                                  ' FLAC level and name format changes are all
                                                                  ' persisted.
                                                                  f.Button2.PerformClick()
                                                              End Sub,
                                                              Sub() main.Btn_Settings.PerformClick()))
                       MKAConv.My.Settings.Reload()
                       Assert.True(MKAConv.My.Settings.Beep)
                       Assert.False(MKAConv.My.Settings.Makefolder)
                       Assert.Equal("-8(best)", MKAConv.My.Settings.FLACComLv)
                       Assert.Equal("%T", MKAConv.My.Settings.Cue2FileNameFormat)

                       Assert.True(Ui.Dialog(Of Form_Setting)(Sub(f)
                                                                  f.Beep.Checked = False
                                                                  f.TakComLv.SelectedItem = "-p4(Extra)"
                                                                  ' Button3 discards: after Reload, Beep is still True
                                                                  ' and the TAK level is still -p2(Normal).
                                                                  f.Button3.PerformClick()
                                                              End Sub,
                                                              Sub() main.Btn_Settings.PerformClick()))
                       MKAConv.My.Settings.Reload()
                       Assert.True(MKAConv.My.Settings.Beep)
                       Assert.Equal("-p2(Normal)", MKAConv.My.Settings.TAKComLv)
                   End Using
               End Sub)
    End Sub
End Class
