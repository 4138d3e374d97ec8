<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Pbmain = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpenImage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSaveEntryText = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAppFinish = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImage = New System.Windows.Forms.ToolStripMenuItem
        Me.size100 = New System.Windows.Forms.ToolStripMenuItem
        Me.size50 = New System.Windows.Forms.ToolStripMenuItem
        Me.size25 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRotate180 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOCR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDoOcrAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOcrOne = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLearn = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRect = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRectDis = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRecDisNo = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stsb01 = New System.Windows.Forms.ToolStripStatusLabel
        Me.stsb02 = New System.Windows.Forms.ToolStripStatusLabel
        Me.stsb03 = New System.Windows.Forms.ToolStripStatusLabel
        Me.stsb04 = New System.Windows.Forms.ToolStripStatusLabel
        Me.Pbtmp = New System.Windows.Forms.PictureBox
        Me.Panel1.SuspendLayout()
        CType(Me.Pbmain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.Pbtmp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.Pbmain)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(1, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(820, 326)
        Me.Panel1.TabIndex = 0
        '
        'Pbmain
        '
        Me.Pbmain.Location = New System.Drawing.Point(542, 221)
        Me.Pbmain.Name = "Pbmain"
        Me.Pbmain.Size = New System.Drawing.Size(100, 50)
        Me.Pbmain.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Pbmain.TabIndex = 1
        Me.Pbmain.TabStop = False
        Me.Pbmain.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1728, 2310)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.Location = New System.Drawing.Point(4, 340)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(803, 167)
        Me.Panel2.TabIndex = 6
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuImage, Me.mnuOCR, Me.mnuRect})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(872, 24)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "帳票"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenImage, Me.mnuSaveEntryText, Me.mnuAppFinish})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(41, 20)
        Me.mnuFile.Text = "帳票"
        '
        'mnuOpenImage
        '
        Me.mnuOpenImage.Name = "mnuOpenImage"
        Me.mnuOpenImage.Size = New System.Drawing.Size(175, 22)
        Me.mnuOpenImage.Text = "帳票イメージを開く"
        '
        'mnuSaveEntryText
        '
        Me.mnuSaveEntryText.Name = "mnuSaveEntryText"
        Me.mnuSaveEntryText.Size = New System.Drawing.Size(175, 22)
        Me.mnuSaveEntryText.Text = "入力結果を保存"
        '
        'mnuAppFinish
        '
        Me.mnuAppFinish.Name = "mnuAppFinish"
        Me.mnuAppFinish.Size = New System.Drawing.Size(175, 22)
        Me.mnuAppFinish.Text = "OCRコーナーLite終了"
        '
        'mnuImage
        '
        Me.mnuImage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.size100, Me.size50, Me.size25, Me.mnuRotate180})
        Me.mnuImage.Name = "mnuImage"
        Me.mnuImage.Size = New System.Drawing.Size(95, 20)
        Me.mnuImage.Text = "画像拡大・縮小"
        '
        'size100
        '
        Me.size100.Name = "size100"
        Me.size100.Size = New System.Drawing.Size(147, 22)
        Me.size100.Text = "画像サイズ100%"
        '
        'size50
        '
        Me.size50.Name = "size50"
        Me.size50.Size = New System.Drawing.Size(147, 22)
        Me.size50.Text = "画像サイズ50%"
        '
        'size25
        '
        Me.size25.Name = "size25"
        Me.size25.Size = New System.Drawing.Size(147, 22)
        Me.size25.Text = "画像サイズ25%"
        '
        'mnuRotate180
        '
        Me.mnuRotate180.Name = "mnuRotate180"
        Me.mnuRotate180.Size = New System.Drawing.Size(147, 22)
        Me.mnuRotate180.Text = "180度回転"
        '
        'mnuOCR
        '
        Me.mnuOCR.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDoOcrAll, Me.mnuOcrOne, Me.mnuLearn})
        Me.mnuOCR.Name = "mnuOCR"
        Me.mnuOCR.Size = New System.Drawing.Size(41, 20)
        Me.mnuOCR.Text = "OCR"
        '
        'mnuDoOcrAll
        '
        Me.mnuDoOcrAll.Name = "mnuDoOcrAll"
        Me.mnuDoOcrAll.Size = New System.Drawing.Size(163, 22)
        Me.mnuDoOcrAll.Text = "全項目一括OCR"
        '
        'mnuOcrOne
        '
        Me.mnuOcrOne.Enabled = False
        Me.mnuOcrOne.Name = "mnuOcrOne"
        Me.mnuOcrOne.Size = New System.Drawing.Size(163, 22)
        Me.mnuOcrOne.Text = "指定範囲のみOCR"
        Me.mnuOcrOne.ToolTipText = "OCRコーナーLiteでは個別" & vbCrLf & "の範囲認識はサポートされて" & vbCrLf & "いません。Proバージョンを" & vbCrLf & "ご利用ください。"
        '
        'mnuLearn
        '
        Me.mnuLearn.Enabled = False
        Me.mnuLearn.Name = "mnuLearn"
        Me.mnuLearn.Size = New System.Drawing.Size(163, 22)
        Me.mnuLearn.Text = "学習モードで実行"
        Me.mnuLearn.ToolTipText = "OCRコーナーLiteでは" & vbCrLf & "学習モードでの認識はサポート" & vbCrLf & "されていません。Proバージョンでは" & vbCrLf & "活字文字を学習して、ユーザ辞書" & vbCrLf & "に学習結果を保存することで" & vbCrLf & "認識精度を向上させてゆくことが" & vbCrLf & "可能です。"
        '
        'mnuRect
        '
        Me.mnuRect.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRectDis, Me.mnuRecDisNo})
        Me.mnuRect.Name = "mnuRect"
        Me.mnuRect.Size = New System.Drawing.Size(65, 20)
        Me.mnuRect.Text = "認識範囲"
        '
        'mnuRectDis
        '
        Me.mnuRectDis.Name = "mnuRectDis"
        Me.mnuRectDis.Size = New System.Drawing.Size(190, 22)
        Me.mnuRectDis.Text = "認識範囲を表示"
        '
        'mnuRecDisNo
        '
        Me.mnuRecDisNo.Name = "mnuRecDisNo"
        Me.mnuRecDisNo.Size = New System.Drawing.Size(190, 22)
        Me.mnuRecDisNo.Text = "認識範囲の表示をしない"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stsb01, Me.stsb02, Me.stsb03, Me.stsb04})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 764)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(872, 22)
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stsb01
        '
        Me.stsb01.Name = "stsb01"
        Me.stsb01.Size = New System.Drawing.Size(138, 17)
        Me.stsb01.Text = "帳票ID：　　 　　　　　　　　　"
        '
        'stsb02
        '
        Me.stsb02.Name = "stsb02"
        Me.stsb02.Size = New System.Drawing.Size(152, 17)
        Me.stsb02.Text = "[イメージファイル名]　　　　　　　"
        '
        'stsb03
        '
        Me.stsb03.Name = "stsb03"
        Me.stsb03.Size = New System.Drawing.Size(165, 17)
        Me.stsb03.Text = "[項目：　　　　 ][属性：　　　　　　]"
        '
        'stsb04
        '
        Me.stsb04.Name = "stsb04"
        Me.stsb04.Size = New System.Drawing.Size(86, 17)
        Me.stsb04.Text = "マウス：　　　　　　"
        '
        'Pbtmp
        '
        Me.Pbtmp.Location = New System.Drawing.Point(571, 573)
        Me.Pbtmp.Name = "Pbtmp"
        Me.Pbtmp.Size = New System.Drawing.Size(100, 50)
        Me.Pbtmp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Pbtmp.TabIndex = 9
        Me.Pbtmp.TabStop = False
        Me.Pbtmp.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(872, 786)
        Me.Controls.Add(Me.Pbtmp)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "手書きOCR機能付　イメージデータエントリーシステム　OCRコーナーLite  2000-2010 All rights reseved サンプル工房"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Pbmain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.Pbtmp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveEntryText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAppFinish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOCR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stsb01 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents size100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents size50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents size25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pbmain As System.Windows.Forms.PictureBox
    Friend WithEvents mnuDoOcrAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOcrOne As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLearn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRectDis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRecDisNo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRotate180 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents stsb02 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stsb03 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stsb04 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Pbtmp As System.Windows.Forms.PictureBox
End Class
