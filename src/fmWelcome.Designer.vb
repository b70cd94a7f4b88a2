<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmWelcome
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmWelcome))
        Me.picTop = New System.Windows.Forms.PictureBox()
        Me.cmdTblType1 = New System.Windows.Forms.Button()
        Me.cmdTblType2 = New System.Windows.Forms.Button()
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.lblExitL = New System.Windows.Forms.Label()
        Me.lblExitR = New System.Windows.Forms.Label()
        Me.cmdSysTest = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.cmdMPO_Pick1 = New System.Windows.Forms.Button()
        Me.cmdMPO_Pick2 = New System.Windows.Forms.Button()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.picBottom = New System.Windows.Forms.PictureBox()
        Me.lblinhere = New System.Windows.Forms.Label()
        Me.lblTogo = New System.Windows.Forms.Label()
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picTop
        '
        Me.picTop.Location = New System.Drawing.Point(-11, -7)
        Me.picTop.Name = "picTop"
        Me.picTop.Size = New System.Drawing.Size(728, 147)
        Me.picTop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picTop.TabIndex = 0
        Me.picTop.TabStop = False
        '
        'cmdTblType1
        '
        Me.cmdTblType1.BackColor = System.Drawing.Color.White
        Me.cmdTblType1.FlatAppearance.BorderSize = 0
        Me.cmdTblType1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTblType1.Font = New System.Drawing.Font("微軟正黑體", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdTblType1.Image = CType(resources.GetObject("cmdTblType1.Image"), System.Drawing.Image)
        Me.cmdTblType1.Location = New System.Drawing.Point(163, 286)
        Me.cmdTblType1.Name = "cmdTblType1"
        Me.cmdTblType1.Size = New System.Drawing.Size(171, 179)
        Me.cmdTblType1.TabIndex = 1
        Me.cmdTblType1.TabStop = False
        Me.cmdTblType1.Text = "內用"
        Me.cmdTblType1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTblType1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdTblType1.UseVisualStyleBackColor = False
        '
        'cmdTblType2
        '
        Me.cmdTblType2.BackColor = System.Drawing.Color.White
        Me.cmdTblType2.FlatAppearance.BorderSize = 0
        Me.cmdTblType2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTblType2.Font = New System.Drawing.Font("微軟正黑體", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdTblType2.Image = CType(resources.GetObject("cmdTblType2.Image"), System.Drawing.Image)
        Me.cmdTblType2.Location = New System.Drawing.Point(411, 286)
        Me.cmdTblType2.Name = "cmdTblType2"
        Me.cmdTblType2.Size = New System.Drawing.Size(141, 177)
        Me.cmdTblType2.TabIndex = 2
        Me.cmdTblType2.TabStop = False
        Me.cmdTblType2.Text = "外帶"
        Me.cmdTblType2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTblType2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdTblType2.UseVisualStyleBackColor = False
        '
        'lblExitL
        '
        Me.lblExitL.Location = New System.Drawing.Point(-18, 223)
        Me.lblExitL.Name = "lblExitL"
        Me.lblExitL.Size = New System.Drawing.Size(187, 46)
        Me.lblExitL.TabIndex = 5
        '
        'lblExitR
        '
        Me.lblExitR.Location = New System.Drawing.Point(477, 223)
        Me.lblExitR.Name = "lblExitR"
        Me.lblExitR.Size = New System.Drawing.Size(179, 46)
        Me.lblExitR.TabIndex = 6
        '
        'cmdSysTest
        '
        Me.cmdSysTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdSysTest.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdSysTest.Location = New System.Drawing.Point(294, 641)
        Me.cmdSysTest.Name = "cmdSysTest"
        Me.cmdSysTest.Size = New System.Drawing.Size(114, 41)
        Me.cmdSysTest.TabIndex = 7
        Me.cmdSysTest.TabStop = False
        Me.cmdSysTest.Text = "系統檢測"
        Me.cmdSysTest.UseVisualStyleBackColor = False
        Me.cmdSysTest.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(12, 648)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(118, 34)
        Me.lblVersion.TabIndex = 8
        Me.lblVersion.Text = "[R.1001]"
        Me.lblVersion.Visible = False
        '
        'cmdMPO_Pick1
        '
        Me.cmdMPO_Pick1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdMPO_Pick1.FlatAppearance.BorderSize = 0
        Me.cmdMPO_Pick1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMPO_Pick1.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdMPO_Pick1.Location = New System.Drawing.Point(146, 555)
        Me.cmdMPO_Pick1.Name = "cmdMPO_Pick1"
        Me.cmdMPO_Pick1.Size = New System.Drawing.Size(160, 61)
        Me.cmdMPO_Pick1.TabIndex = 9
        Me.cmdMPO_Pick1.TabStop = False
        Me.cmdMPO_Pick1.Text = "預點取貨(內用)"
        Me.cmdMPO_Pick1.UseVisualStyleBackColor = False
        Me.cmdMPO_Pick1.Visible = False
        '
        'cmdMPO_Pick2
        '
        Me.cmdMPO_Pick2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdMPO_Pick2.FlatAppearance.BorderSize = 0
        Me.cmdMPO_Pick2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMPO_Pick2.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdMPO_Pick2.Location = New System.Drawing.Point(397, 555)
        Me.cmdMPO_Pick2.Name = "cmdMPO_Pick2"
        Me.cmdMPO_Pick2.Size = New System.Drawing.Size(160, 61)
        Me.cmdMPO_Pick2.TabIndex = 10
        Me.cmdMPO_Pick2.TabStop = False
        Me.cmdMPO_Pick2.Text = "預點取貨(外賣)"
        Me.cmdMPO_Pick2.UseVisualStyleBackColor = False
        Me.cmdMPO_Pick2.Visible = False
        '
        'lblWelcome
        '
        Me.lblWelcome.Font = New System.Drawing.Font("微軟正黑體", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblWelcome.Location = New System.Drawing.Point(204, 200)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(328, 55)
        Me.lblWelcome.TabIndex = 11
        Me.lblWelcome.Text = "選擇用餐方式"
        Me.lblWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picBottom
        '
        Me.picBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picBottom.Location = New System.Drawing.Point(0, 553)
        Me.picBottom.Name = "picBottom"
        Me.picBottom.Size = New System.Drawing.Size(716, 147)
        Me.picBottom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBottom.TabIndex = 12
        Me.picBottom.TabStop = False
        '
        'lblinhere
        '
        Me.lblinhere.AutoSize = True
        Me.lblinhere.Font = New System.Drawing.Font("微軟正黑體", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblinhere.Location = New System.Drawing.Point(210, 517)
        Me.lblinhere.Name = "lblinhere"
        Me.lblinhere.Size = New System.Drawing.Size(0, 35)
        Me.lblinhere.TabIndex = 13
        '
        'lblTogo
        '
        Me.lblTogo.AutoSize = True
        Me.lblTogo.Font = New System.Drawing.Font("微軟正黑體", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblTogo.Location = New System.Drawing.Point(454, 428)
        Me.lblTogo.Name = "lblTogo"
        Me.lblTogo.Size = New System.Drawing.Size(0, 35)
        Me.lblTogo.TabIndex = 14
        '
        'fmWelcome
        '
        Me.C1SizerLight1.SetAutoResize(Me, True)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(716, 700)
        Me.Controls.Add(Me.lblTogo)
        Me.Controls.Add(Me.lblinhere)
        Me.Controls.Add(Me.picBottom)
        Me.Controls.Add(Me.lblWelcome)
        Me.Controls.Add(Me.cmdMPO_Pick2)
        Me.Controls.Add(Me.cmdMPO_Pick1)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.cmdSysTest)
        Me.Controls.Add(Me.lblExitR)
        Me.Controls.Add(Me.lblExitL)
        Me.Controls.Add(Me.cmdTblType2)
        Me.Controls.Add(Me.cmdTblType1)
        Me.Controls.Add(Me.picTop)
        Me.Name = "fmWelcome"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "fmWelcome"
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picTop As System.Windows.Forms.PictureBox
    Friend WithEvents cmdTblType1 As System.Windows.Forms.Button
    Friend WithEvents cmdTblType2 As System.Windows.Forms.Button
    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents lblExitL As System.Windows.Forms.Label
    Friend WithEvents lblExitR As System.Windows.Forms.Label
    Friend WithEvents cmdSysTest As System.Windows.Forms.Button
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents cmdMPO_Pick1 As System.Windows.Forms.Button
    Friend WithEvents cmdMPO_Pick2 As System.Windows.Forms.Button
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents picBottom As System.Windows.Forms.PictureBox
    Friend WithEvents lblinhere As System.Windows.Forms.Label
    Friend WithEvents lblTogo As System.Windows.Forms.Label
End Class
