<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupForm))
        Me.FolderLabel = New System.Windows.Forms.Label()
        Me.TxtFol1 = New System.Windows.Forms.TextBox()
        Me.AttentionLabel = New System.Windows.Forms.Label()
        Me.BtnChg1 = New System.Windows.Forms.Button()
        Me.DesktopIconCheckBox = New System.Windows.Forms.CheckBox()
        Me.StartMenuCheckBox = New System.Windows.Forms.CheckBox()
        Me.LblMsg1 = New System.Windows.Forms.Label()
        Me.BackgroundLabel = New System.Windows.Forms.Label()
        Me.PicImg1 = New System.Windows.Forms.PictureBox()
        Me.BtnEnt1 = New System.Windows.Forms.Button()
        Me.BtnEsc1 = New System.Windows.Forms.Button()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.InitialTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PicImg1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FolderLabel
        '
        Me.FolderLabel.AutoSize = True
        Me.FolderLabel.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FolderLabel.ForeColor = System.Drawing.Color.White
        Me.FolderLabel.Location = New System.Drawing.Point(24, 24)
        Me.FolderLabel.Name = "FolderLabel"
        Me.FolderLabel.Size = New System.Drawing.Size(236, 20)
        Me.FolderLabel.TabIndex = 0
        Me.FolderLabel.Text = "インストール／更新するフォルダー(&F)："
        '
        'TxtFol1
        '
        Me.TxtFol1.Location = New System.Drawing.Point(24, 48)
        Me.TxtFol1.Name = "TxtFol1"
        Me.TxtFol1.Size = New System.Drawing.Size(432, 20)
        Me.TxtFol1.TabIndex = 1
        '
        'AttentionLabel
        '
        Me.AttentionLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AttentionLabel.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AttentionLabel.ForeColor = System.Drawing.Color.Yellow
        Me.AttentionLabel.Location = New System.Drawing.Point(24, 72)
        Me.AttentionLabel.Name = "AttentionLabel"
        Me.AttentionLabel.Size = New System.Drawing.Size(384, 24)
        Me.AttentionLabel.TabIndex = 2
        Me.AttentionLabel.Text = "※特殊事情がない限り、フォルダーは変更しないでください！"
        Me.AttentionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnChg1
        '
        Me.BtnChg1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnChg1.ForeColor = System.Drawing.Color.Olive
        Me.BtnChg1.Location = New System.Drawing.Point(408, 72)
        Me.BtnChg1.Name = "BtnChg1"
        Me.BtnChg1.Size = New System.Drawing.Size(48, 24)
        Me.BtnChg1.TabIndex = 4
        Me.BtnChg1.Text = "変更"
        Me.BtnChg1.UseVisualStyleBackColor = True
        '
        'DesktopIconCheckBox
        '
        Me.DesktopIconCheckBox.AutoSize = True
        Me.DesktopIconCheckBox.Checked = True
        Me.DesktopIconCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DesktopIconCheckBox.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DesktopIconCheckBox.ForeColor = System.Drawing.Color.White
        Me.DesktopIconCheckBox.Location = New System.Drawing.Point(24, 128)
        Me.DesktopIconCheckBox.Name = "DesktopIconCheckBox"
        Me.DesktopIconCheckBox.Size = New System.Drawing.Size(266, 24)
        Me.DesktopIconCheckBox.TabIndex = 5
        Me.DesktopIconCheckBox.Text = "デスクトップ上にアイコンを表示する(&I)"
        Me.DesktopIconCheckBox.UseVisualStyleBackColor = True
        '
        'StartMenuCheckBox
        '
        Me.StartMenuCheckBox.AutoSize = True
        Me.StartMenuCheckBox.Checked = True
        Me.StartMenuCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StartMenuCheckBox.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StartMenuCheckBox.ForeColor = System.Drawing.Color.White
        Me.StartMenuCheckBox.Location = New System.Drawing.Point(24, 152)
        Me.StartMenuCheckBox.Name = "StartMenuCheckBox"
        Me.StartMenuCheckBox.Size = New System.Drawing.Size(256, 24)
        Me.StartMenuCheckBox.TabIndex = 6
        Me.StartMenuCheckBox.Text = "スタートメニューにリンクを作成する(&S)"
        Me.StartMenuCheckBox.UseVisualStyleBackColor = True
        '
        'LblMsg1
        '
        Me.LblMsg1.BackColor = System.Drawing.Color.Black
        Me.LblMsg1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMsg1.ForeColor = System.Drawing.Color.White
        Me.LblMsg1.Location = New System.Drawing.Point(24, 208)
        Me.LblMsg1.Name = "LblMsg1"
        Me.LblMsg1.Size = New System.Drawing.Size(584, 48)
        Me.LblMsg1.TabIndex = 7
        Me.LblMsg1.Text = "『？？？？？？番』をインストール／更新するフォルダーを確認してください。"
        Me.LblMsg1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BackgroundLabel
        '
        Me.BackgroundLabel.BackColor = System.Drawing.Color.Black
        Me.BackgroundLabel.Location = New System.Drawing.Point(472, 16)
        Me.BackgroundLabel.Name = "BackgroundLabel"
        Me.BackgroundLabel.Size = New System.Drawing.Size(136, 104)
        Me.BackgroundLabel.TabIndex = 8
        '
        'PicImg1
        '
        Me.PicImg1.Image = CType(resources.GetObject("PicImg1.Image"), System.Drawing.Image)
        Me.PicImg1.Location = New System.Drawing.Point(520, 128)
        Me.PicImg1.Name = "PicImg1"
        Me.PicImg1.Size = New System.Drawing.Size(72, 72)
        Me.PicImg1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicImg1.TabIndex = 28
        Me.PicImg1.TabStop = False
        '
        'BtnEnt1
        '
        Me.BtnEnt1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnEnt1.Image = CType(resources.GetObject("BtnEnt1.Image"), System.Drawing.Image)
        Me.BtnEnt1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnEnt1.Location = New System.Drawing.Point(488, 24)
        Me.BtnEnt1.Name = "BtnEnt1"
        Me.BtnEnt1.Size = New System.Drawing.Size(104, 40)
        Me.BtnEnt1.TabIndex = 30
        Me.BtnEnt1.Text = "決定(&O)"
        Me.BtnEnt1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnEnt1.UseVisualStyleBackColor = True
        '
        'BtnEsc1
        '
        Me.BtnEsc1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnEsc1.Image = CType(resources.GetObject("BtnEsc1.Image"), System.Drawing.Image)
        Me.BtnEsc1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnEsc1.Location = New System.Drawing.Point(488, 72)
        Me.BtnEsc1.Name = "BtnEsc1"
        Me.BtnEsc1.Size = New System.Drawing.Size(104, 40)
        Me.BtnEsc1.TabIndex = 31
        Me.BtnEsc1.Text = "取消(&X)"
        Me.BtnEsc1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnEsc1.UseVisualStyleBackColor = True
        '
        'ProgressLabel
        '
        Me.ProgressLabel.BackColor = System.Drawing.Color.LightYellow
        Me.ProgressLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ProgressLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.ProgressLabel.Location = New System.Drawing.Point(288, 16)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(168, 24)
        Me.ProgressLabel.TabIndex = 34
        Me.ProgressLabel.Text = "インストール／更新中です・・・"
        Me.ProgressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ProgressLabel.Visible = False
        '
        'InitialTimer
        '
        '
        'SetupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.ClientSize = New System.Drawing.Size(628, 271)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Controls.Add(Me.BtnEsc1)
        Me.Controls.Add(Me.BtnEnt1)
        Me.Controls.Add(Me.PicImg1)
        Me.Controls.Add(Me.BackgroundLabel)
        Me.Controls.Add(Me.LblMsg1)
        Me.Controls.Add(Me.StartMenuCheckBox)
        Me.Controls.Add(Me.DesktopIconCheckBox)
        Me.Controls.Add(Me.BtnChg1)
        Me.Controls.Add(Me.AttentionLabel)
        Me.Controls.Add(Me.TxtFol1)
        Me.Controls.Add(Me.FolderLabel)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SetupForm"
        CType(Me.PicImg1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderLabel As Label
    Friend WithEvents TxtFol1 As TextBox
    Friend WithEvents AttentionLabel As Label
    Friend WithEvents BtnChg1 As Button
    Friend WithEvents DesktopIconCheckBox As CheckBox
    Friend WithEvents StartMenuCheckBox As CheckBox
    Friend WithEvents LblMsg1 As Label
    Friend WithEvents BackgroundLabel As Label
    Friend WithEvents PicImg1 As PictureBox
    Friend WithEvents BtnEnt1 As Button
    Friend WithEvents BtnEsc1 As Button
    Friend WithEvents ProgressLabel As Label
    Friend WithEvents InitialTimer As Timer
End Class
