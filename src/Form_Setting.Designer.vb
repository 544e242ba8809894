<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Setting
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OriginalFileDel = New System.Windows.Forms.CheckBox
        Me.Beep = New System.Windows.Forms.CheckBox
        Me.CommonSet = New System.Windows.Forms.GroupBox
        Me.Output_Org = New System.Windows.Forms.CheckBox
        Me.Cue2FileNameFormat = New System.Windows.Forms.TextBox
        Me.Cue2FileName = New System.Windows.Forms.CheckBox
        Me.MKASet = New System.Windows.Forms.GroupBox
        Me.Jack_Att_Org = New System.Windows.Forms.CheckBox
        Me.MakeFolder = New System.Windows.Forms.CheckBox
        Me.FileCheck = New System.Windows.Forms.CheckBox
        Me.OriginalCueAtt = New System.Windows.Forms.CheckBox
        Me.LosslessSet = New System.Windows.Forms.GroupBox
        Me.WVComLv = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.APEComLv = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FLACComLv = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.EnvSet = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.TakComLv = New System.Windows.Forms.ComboBox
        Me.CommonSet.SuspendLayout()
        Me.MKASet.SuspendLayout()
        Me.LosslessSet.SuspendLayout()
        Me.EnvSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'OriginalFileDel
        '
        Me.OriginalFileDel.AutoSize = True
        Me.OriginalFileDel.Location = New System.Drawing.Point(7, 16)
        Me.OriginalFileDel.Name = "OriginalFileDel"
        Me.OriginalFileDel.Size = New System.Drawing.Size(148, 16)
        Me.OriginalFileDel.TabIndex = 0
        Me.OriginalFileDel.Text = "変換後に元ファイルを削除"
        Me.OriginalFileDel.UseVisualStyleBackColor = True
        '
        'Beep
        '
        Me.Beep.AutoSize = True
        Me.Beep.Location = New System.Drawing.Point(7, 60)
        Me.Beep.Name = "Beep"
        Me.Beep.Size = New System.Drawing.Size(147, 16)
        Me.Beep.TabIndex = 1
        Me.Beep.Text = "変換後にビープ音を鳴らす"
        Me.Beep.UseVisualStyleBackColor = True
        '
        'CommonSet
        '
        Me.CommonSet.Controls.Add(Me.Output_Org)
        Me.CommonSet.Controls.Add(Me.Cue2FileNameFormat)
        Me.CommonSet.Controls.Add(Me.Cue2FileName)
        Me.CommonSet.Controls.Add(Me.Beep)
        Me.CommonSet.Controls.Add(Me.OriginalFileDel)
        Me.CommonSet.Location = New System.Drawing.Point(5, 3)
        Me.CommonSet.Name = "CommonSet"
        Me.CommonSet.Size = New System.Drawing.Size(368, 103)
        Me.CommonSet.TabIndex = 2
        Me.CommonSet.TabStop = False
        Me.CommonSet.Text = "共通設定"
        '
        'Output_Org
        '
        Me.Output_Org.AutoSize = True
        Me.Output_Org.Location = New System.Drawing.Point(7, 81)
        Me.Output_Org.Name = "Output_Org"
        Me.Output_Org.Size = New System.Drawing.Size(184, 16)
        Me.Output_Org.TabIndex = 4
        Me.Output_Org.Text = "保存フォルダを元ソース場所にする"
        Me.Output_Org.UseVisualStyleBackColor = True
        '
        'Cue2FileNameFormat
        '
        Me.Cue2FileNameFormat.Location = New System.Drawing.Point(202, 36)
        Me.Cue2FileNameFormat.Name = "Cue2FileNameFormat"
        Me.Cue2FileNameFormat.Size = New System.Drawing.Size(159, 19)
        Me.Cue2FileNameFormat.TabIndex = 3
        '
        'Cue2FileName
        '
        Me.Cue2FileName.AutoSize = True
        Me.Cue2FileName.Location = New System.Drawing.Point(7, 38)
        Me.Cue2FileName.Name = "Cue2FileName"
        Me.Cue2FileName.Size = New System.Drawing.Size(196, 16)
        Me.Cue2FileName.TabIndex = 2
        Me.Cue2FileName.Text = "保存ファイル名をCUEシートから取得"
        Me.Cue2FileName.UseVisualStyleBackColor = True
        '
        'MKASet
        '
        Me.MKASet.Controls.Add(Me.Jack_Att_Org)
        Me.MKASet.Controls.Add(Me.MakeFolder)
        Me.MKASet.Controls.Add(Me.FileCheck)
        Me.MKASet.Controls.Add(Me.OriginalCueAtt)
        Me.MKASet.Location = New System.Drawing.Point(5, 112)
        Me.MKASet.Name = "MKASet"
        Me.MKASet.Size = New System.Drawing.Size(368, 106)
        Me.MKASet.TabIndex = 3
        Me.MKASet.TabStop = False
        Me.MKASet.Text = "MKA変換"
        '
        'Jack_Att_Org
        '
        Me.Jack_Att_Org.AutoSize = True
        Me.Jack_Att_Org.Location = New System.Drawing.Point(7, 84)
        Me.Jack_Att_Org.Name = "Jack_Att_Org"
        Me.Jack_Att_Org.Size = New System.Drawing.Size(302, 16)
        Me.Jack_Att_Org.TabIndex = 3
        Me.Jack_Att_Org.Text = "ジャケット、添付ファイルの初期フォルダを元ソース場所にする"
        Me.Jack_Att_Org.UseVisualStyleBackColor = True
        '
        'MakeFolder
        '
        Me.MakeFolder.AutoSize = True
        Me.MakeFolder.Location = New System.Drawing.Point(7, 62)
        Me.MakeFolder.Name = "MakeFolder"
        Me.MakeFolder.Size = New System.Drawing.Size(212, 16)
        Me.MakeFolder.TabIndex = 2
        Me.MakeFolder.Text = "MKAデコード時ファイル名でフォルダ作成"
        Me.MakeFolder.UseVisualStyleBackColor = True
        '
        'FileCheck
        '
        Me.FileCheck.AutoSize = True
        Me.FileCheck.Location = New System.Drawing.Point(7, 40)
        Me.FileCheck.Name = "FileCheck"
        Me.FileCheck.Size = New System.Drawing.Size(229, 16)
        Me.FileCheck.TabIndex = 1
        Me.FileCheck.Text = "MKAエンコード時にTTAのCRCをチェックする"
        Me.FileCheck.UseVisualStyleBackColor = True
        '
        'OriginalCueAtt
        '
        Me.OriginalCueAtt.AutoSize = True
        Me.OriginalCueAtt.Location = New System.Drawing.Point(7, 18)
        Me.OriginalCueAtt.Name = "OriginalCueAtt"
        Me.OriginalCueAtt.Size = New System.Drawing.Size(149, 16)
        Me.OriginalCueAtt.TabIndex = 0
        Me.OriginalCueAtt.Text = "元のCUEシートを添付する"
        Me.OriginalCueAtt.UseVisualStyleBackColor = True
        '
        'LosslessSet
        '
        Me.LosslessSet.Controls.Add(Me.TakComLv)
        Me.LosslessSet.Controls.Add(Me.Label5)
        Me.LosslessSet.Controls.Add(Me.WVComLv)
        Me.LosslessSet.Controls.Add(Me.Label3)
        Me.LosslessSet.Controls.Add(Me.APEComLv)
        Me.LosslessSet.Controls.Add(Me.Label2)
        Me.LosslessSet.Controls.Add(Me.FLACComLv)
        Me.LosslessSet.Controls.Add(Me.Label1)
        Me.LosslessSet.Location = New System.Drawing.Point(5, 224)
        Me.LosslessSet.Name = "LosslessSet"
        Me.LosslessSet.Size = New System.Drawing.Size(368, 123)
        Me.LosslessSet.TabIndex = 4
        Me.LosslessSet.TabStop = False
        Me.LosslessSet.Text = "ロスレス圧縮"
        '
        'WVComLv
        '
        Me.WVComLv.FormattingEnabled = True
        Me.WVComLv.Location = New System.Drawing.Point(158, 68)
        Me.WVComLv.Name = "WVComLv"
        Me.WVComLv.Size = New System.Drawing.Size(110, 20)
        Me.WVComLv.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "WavPack圧縮レベル"
        '
        'APEComLv
        '
        Me.APEComLv.FormattingEnabled = True
        Me.APEComLv.Location = New System.Drawing.Point(158, 42)
        Me.APEComLv.Name = "APEComLv"
        Me.APEComLv.Size = New System.Drawing.Size(110, 20)
        Me.APEComLv.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(138, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Monkey's Audio圧縮レベル"
        '
        'FLACComLv
        '
        Me.FLACComLv.FormattingEnabled = True
        Me.FLACComLv.Location = New System.Drawing.Point(158, 17)
        Me.FLACComLv.Name = "FLACComLv"
        Me.FLACComLv.Size = New System.Drawing.Size(110, 20)
        Me.FLACComLv.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "FLAC圧縮レベル"
        '
        'EnvSet
        '
        Me.EnvSet.Controls.Add(Me.Button1)
        Me.EnvSet.Controls.Add(Me.Label4)
        Me.EnvSet.Location = New System.Drawing.Point(5, 354)
        Me.EnvSet.Name = "EnvSet"
        Me.EnvSet.Size = New System.Drawing.Size(367, 37)
        Me.EnvSet.TabIndex = 5
        Me.EnvSet.TabStop = False
        Me.EnvSet.Text = "再生環境"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(235, 11)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(126, 21)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "インストール"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(177, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "foober2000 MKA対応コンポーネント"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button2.Location = New System.Drawing.Point(167, 397)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 22)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "OK"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button3.Location = New System.Drawing.Point(273, 397)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(100, 22)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "キャンセル"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 97)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "TAK圧縮レベル"
        '
        'TakComLv
        '
        Me.TakComLv.FormattingEnabled = True
        Me.TakComLv.Location = New System.Drawing.Point(158, 94)
        Me.TakComLv.Name = "TakComLv"
        Me.TakComLv.Size = New System.Drawing.Size(110, 20)
        Me.TakComLv.TabIndex = 7
        '
        'Form_Setting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 426)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.EnvSet)
        Me.Controls.Add(Me.LosslessSet)
        Me.Controls.Add(Me.MKASet)
        Me.Controls.Add(Me.CommonSet)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Form_Setting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MKA変換機　設定"
        Me.CommonSet.ResumeLayout(False)
        Me.CommonSet.PerformLayout()
        Me.MKASet.ResumeLayout(False)
        Me.MKASet.PerformLayout()
        Me.LosslessSet.ResumeLayout(False)
        Me.LosslessSet.PerformLayout()
        Me.EnvSet.ResumeLayout(False)
        Me.EnvSet.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OriginalFileDel As System.Windows.Forms.CheckBox
    Friend WithEvents Beep As System.Windows.Forms.CheckBox
    Friend WithEvents CommonSet As System.Windows.Forms.GroupBox
    Friend WithEvents Cue2FileName As System.Windows.Forms.CheckBox
    Friend WithEvents MKASet As System.Windows.Forms.GroupBox
    Friend WithEvents OriginalCueAtt As System.Windows.Forms.CheckBox
    Friend WithEvents Cue2FileNameFormat As System.Windows.Forms.TextBox
    Friend WithEvents FileCheck As System.Windows.Forms.CheckBox
    Friend WithEvents LosslessSet As System.Windows.Forms.GroupBox
    Friend WithEvents WVComLv As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents APEComLv As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FLACComLv As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EnvSet As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents MakeFolder As System.Windows.Forms.CheckBox
    Friend WithEvents Output_Org As System.Windows.Forms.CheckBox
    Friend WithEvents Jack_Att_Org As System.Windows.Forms.CheckBox
    Friend WithEvents TakComLv As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
