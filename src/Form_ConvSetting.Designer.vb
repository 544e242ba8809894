<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ConvSetting
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lbl_Input = New System.Windows.Forms.Label()
        Me.Lbl_conv = New System.Windows.Forms.Label()
        Me.OutputConv = New System.Windows.Forms.ComboBox()
        Me.Lbl_output = New System.Windows.Forms.Label()
        Me.OutputFolder = New System.Windows.Forms.TextBox()
        Me.Btn_AttOpen = New System.Windows.Forms.Button()
        Me.Btn_AttDel = New System.Windows.Forms.Button()
        Me.Btn_AttClear = New System.Windows.Forms.Button()
        Me.Btn_OutputFolder = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Input = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.InternalFile = New System.Windows.Forms.TextBox()
        Me.jacketOpen = New System.Windows.Forms.Label()
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.JacketFile = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Att_List = New System.Windows.Forms.ListBox()
        Me.Lbl_Title = New System.Windows.Forms.Label()
        Me.Title = New System.Windows.Forms.TextBox()
        Me.Lbl_artist = New System.Windows.Forms.Label()
        Me.Artist = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Lbl_Input
        '
        Me.Lbl_Input.AutoSize = True
        Me.Lbl_Input.Location = New System.Drawing.Point(12, 12)
        Me.Lbl_Input.Name = "Lbl_Input"
        Me.Lbl_Input.Size = New System.Drawing.Size(75, 12)
        Me.Lbl_Input.TabIndex = 1
        Me.Lbl_Input.Text = "変換元ファイル"
        '
        'Lbl_conv
        '
        Me.Lbl_conv.AutoSize = True
        Me.Lbl_conv.Location = New System.Drawing.Point(12, 34)
        Me.Lbl_conv.Name = "Lbl_conv"
        Me.Lbl_conv.Size = New System.Drawing.Size(53, 12)
        Me.Lbl_conv.TabIndex = 3
        Me.Lbl_conv.Text = "変換形式"
        '
        'OutputConv
        '
        Me.OutputConv.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OutputConv.FormattingEnabled = True
        Me.OutputConv.Location = New System.Drawing.Point(104, 31)
        Me.OutputConv.Name = "OutputConv"
        Me.OutputConv.Size = New System.Drawing.Size(136, 20)
        Me.OutputConv.TabIndex = 3
        '
        'Lbl_output
        '
        Me.Lbl_output.AutoSize = True
        Me.Lbl_output.Location = New System.Drawing.Point(12, 227)
        Me.Lbl_output.Name = "Lbl_output"
        Me.Lbl_output.Size = New System.Drawing.Size(64, 12)
        Me.Lbl_output.TabIndex = 7
        Me.Lbl_output.Text = "保存フォルダ"
        '
        'OutputFolder
        '
        Me.OutputFolder.Location = New System.Drawing.Point(14, 244)
        Me.OutputFolder.Name = "OutputFolder"
        Me.OutputFolder.ReadOnly = True
        Me.OutputFolder.Size = New System.Drawing.Size(355, 19)
        Me.OutputFolder.TabIndex = 8
        '
        'Btn_AttOpen
        '
        Me.Btn_AttOpen.Location = New System.Drawing.Point(375, 133)
        Me.Btn_AttOpen.Name = "Btn_AttOpen"
        Me.Btn_AttOpen.Size = New System.Drawing.Size(66, 22)
        Me.Btn_AttOpen.TabIndex = 7
        Me.Btn_AttOpen.Text = "開く"
        Me.Btn_AttOpen.UseVisualStyleBackColor = True
        '
        'Btn_AttDel
        '
        Me.Btn_AttDel.Location = New System.Drawing.Point(375, 156)
        Me.Btn_AttDel.Name = "Btn_AttDel"
        Me.Btn_AttDel.Size = New System.Drawing.Size(66, 22)
        Me.Btn_AttDel.TabIndex = 8
        Me.Btn_AttDel.Text = "削除"
        Me.Btn_AttDel.UseVisualStyleBackColor = True
        '
        'Btn_AttClear
        '
        Me.Btn_AttClear.Location = New System.Drawing.Point(375, 179)
        Me.Btn_AttClear.Name = "Btn_AttClear"
        Me.Btn_AttClear.Size = New System.Drawing.Size(66, 22)
        Me.Btn_AttClear.TabIndex = 9
        Me.Btn_AttClear.Text = "クリア"
        Me.Btn_AttClear.UseVisualStyleBackColor = True
        '
        'Btn_OutputFolder
        '
        Me.Btn_OutputFolder.Location = New System.Drawing.Point(374, 242)
        Me.Btn_OutputFolder.Name = "Btn_OutputFolder"
        Me.Btn_OutputFolder.Size = New System.Drawing.Size(66, 22)
        Me.Btn_OutputFolder.TabIndex = 10
        Me.Btn_OutputFolder.Text = "開く"
        Me.Btn_OutputFolder.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_OK.Location = New System.Drawing.Point(218, 275)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(108, 21)
        Me.Btn_OK.TabIndex = 1
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(332, 275)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(108, 21)
        Me.Btn_Cancel.TabIndex = 2
        Me.Btn_Cancel.Text = "キャンセル"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Input
        '
        Me.Input.Location = New System.Drawing.Point(104, 9)
        Me.Input.Name = "Input"
        Me.Input.ReadOnly = True
        Me.Input.Size = New System.Drawing.Size(222, 19)
        Me.Input.TabIndex = 15
        Me.Input.TabStop = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 346)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(426, 80)
        Me.TextBox1.TabIndex = 16
        Me.TextBox1.TabStop = False
        '
        'InternalFile
        '
        Me.InternalFile.Location = New System.Drawing.Point(12, 305)
        Me.InternalFile.Name = "InternalFile"
        Me.InternalFile.Size = New System.Drawing.Size(426, 19)
        Me.InternalFile.TabIndex = 17
        Me.InternalFile.TabStop = False
        '
        'jacketOpen
        '
        Me.jacketOpen.AutoSize = True
        Me.jacketOpen.BackColor = System.Drawing.Color.White
        Me.jacketOpen.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.jacketOpen.Location = New System.Drawing.Point(344, 40)
        Me.jacketOpen.Name = "jacketOpen"
        Me.jacketOpen.Size = New System.Drawing.Size(91, 11)
        Me.jacketOpen.TabIndex = 6
        Me.jacketOpen.Text = "ジャケット画像を開く"
        '
        'PictureBox
        '
        Me.PictureBox.BackColor = System.Drawing.Color.White
        Me.PictureBox.Location = New System.Drawing.Point(340, 9)
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox.TabIndex = 0
        Me.PictureBox.TabStop = False
        '
        'JacketFile
        '
        Me.JacketFile.Location = New System.Drawing.Point(12, 325)
        Me.JacketFile.Name = "JacketFile"
        Me.JacketFile.Size = New System.Drawing.Size(426, 19)
        Me.JacketFile.TabIndex = 19
        Me.JacketFile.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "アタッチメント（添付）ファイル"
        '
        'Att_List
        '
        Me.Att_List.AllowDrop = True
        Me.Att_List.FormattingEnabled = True
        Me.Att_List.HorizontalScrollbar = True
        Me.Att_List.ItemHeight = 12
        Me.Att_List.Location = New System.Drawing.Point(14, 133)
        Me.Att_List.Name = "Att_List"
        Me.Att_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Att_List.Size = New System.Drawing.Size(355, 88)
        Me.Att_List.TabIndex = 6
        Me.Att_List.TabStop = False
        '
        'Lbl_Title
        '
        Me.Lbl_Title.AutoSize = True
        Me.Lbl_Title.Location = New System.Drawing.Point(12, 57)
        Me.Lbl_Title.Name = "Lbl_Title"
        Me.Lbl_Title.Size = New System.Drawing.Size(40, 12)
        Me.Lbl_Title.TabIndex = 1
        Me.Lbl_Title.Text = "タイトル"
        '
        'Title
        '
        Me.Title.Location = New System.Drawing.Point(104, 54)
        Me.Title.Name = "Title"
        Me.Title.Size = New System.Drawing.Size(222, 19)
        Me.Title.TabIndex = 4
        '
        'Lbl_artist
        '
        Me.Lbl_artist.AutoSize = True
        Me.Lbl_artist.Location = New System.Drawing.Point(12, 79)
        Me.Lbl_artist.Name = "Lbl_artist"
        Me.Lbl_artist.Size = New System.Drawing.Size(57, 12)
        Me.Lbl_artist.TabIndex = 2
        Me.Lbl_artist.Text = "アーティスト"
        '
        'Artist
        '
        Me.Artist.Location = New System.Drawing.Point(104, 76)
        Me.Artist.Name = "Artist"
        Me.Artist.Size = New System.Drawing.Size(222, 19)
        Me.Artist.TabIndex = 5
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(339, 112)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(102, 17)
        Me.Button1.TabIndex = 21
        Me.Button1.Text = "ジャケット　リセット"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(339, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(102, 102)
        Me.PictureBox1.TabIndex = 22
        Me.PictureBox1.TabStop = False
        '
        'Form_ConvSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 301)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.JacketFile)
        Me.Controls.Add(Me.jacketOpen)
        Me.Controls.Add(Me.InternalFile)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Input)
        Me.Controls.Add(Me.PictureBox)
        Me.Controls.Add(Me.Artist)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Lbl_artist)
        Me.Controls.Add(Me.Title)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_OutputFolder)
        Me.Controls.Add(Me.Lbl_Title)
        Me.Controls.Add(Me.Btn_AttClear)
        Me.Controls.Add(Me.Btn_AttDel)
        Me.Controls.Add(Me.Btn_AttOpen)
        Me.Controls.Add(Me.OutputFolder)
        Me.Controls.Add(Me.Lbl_output)
        Me.Controls.Add(Me.Att_List)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.OutputConv)
        Me.Controls.Add(Me.Lbl_conv)
        Me.Controls.Add(Me.Lbl_Input)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Form_ConvSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "変換設定"
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Lbl_Input As System.Windows.Forms.Label
    Friend WithEvents Lbl_conv As System.Windows.Forms.Label
    Friend WithEvents OutputConv As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_output As System.Windows.Forms.Label
    Friend WithEvents OutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents Btn_AttOpen As System.Windows.Forms.Button
    Friend WithEvents Btn_AttDel As System.Windows.Forms.Button
    Friend WithEvents Btn_AttClear As System.Windows.Forms.Button
    Friend WithEvents Btn_OutputFolder As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Input As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents InternalFile As System.Windows.Forms.TextBox
    Friend WithEvents jacketOpen As System.Windows.Forms.Label
    Friend WithEvents JacketFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Att_List As System.Windows.Forms.ListBox
    Friend WithEvents Lbl_Title As System.Windows.Forms.Label
    Friend WithEvents Title As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_artist As System.Windows.Forms.Label
    Friend WithEvents Artist As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
