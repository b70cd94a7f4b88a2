<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmPayMent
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmPayMent))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.cmdLinePay = New System.Windows.Forms.Button()
        Me.lblInvBNo = New System.Windows.Forms.Label()
        Me.lblCarrierCode = New System.Windows.Forms.Label()
        Me.lblTbl = New System.Windows.Forms.Label()
        Me.lblSubTotal = New System.Windows.Forms.Label()
        Me.cmdLoveCode = New System.Windows.Forms.Button()
        Me.cmdCashPay = New System.Windows.Forms.Button()
        Me.cmdUCardPay = New System.Windows.Forms.Button()
        Me.cmdCCardPay = New System.Windows.Forms.Button()
        Me.cmdInvBNo = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optCarrierType1 = New System.Windows.Forms.RadioButton()
        Me.optCarrierType0 = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCarrierCode = New System.Windows.Forms.Button()
        Me.txtLoveCode = New System.Windows.Forms.TextBox()
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.pnlBottom.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.lblMsg)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 721)
        Me.pnlBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(692, 41)
        Me.pnlBottom.TabIndex = 1
        '
        'lblMsg
        '
        Me.lblMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMsg.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMsg.Location = New System.Drawing.Point(3, 2)
        Me.lblMsg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(280, 35)
        Me.lblMsg.TabIndex = 12
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.cmdExit)
        Me.pnlMain.Controls.Add(Me.cmdLinePay)
        Me.pnlMain.Controls.Add(Me.lblInvBNo)
        Me.pnlMain.Controls.Add(Me.lblCarrierCode)
        Me.pnlMain.Controls.Add(Me.lblTbl)
        Me.pnlMain.Controls.Add(Me.lblSubTotal)
        Me.pnlMain.Controls.Add(Me.cmdLoveCode)
        Me.pnlMain.Controls.Add(Me.cmdCashPay)
        Me.pnlMain.Controls.Add(Me.cmdUCardPay)
        Me.pnlMain.Controls.Add(Me.cmdCCardPay)
        Me.pnlMain.Controls.Add(Me.cmdInvBNo)
        Me.pnlMain.Controls.Add(Me.GroupBox1)
        Me.pnlMain.Controls.Add(Me.cmdOK)
        Me.pnlMain.Controls.Add(Me.cmdCarrierCode)
        Me.pnlMain.Controls.Add(Me.txtLoveCode)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(692, 762)
        Me.pnlMain.TabIndex = 3
        '
        'cmdLinePay
        '
        Me.cmdLinePay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdLinePay.FlatAppearance.BorderSize = 0
        Me.cmdLinePay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLinePay.Font = New System.Drawing.Font("微軟正黑體", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdLinePay.Image = CType(resources.GetObject("cmdLinePay.Image"), System.Drawing.Image)
        Me.cmdLinePay.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmdLinePay.Location = New System.Drawing.Point(360, 419)
        Me.cmdLinePay.Name = "cmdLinePay"
        Me.cmdLinePay.Size = New System.Drawing.Size(124, 75)
        Me.cmdLinePay.TabIndex = 97
        Me.cmdLinePay.TabStop = False
        Me.cmdLinePay.Text = "Line付款"
        Me.cmdLinePay.UseVisualStyleBackColor = False
        '
        'lblInvBNo
        '
        Me.lblInvBNo.BackColor = System.Drawing.Color.White
        Me.lblInvBNo.Font = New System.Drawing.Font("微軟正黑體", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblInvBNo.ForeColor = System.Drawing.Color.Navy
        Me.lblInvBNo.Location = New System.Drawing.Point(415, 304)
        Me.lblInvBNo.Name = "lblInvBNo"
        Me.lblInvBNo.Size = New System.Drawing.Size(162, 39)
        Me.lblInvBNo.TabIndex = 96
        Me.lblInvBNo.Text = "12345678"
        Me.lblInvBNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCarrierCode
        '
        Me.lblCarrierCode.BackColor = System.Drawing.Color.White
        Me.lblCarrierCode.Font = New System.Drawing.Font("微軟正黑體", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblCarrierCode.ForeColor = System.Drawing.Color.Navy
        Me.lblCarrierCode.Location = New System.Drawing.Point(113, 304)
        Me.lblCarrierCode.Name = "lblCarrierCode"
        Me.lblCarrierCode.Size = New System.Drawing.Size(162, 39)
        Me.lblCarrierCode.TabIndex = 95
        Me.lblCarrierCode.Text = "1234567890"
        Me.lblCarrierCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTbl
        '
        Me.lblTbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblTbl.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTbl.ForeColor = System.Drawing.Color.Navy
        Me.lblTbl.Location = New System.Drawing.Point(195, 134)
        Me.lblTbl.Name = "lblTbl"
        Me.lblTbl.Size = New System.Drawing.Size(135, 46)
        Me.lblTbl.TabIndex = 93
        Me.lblTbl.Text = "應付金額:"
        Me.lblTbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSubTotal
        '
        Me.lblSubTotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblSubTotal.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubTotal.Location = New System.Drawing.Point(332, 134)
        Me.lblSubTotal.Name = "lblSubTotal"
        Me.lblSubTotal.Size = New System.Drawing.Size(106, 47)
        Me.lblSubTotal.TabIndex = 94
        Me.lblSubTotal.Text = "1,500"
        Me.lblSubTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdLoveCode
        '
        Me.cmdLoveCode.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdLoveCode.FlatAppearance.BorderSize = 0
        Me.cmdLoveCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLoveCode.Location = New System.Drawing.Point(221, 32)
        Me.cmdLoveCode.Name = "cmdLoveCode"
        Me.cmdLoveCode.Size = New System.Drawing.Size(101, 42)
        Me.cmdLoveCode.TabIndex = 20
        Me.cmdLoveCode.Text = "愛心碼"
        Me.cmdLoveCode.UseVisualStyleBackColor = False
        Me.cmdLoveCode.Visible = False
        '
        'cmdCashPay
        '
        Me.cmdCashPay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdCashPay.FlatAppearance.BorderSize = 0
        Me.cmdCashPay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCashPay.Font = New System.Drawing.Font("微軟正黑體", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdCashPay.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmdCashPay.Location = New System.Drawing.Point(499, 419)
        Me.cmdCashPay.Name = "cmdCashPay"
        Me.cmdCashPay.Size = New System.Drawing.Size(124, 75)
        Me.cmdCashPay.TabIndex = 19
        Me.cmdCashPay.TabStop = False
        Me.cmdCashPay.Text = "現金"
        Me.cmdCashPay.UseVisualStyleBackColor = False
        '
        'cmdUCardPay
        '
        Me.cmdUCardPay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdUCardPay.FlatAppearance.BorderSize = 0
        Me.cmdUCardPay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdUCardPay.Font = New System.Drawing.Font("微軟正黑體", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdUCardPay.Image = CType(resources.GetObject("cmdUCardPay.Image"), System.Drawing.Image)
        Me.cmdUCardPay.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmdUCardPay.Location = New System.Drawing.Point(221, 419)
        Me.cmdUCardPay.Name = "cmdUCardPay"
        Me.cmdUCardPay.Size = New System.Drawing.Size(124, 75)
        Me.cmdUCardPay.TabIndex = 18
        Me.cmdUCardPay.TabStop = False
        Me.cmdUCardPay.Text = "悠遊卡"
        Me.cmdUCardPay.UseVisualStyleBackColor = False
        '
        'cmdCCardPay
        '
        Me.cmdCCardPay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdCCardPay.FlatAppearance.BorderSize = 0
        Me.cmdCCardPay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCCardPay.Font = New System.Drawing.Font("微軟正黑體", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdCCardPay.Image = CType(resources.GetObject("cmdCCardPay.Image"), System.Drawing.Image)
        Me.cmdCCardPay.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmdCCardPay.Location = New System.Drawing.Point(82, 419)
        Me.cmdCCardPay.Name = "cmdCCardPay"
        Me.cmdCCardPay.Size = New System.Drawing.Size(124, 75)
        Me.cmdCCardPay.TabIndex = 17
        Me.cmdCCardPay.TabStop = False
        Me.cmdCCardPay.Text = "信用卡"
        Me.cmdCCardPay.UseVisualStyleBackColor = False
        '
        'cmdInvBNo
        '
        Me.cmdInvBNo.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdInvBNo.FlatAppearance.BorderSize = 0
        Me.cmdInvBNo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdInvBNo.Font = New System.Drawing.Font("微軟正黑體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdInvBNo.Location = New System.Drawing.Point(447, 233)
        Me.cmdInvBNo.Name = "cmdInvBNo"
        Me.cmdInvBNo.Size = New System.Drawing.Size(101, 65)
        Me.cmdInvBNo.TabIndex = 14
        Me.cmdInvBNo.TabStop = False
        Me.cmdInvBNo.Text = "統一編號"
        Me.cmdInvBNo.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optCarrierType1)
        Me.GroupBox1.Controls.Add(Me.optCarrierType0)
        Me.GroupBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(562, 667)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(309, 83)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "載具類型"
        Me.GroupBox1.Visible = False
        '
        'optCarrierType1
        '
        Me.optCarrierType1.AutoSize = True
        Me.optCarrierType1.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.optCarrierType1.ForeColor = System.Drawing.Color.Black
        Me.optCarrierType1.Location = New System.Drawing.Point(167, 37)
        Me.optCarrierType1.Name = "optCarrierType1"
        Me.optCarrierType1.Size = New System.Drawing.Size(111, 21)
        Me.optCarrierType1.TabIndex = 15
        Me.optCarrierType1.TabStop = True
        Me.optCarrierType1.Text = "自然人憑證"
        Me.optCarrierType1.UseVisualStyleBackColor = True
        '
        'optCarrierType0
        '
        Me.optCarrierType0.AutoSize = True
        Me.optCarrierType0.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.optCarrierType0.ForeColor = System.Drawing.Color.Black
        Me.optCarrierType0.Location = New System.Drawing.Point(34, 37)
        Me.optCarrierType0.Name = "optCarrierType0"
        Me.optCarrierType0.Size = New System.Drawing.Size(94, 21)
        Me.optCarrierType0.TabIndex = 14
        Me.optCarrierType0.TabStop = True
        Me.optCarrierType0.Text = "手機條碼"
        Me.optCarrierType0.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.LightGray
        Me.cmdOK.FlatAppearance.BorderSize = 0
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(562, 644)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(104, 54)
        Me.cmdOK.TabIndex = 12
        Me.cmdOK.Text = "確認"
        Me.cmdOK.UseVisualStyleBackColor = False
        Me.cmdOK.Visible = False
        '
        'cmdCarrierCode
        '
        Me.cmdCarrierCode.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdCarrierCode.FlatAppearance.BorderSize = 0
        Me.cmdCarrierCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCarrierCode.Font = New System.Drawing.Font("微軟正黑體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdCarrierCode.Location = New System.Drawing.Point(144, 233)
        Me.cmdCarrierCode.Name = "cmdCarrierCode"
        Me.cmdCarrierCode.Size = New System.Drawing.Size(101, 65)
        Me.cmdCarrierCode.TabIndex = 1
        Me.cmdCarrierCode.TabStop = False
        Me.cmdCarrierCode.Text = "載具號碼"
        Me.cmdCarrierCode.UseVisualStyleBackColor = False
        '
        'txtLoveCode
        '
        Me.txtLoveCode.BackColor = System.Drawing.SystemColors.Info
        Me.txtLoveCode.Font = New System.Drawing.Font("新細明體", 14.25!)
        Me.txtLoveCode.Location = New System.Drawing.Point(326, 39)
        Me.txtLoveCode.Name = "txtLoveCode"
        Me.txtLoveCode.Size = New System.Drawing.Size(128, 30)
        Me.txtLoveCode.TabIndex = 8
        Me.txtLoveCode.Visible = False
        '
        'C1SizerLight1
        '
        Me.C1SizerLight1.Enabled = False
        Me.C1SizerLight1.ResizeFonts = False
        '
        'Timer1
        '
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.Color.White
        Me.cmdExit.FlatAppearance.BorderSize = 0
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExit.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdExit.Image = CType(resources.GetObject("cmdExit.Image"), System.Drawing.Image)
        Me.cmdExit.Location = New System.Drawing.Point(49, 606)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(89, 79)
        Me.cmdExit.TabIndex = 99
        Me.cmdExit.TabStop = False
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'fmPayMent
        '
        Me.C1SizerLight1.SetAutoResize(Me, False)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(692, 762)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlMain)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.Name = "fmPayMent"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cmdCarrierCode As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optCarrierType1 As System.Windows.Forms.RadioButton
    Friend WithEvents optCarrierType0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtLoveCode As System.Windows.Forms.TextBox
    Friend WithEvents cmdInvBNo As System.Windows.Forms.Button
    Friend WithEvents cmdCashPay As System.Windows.Forms.Button
    Friend WithEvents cmdUCardPay As System.Windows.Forms.Button
    Friend WithEvents cmdCCardPay As System.Windows.Forms.Button
    Friend WithEvents cmdLoveCode As System.Windows.Forms.Button
    Friend WithEvents lblTbl As System.Windows.Forms.Label
    Friend WithEvents lblSubTotal As System.Windows.Forms.Label
    Friend WithEvents lblInvBNo As System.Windows.Forms.Label
    Friend WithEvents lblCarrierCode As System.Windows.Forms.Label
    Friend WithEvents cmdLinePay As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
End Class
