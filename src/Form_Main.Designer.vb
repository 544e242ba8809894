<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Main))
        Me.Btn_Exit = New System.Windows.Forms.Button()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ConvList = New System.Windows.Forms.ListBox()
        Me.Btn_FileOpen = New System.Windows.Forms.Button()
        Me.Btn_ListClear = New System.Windows.Forms.Button()
        Me.Btn_Edit = New System.Windows.Forms.Button()
        Me.Btn_Convert = New System.Windows.Forms.Button()
        Me.Btn_Settings = New System.Windows.Forms.Button()
        Me.Btn_Version = New System.Windows.Forms.Button()
        Me.Status = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Btn_ListDel = New System.Windows.Forms.Button()
        Me.ForceEnd = New System.Windows.Forms.Button()
        Me.DDTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Btn_Exit
        '
        Me.Btn_Exit.Location = New System.Drawing.Point(363, 179)
        Me.Btn_Exit.Name = "Btn_Exit"
        Me.Btn_Exit.Size = New System.Drawing.Size(91, 25)
        Me.Btn_Exit.TabIndex = 7
        Me.Btn_Exit.Text = "終了"
        Me.Btn_Exit.UseVisualStyleBackColor = True
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(12, 154)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(411, 19)
        Me.ProgressBar.TabIndex = 0
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 210)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(441, 19)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.TabStop = False
        '
        'ConvList
        '
        Me.ConvList.AllowDrop = True
        Me.ConvList.FormattingEnabled = True
        Me.ConvList.HorizontalScrollbar = True
        Me.ConvList.ItemHeight = 12
        Me.ConvList.Location = New System.Drawing.Point(12, 21)
        Me.ConvList.Name = "ConvList"
        Me.ConvList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConvList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ConvList.Size = New System.Drawing.Size(344, 112)
        Me.ConvList.TabIndex = 0
        Me.ConvList.TabStop = False
        '
        'Btn_FileOpen
        '
        Me.Btn_FileOpen.Location = New System.Drawing.Point(363, 20)
        Me.Btn_FileOpen.Name = "Btn_FileOpen"
        Me.Btn_FileOpen.Size = New System.Drawing.Size(91, 25)
        Me.Btn_FileOpen.TabIndex = 0
        Me.Btn_FileOpen.Text = "ファイルを開く"
        Me.Btn_FileOpen.UseVisualStyleBackColor = True
        '
        'Btn_ListClear
        '
        Me.Btn_ListClear.Location = New System.Drawing.Point(363, 111)
        Me.Btn_ListClear.Name = "Btn_ListClear"
        Me.Btn_ListClear.Size = New System.Drawing.Size(91, 24)
        Me.Btn_ListClear.TabIndex = 3
        Me.Btn_ListClear.Text = "リストのクリア"
        Me.Btn_ListClear.UseVisualStyleBackColor = True
        '
        'Btn_Edit
        '
        Me.Btn_Edit.Location = New System.Drawing.Point(363, 51)
        Me.Btn_Edit.Name = "Btn_Edit"
        Me.Btn_Edit.Size = New System.Drawing.Size(91, 24)
        Me.Btn_Edit.TabIndex = 2
        Me.Btn_Edit.Text = "編集"
        Me.Btn_Edit.UseVisualStyleBackColor = True
        '
        'Btn_Convert
        '
        Me.Btn_Convert.Location = New System.Drawing.Point(12, 179)
        Me.Btn_Convert.Name = "Btn_Convert"
        Me.Btn_Convert.Size = New System.Drawing.Size(150, 25)
        Me.Btn_Convert.TabIndex = 4
        Me.Btn_Convert.Text = "変換実行"
        Me.ToolTip.SetToolTip(Me.Btn_Convert, "変換を開始します")
        Me.Btn_Convert.UseVisualStyleBackColor = True
        '
        'Btn_Settings
        '
        Me.Btn_Settings.Location = New System.Drawing.Point(168, 179)
        Me.Btn_Settings.Name = "Btn_Settings"
        Me.Btn_Settings.Size = New System.Drawing.Size(91, 25)
        Me.Btn_Settings.TabIndex = 5
        Me.Btn_Settings.Text = "設定"
        Me.Btn_Settings.UseVisualStyleBackColor = True
        '
        'Btn_Version
        '
        Me.Btn_Version.Location = New System.Drawing.Point(265, 179)
        Me.Btn_Version.Name = "Btn_Version"
        Me.Btn_Version.Size = New System.Drawing.Size(91, 25)
        Me.Btn_Version.TabIndex = 6
        Me.Btn_Version.Text = "バージョン情報"
        Me.Btn_Version.UseVisualStyleBackColor = True
        '
        'Status
        '
        Me.Status.AutoSize = True
        Me.Status.Location = New System.Drawing.Point(10, 139)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(53, 12)
        Me.Status.TabIndex = 0
        Me.Status.Text = "進捗状況"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "変換リスト"
        '
        'Btn_ListDel
        '
        Me.Btn_ListDel.Location = New System.Drawing.Point(363, 81)
        Me.Btn_ListDel.Name = "Btn_ListDel"
        Me.Btn_ListDel.Size = New System.Drawing.Size(91, 24)
        Me.Btn_ListDel.TabIndex = 9
        Me.Btn_ListDel.Text = "削除"
        Me.Btn_ListDel.UseVisualStyleBackColor = True
        '
        'ForceEnd
        '
        Me.ForceEnd.Location = New System.Drawing.Point(12, 180)
        Me.ForceEnd.Name = "ForceEnd"
        Me.ForceEnd.Size = New System.Drawing.Size(150, 23)
        Me.ForceEnd.TabIndex = 11
        Me.ForceEnd.Text = "中断"
        Me.ForceEnd.UseVisualStyleBackColor = True
        Me.ForceEnd.Visible = False
        '
        'DDTimer
        '
        Me.DDTimer.Interval = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(331, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 12)
        Me.Label1.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(423, 154)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 18)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "0%"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(465, 207)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ForceEnd)
        Me.Controls.Add(Me.Btn_ListDel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.Btn_Version)
        Me.Controls.Add(Me.Btn_Settings)
        Me.Controls.Add(Me.Btn_Convert)
        Me.Controls.Add(Me.Btn_Edit)
        Me.Controls.Add(Me.Btn_ListClear)
        Me.Controls.Add(Me.Btn_FileOpen)
        Me.Controls.Add(Me.ConvList)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.Btn_Exit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MKA変換機"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Exit As System.Windows.Forms.Button
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ConvList As System.Windows.Forms.ListBox
    Friend WithEvents Btn_FileOpen As System.Windows.Forms.Button
    Friend WithEvents Btn_ListClear As System.Windows.Forms.Button
    Friend WithEvents Btn_Edit As System.Windows.Forms.Button
    Friend WithEvents Btn_Convert As System.Windows.Forms.Button
    Friend WithEvents Btn_Settings As System.Windows.Forms.Button
    Friend WithEvents Btn_Version As System.Windows.Forms.Button
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_ListDel As System.Windows.Forms.Button
    Friend WithEvents ForceEnd As System.Windows.Forms.Button
    Friend WithEvents DDTimer As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
