<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class monstpic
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

    'Windows フォーム デザイナに必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナに必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnFile = New System.Windows.Forms.Button
        Me.btnDirectory = New System.Windows.Forms.Button
        Me.btnStart = New System.Windows.Forms.Button
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.pnlDisp = New System.Windows.Forms.Panel
        Me.picDisp = New System.Windows.Forms.PictureBox
        Me.pnlDisp.SuspendLayout()
        CType(Me.picDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnFile
        '
        Me.btnFile.Location = New System.Drawing.Point(19, 19)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(141, 31)
        Me.btnFile.TabIndex = 0
        Me.btnFile.Text = "ファイル指定"
        Me.btnFile.UseVisualStyleBackColor = True
        '
        'btnDirectory
        '
        Me.btnDirectory.Location = New System.Drawing.Point(189, 19)
        Me.btnDirectory.Name = "btnDirectory"
        Me.btnDirectory.Size = New System.Drawing.Size(141, 31)
        Me.btnDirectory.TabIndex = 1
        Me.btnDirectory.Text = "保存場所指定"
        Me.btnDirectory.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(359, 19)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(141, 31)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "画像抽出開始"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.FileName = "*.DAT"
        Me.dlgOpen.Filter = "DAT FILE (*.DAT)|*.DAT|ALL FILES (*.*)|*.*"
        '
        'pnlDisp
        '
        Me.pnlDisp.AutoScroll = True
        Me.pnlDisp.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlDisp.Controls.Add(Me.picDisp)
        Me.pnlDisp.Location = New System.Drawing.Point(19, 66)
        Me.pnlDisp.Name = "pnlDisp"
        Me.pnlDisp.Size = New System.Drawing.Size(481, 369)
        Me.pnlDisp.TabIndex = 3
        '
        'picDisp
        '
        Me.picDisp.BackColor = System.Drawing.Color.Silver
        Me.picDisp.Location = New System.Drawing.Point(0, 0)
        Me.picDisp.Name = "picDisp"
        Me.picDisp.Size = New System.Drawing.Size(200, 200)
        Me.picDisp.TabIndex = 0
        Me.picDisp.TabStop = False
        '
        'monstpic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(521, 460)
        Me.Controls.Add(Me.pnlDisp)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnDirectory)
        Me.Controls.Add(Me.btnFile)
        Me.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "monstpic"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RPGﾒｰｶｰ95 モンスター画像抽出"
        Me.pnlDisp.ResumeLayout(False)
        CType(Me.picDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents btnDirectory As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents pnlDisp As System.Windows.Forms.Panel
    Friend WithEvents picDisp As System.Windows.Forms.PictureBox

End Class
