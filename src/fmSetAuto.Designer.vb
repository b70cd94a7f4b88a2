<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmSetAuto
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

    '為 Windows Form 設計工具所需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblItemName = New System.Windows.Forms.Label()
        Me.txtSetQty = New System.Windows.Forms.TextBox()
        Me.cmdQty = New System.Windows.Forms.Button()
        Me.cmdQtyAdd1 = New System.Windows.Forms.Button()
        Me.cmdQtyMinus1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmdPageDown = New System.Windows.Forms.Button()
        Me.cmdPageUP = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdPrev = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.chkOrderS2 = New System.Windows.Forms.CheckBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.txtQty30 = New System.Windows.Forms.TextBox()
        Me.cmdItem30 = New System.Windows.Forms.Button()
        Me.txtQty29 = New System.Windows.Forms.TextBox()
        Me.cmdItem29 = New System.Windows.Forms.Button()
        Me.txtQty28 = New System.Windows.Forms.TextBox()
        Me.cmdItem28 = New System.Windows.Forms.Button()
        Me.txtQty27 = New System.Windows.Forms.TextBox()
        Me.cmdItem27 = New System.Windows.Forms.Button()
        Me.txtQty26 = New System.Windows.Forms.TextBox()
        Me.cmdItem26 = New System.Windows.Forms.Button()
        Me.txtQty25 = New System.Windows.Forms.TextBox()
        Me.cmdItem25 = New System.Windows.Forms.Button()
        Me.txtQty24 = New System.Windows.Forms.TextBox()
        Me.cmdItem24 = New System.Windows.Forms.Button()
        Me.txtQty23 = New System.Windows.Forms.TextBox()
        Me.cmdItem23 = New System.Windows.Forms.Button()
        Me.txtQty22 = New System.Windows.Forms.TextBox()
        Me.cmdItem22 = New System.Windows.Forms.Button()
        Me.txtQty21 = New System.Windows.Forms.TextBox()
        Me.cmdItem21 = New System.Windows.Forms.Button()
        Me.txtQty20 = New System.Windows.Forms.TextBox()
        Me.cmdItem20 = New System.Windows.Forms.Button()
        Me.txtQty19 = New System.Windows.Forms.TextBox()
        Me.cmdItem19 = New System.Windows.Forms.Button()
        Me.txtQty18 = New System.Windows.Forms.TextBox()
        Me.cmdItem18 = New System.Windows.Forms.Button()
        Me.txtQty17 = New System.Windows.Forms.TextBox()
        Me.cmdItem17 = New System.Windows.Forms.Button()
        Me.txtQty16 = New System.Windows.Forms.TextBox()
        Me.cmdItem16 = New System.Windows.Forms.Button()
        Me.txtQty15 = New System.Windows.Forms.TextBox()
        Me.cmdItem15 = New System.Windows.Forms.Button()
        Me.txtQty14 = New System.Windows.Forms.TextBox()
        Me.cmdItem14 = New System.Windows.Forms.Button()
        Me.txtQty13 = New System.Windows.Forms.TextBox()
        Me.cmdItem13 = New System.Windows.Forms.Button()
        Me.txtQty12 = New System.Windows.Forms.TextBox()
        Me.cmdItem12 = New System.Windows.Forms.Button()
        Me.txtQty11 = New System.Windows.Forms.TextBox()
        Me.cmdItem11 = New System.Windows.Forms.Button()
        Me.txtQty10 = New System.Windows.Forms.TextBox()
        Me.cmdItem10 = New System.Windows.Forms.Button()
        Me.txtQty09 = New System.Windows.Forms.TextBox()
        Me.cmdItem09 = New System.Windows.Forms.Button()
        Me.txtQty08 = New System.Windows.Forms.TextBox()
        Me.cmdItem08 = New System.Windows.Forms.Button()
        Me.txtQty07 = New System.Windows.Forms.TextBox()
        Me.cmdItem07 = New System.Windows.Forms.Button()
        Me.txtQty06 = New System.Windows.Forms.TextBox()
        Me.cmdItem06 = New System.Windows.Forms.Button()
        Me.txtQty05 = New System.Windows.Forms.TextBox()
        Me.cmdItem05 = New System.Windows.Forms.Button()
        Me.txtQty04 = New System.Windows.Forms.TextBox()
        Me.cmdItem04 = New System.Windows.Forms.Button()
        Me.txtQty03 = New System.Windows.Forms.TextBox()
        Me.cmdItem03 = New System.Windows.Forms.Button()
        Me.txtQty02 = New System.Windows.Forms.TextBox()
        Me.cmdItem02 = New System.Windows.Forms.Button()
        Me.txtQty01 = New System.Windows.Forms.TextBox()
        Me.cmdItem01 = New System.Windows.Forms.Button()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblItemName)
        Me.Panel1.Controls.Add(Me.txtSetQty)
        Me.Panel1.Controls.Add(Me.cmdQty)
        Me.Panel1.Controls.Add(Me.cmdQtyAdd1)
        Me.Panel1.Controls.Add(Me.cmdQtyMinus1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(616, 42)
        Me.Panel1.TabIndex = 0
        '
        'lblItemName
        '
        Me.lblItemName.AutoSize = True
        Me.lblItemName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblItemName.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblItemName.Location = New System.Drawing.Point(375, 11)
        Me.lblItemName.Name = "lblItemName"
        Me.lblItemName.Size = New System.Drawing.Size(89, 19)
        Me.lblItemName.TabIndex = 5
        Me.lblItemName.Text = "主餐名稱"
        '
        'txtSetQty
        '
        Me.txtSetQty.Location = New System.Drawing.Point(321, 7)
        Me.txtSetQty.Name = "txtSetQty"
        Me.txtSetQty.Size = New System.Drawing.Size(48, 27)
        Me.txtSetQty.TabIndex = 4
        '
        'cmdQty
        '
        Me.cmdQty.Location = New System.Drawing.Point(254, 6)
        Me.cmdQty.Name = "cmdQty"
        Me.cmdQty.Size = New System.Drawing.Size(61, 29)
        Me.cmdQty.TabIndex = 3
        Me.cmdQty.Text = "數量"
        Me.cmdQty.UseVisualStyleBackColor = True
        '
        'cmdQtyAdd1
        '
        Me.cmdQtyAdd1.Location = New System.Drawing.Point(187, 6)
        Me.cmdQtyAdd1.Name = "cmdQtyAdd1"
        Me.cmdQtyAdd1.Size = New System.Drawing.Size(61, 29)
        Me.cmdQtyAdd1.TabIndex = 2
        Me.cmdQtyAdd1.Text = "+1"
        Me.cmdQtyAdd1.UseVisualStyleBackColor = True
        '
        'cmdQtyMinus1
        '
        Me.cmdQtyMinus1.Location = New System.Drawing.Point(120, 6)
        Me.cmdQtyMinus1.Name = "cmdQtyMinus1"
        Me.cmdQtyMinus1.Size = New System.Drawing.Size(61, 29)
        Me.cmdQtyMinus1.TabIndex = 1
        Me.cmdQtyMinus1.Text = "-1"
        Me.cmdQtyMinus1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "套餐選項"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cmdPageDown)
        Me.Panel2.Controls.Add(Me.cmdPageUP)
        Me.Panel2.Controls.Add(Me.cmdOK)
        Me.Panel2.Controls.Add(Me.cmdNext)
        Me.Panel2.Controls.Add(Me.cmdPrev)
        Me.Panel2.Controls.Add(Me.cmdCancel)
        Me.Panel2.Controls.Add(Me.chkOrderS2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 461)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(616, 54)
        Me.Panel2.TabIndex = 1
        '
        'cmdPageDown
        '
        Me.cmdPageDown.Location = New System.Drawing.Point(368, 5)
        Me.cmdPageDown.Name = "cmdPageDown"
        Me.cmdPageDown.Size = New System.Drawing.Size(77, 45)
        Me.cmdPageDown.TabIndex = 8
        Me.cmdPageDown.Text = "下一頁"
        Me.cmdPageDown.UseVisualStyleBackColor = True
        '
        'cmdPageUP
        '
        Me.cmdPageUP.Location = New System.Drawing.Point(286, 5)
        Me.cmdPageUP.Name = "cmdPageUP"
        Me.cmdPageUP.Size = New System.Drawing.Size(77, 45)
        Me.cmdPageUP.TabIndex = 7
        Me.cmdPageUP.Text = "上一頁"
        Me.cmdPageUP.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(534, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(77, 45)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "確認"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(451, 5)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(77, 45)
        Me.cmdNext.TabIndex = 5
        Me.cmdNext.Text = "下一步"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdPrev
        '
        Me.cmdPrev.Location = New System.Drawing.Point(203, 5)
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.Size = New System.Drawing.Size(77, 45)
        Me.cmdPrev.TabIndex = 4
        Me.cmdPrev.Text = "上一步"
        Me.cmdPrev.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(120, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(77, 45)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "取消"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'chkOrderS2
        '
        Me.chkOrderS2.AutoSize = True
        Me.chkOrderS2.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.chkOrderS2.Location = New System.Drawing.Point(10, 13)
        Me.chkOrderS2.Name = "chkOrderS2"
        Me.chkOrderS2.Size = New System.Drawing.Size(104, 23)
        Me.chkOrderS2.TabIndex = 0
        Me.chkOrderS2.Text = "補點副餐"
        Me.chkOrderS2.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.txtQty30)
        Me.Panel6.Controls.Add(Me.cmdItem30)
        Me.Panel6.Controls.Add(Me.txtQty29)
        Me.Panel6.Controls.Add(Me.cmdItem29)
        Me.Panel6.Controls.Add(Me.txtQty28)
        Me.Panel6.Controls.Add(Me.cmdItem28)
        Me.Panel6.Controls.Add(Me.txtQty27)
        Me.Panel6.Controls.Add(Me.cmdItem27)
        Me.Panel6.Controls.Add(Me.txtQty26)
        Me.Panel6.Controls.Add(Me.cmdItem26)
        Me.Panel6.Controls.Add(Me.txtQty25)
        Me.Panel6.Controls.Add(Me.cmdItem25)
        Me.Panel6.Controls.Add(Me.txtQty24)
        Me.Panel6.Controls.Add(Me.cmdItem24)
        Me.Panel6.Controls.Add(Me.txtQty23)
        Me.Panel6.Controls.Add(Me.cmdItem23)
        Me.Panel6.Controls.Add(Me.txtQty22)
        Me.Panel6.Controls.Add(Me.cmdItem22)
        Me.Panel6.Controls.Add(Me.txtQty21)
        Me.Panel6.Controls.Add(Me.cmdItem21)
        Me.Panel6.Controls.Add(Me.txtQty20)
        Me.Panel6.Controls.Add(Me.cmdItem20)
        Me.Panel6.Controls.Add(Me.txtQty19)
        Me.Panel6.Controls.Add(Me.cmdItem19)
        Me.Panel6.Controls.Add(Me.txtQty18)
        Me.Panel6.Controls.Add(Me.cmdItem18)
        Me.Panel6.Controls.Add(Me.txtQty17)
        Me.Panel6.Controls.Add(Me.cmdItem17)
        Me.Panel6.Controls.Add(Me.txtQty16)
        Me.Panel6.Controls.Add(Me.cmdItem16)
        Me.Panel6.Controls.Add(Me.txtQty15)
        Me.Panel6.Controls.Add(Me.cmdItem15)
        Me.Panel6.Controls.Add(Me.txtQty14)
        Me.Panel6.Controls.Add(Me.cmdItem14)
        Me.Panel6.Controls.Add(Me.txtQty13)
        Me.Panel6.Controls.Add(Me.cmdItem13)
        Me.Panel6.Controls.Add(Me.txtQty12)
        Me.Panel6.Controls.Add(Me.cmdItem12)
        Me.Panel6.Controls.Add(Me.txtQty11)
        Me.Panel6.Controls.Add(Me.cmdItem11)
        Me.Panel6.Controls.Add(Me.txtQty10)
        Me.Panel6.Controls.Add(Me.cmdItem10)
        Me.Panel6.Controls.Add(Me.txtQty09)
        Me.Panel6.Controls.Add(Me.cmdItem09)
        Me.Panel6.Controls.Add(Me.txtQty08)
        Me.Panel6.Controls.Add(Me.cmdItem08)
        Me.Panel6.Controls.Add(Me.txtQty07)
        Me.Panel6.Controls.Add(Me.cmdItem07)
        Me.Panel6.Controls.Add(Me.txtQty06)
        Me.Panel6.Controls.Add(Me.cmdItem06)
        Me.Panel6.Controls.Add(Me.txtQty05)
        Me.Panel6.Controls.Add(Me.cmdItem05)
        Me.Panel6.Controls.Add(Me.txtQty04)
        Me.Panel6.Controls.Add(Me.cmdItem04)
        Me.Panel6.Controls.Add(Me.txtQty03)
        Me.Panel6.Controls.Add(Me.cmdItem03)
        Me.Panel6.Controls.Add(Me.txtQty02)
        Me.Panel6.Controls.Add(Me.cmdItem02)
        Me.Panel6.Controls.Add(Me.txtQty01)
        Me.Panel6.Controls.Add(Me.cmdItem01)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 42)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(616, 419)
        Me.Panel6.TabIndex = 13
        '
        'txtQty30
        '
        Me.txtQty30.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty30.ForeColor = System.Drawing.Color.Red
        Me.txtQty30.Location = New System.Drawing.Point(514, 376)
        Me.txtQty30.Name = "txtQty30"
        Me.txtQty30.Size = New System.Drawing.Size(98, 30)
        Me.txtQty30.TabIndex = 59
        Me.txtQty30.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem30
        '
        Me.cmdItem30.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem30.Location = New System.Drawing.Point(514, 328)
        Me.cmdItem30.Name = "cmdItem30"
        Me.cmdItem30.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem30.TabIndex = 58
        Me.cmdItem30.Text = "Button1"
        Me.cmdItem30.UseVisualStyleBackColor = False
        '
        'txtQty29
        '
        Me.txtQty29.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty29.ForeColor = System.Drawing.Color.Red
        Me.txtQty29.Location = New System.Drawing.Point(412, 376)
        Me.txtQty29.Name = "txtQty29"
        Me.txtQty29.Size = New System.Drawing.Size(98, 30)
        Me.txtQty29.TabIndex = 57
        Me.txtQty29.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem29
        '
        Me.cmdItem29.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem29.Location = New System.Drawing.Point(412, 328)
        Me.cmdItem29.Name = "cmdItem29"
        Me.cmdItem29.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem29.TabIndex = 56
        Me.cmdItem29.Text = "Button1"
        Me.cmdItem29.UseVisualStyleBackColor = False
        '
        'txtQty28
        '
        Me.txtQty28.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty28.ForeColor = System.Drawing.Color.Red
        Me.txtQty28.Location = New System.Drawing.Point(310, 376)
        Me.txtQty28.Name = "txtQty28"
        Me.txtQty28.Size = New System.Drawing.Size(98, 30)
        Me.txtQty28.TabIndex = 55
        Me.txtQty28.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem28
        '
        Me.cmdItem28.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem28.Location = New System.Drawing.Point(310, 328)
        Me.cmdItem28.Name = "cmdItem28"
        Me.cmdItem28.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem28.TabIndex = 54
        Me.cmdItem28.Text = "Button1"
        Me.cmdItem28.UseVisualStyleBackColor = False
        '
        'txtQty27
        '
        Me.txtQty27.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty27.ForeColor = System.Drawing.Color.Red
        Me.txtQty27.Location = New System.Drawing.Point(208, 376)
        Me.txtQty27.Name = "txtQty27"
        Me.txtQty27.Size = New System.Drawing.Size(98, 30)
        Me.txtQty27.TabIndex = 53
        Me.txtQty27.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem27
        '
        Me.cmdItem27.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem27.Location = New System.Drawing.Point(208, 328)
        Me.cmdItem27.Name = "cmdItem27"
        Me.cmdItem27.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem27.TabIndex = 52
        Me.cmdItem27.Text = "Button1"
        Me.cmdItem27.UseVisualStyleBackColor = False
        '
        'txtQty26
        '
        Me.txtQty26.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty26.ForeColor = System.Drawing.Color.Red
        Me.txtQty26.Location = New System.Drawing.Point(106, 376)
        Me.txtQty26.Name = "txtQty26"
        Me.txtQty26.Size = New System.Drawing.Size(98, 30)
        Me.txtQty26.TabIndex = 51
        Me.txtQty26.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem26
        '
        Me.cmdItem26.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem26.Location = New System.Drawing.Point(106, 329)
        Me.cmdItem26.Name = "cmdItem26"
        Me.cmdItem26.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem26.TabIndex = 50
        Me.cmdItem26.Text = "Button1"
        Me.cmdItem26.UseVisualStyleBackColor = False
        '
        'txtQty25
        '
        Me.txtQty25.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty25.ForeColor = System.Drawing.Color.Red
        Me.txtQty25.Location = New System.Drawing.Point(4, 376)
        Me.txtQty25.Name = "txtQty25"
        Me.txtQty25.Size = New System.Drawing.Size(98, 30)
        Me.txtQty25.TabIndex = 49
        Me.txtQty25.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem25
        '
        Me.cmdItem25.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem25.Location = New System.Drawing.Point(4, 328)
        Me.cmdItem25.Name = "cmdItem25"
        Me.cmdItem25.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem25.TabIndex = 48
        Me.cmdItem25.Text = "Button1"
        Me.cmdItem25.UseVisualStyleBackColor = False
        '
        'txtQty24
        '
        Me.txtQty24.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty24.ForeColor = System.Drawing.Color.Red
        Me.txtQty24.Location = New System.Drawing.Point(514, 295)
        Me.txtQty24.Name = "txtQty24"
        Me.txtQty24.Size = New System.Drawing.Size(98, 30)
        Me.txtQty24.TabIndex = 47
        Me.txtQty24.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem24
        '
        Me.cmdItem24.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem24.Location = New System.Drawing.Point(514, 247)
        Me.cmdItem24.Name = "cmdItem24"
        Me.cmdItem24.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem24.TabIndex = 46
        Me.cmdItem24.Text = "Button1"
        Me.cmdItem24.UseVisualStyleBackColor = False
        '
        'txtQty23
        '
        Me.txtQty23.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty23.ForeColor = System.Drawing.Color.Red
        Me.txtQty23.Location = New System.Drawing.Point(412, 295)
        Me.txtQty23.Name = "txtQty23"
        Me.txtQty23.Size = New System.Drawing.Size(98, 30)
        Me.txtQty23.TabIndex = 45
        Me.txtQty23.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem23
        '
        Me.cmdItem23.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem23.Location = New System.Drawing.Point(412, 247)
        Me.cmdItem23.Name = "cmdItem23"
        Me.cmdItem23.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem23.TabIndex = 44
        Me.cmdItem23.Text = "Button1"
        Me.cmdItem23.UseVisualStyleBackColor = False
        '
        'txtQty22
        '
        Me.txtQty22.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty22.ForeColor = System.Drawing.Color.Red
        Me.txtQty22.Location = New System.Drawing.Point(310, 295)
        Me.txtQty22.Name = "txtQty22"
        Me.txtQty22.Size = New System.Drawing.Size(98, 30)
        Me.txtQty22.TabIndex = 43
        Me.txtQty22.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem22
        '
        Me.cmdItem22.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem22.Location = New System.Drawing.Point(310, 247)
        Me.cmdItem22.Name = "cmdItem22"
        Me.cmdItem22.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem22.TabIndex = 42
        Me.cmdItem22.Text = "Button1"
        Me.cmdItem22.UseVisualStyleBackColor = False
        '
        'txtQty21
        '
        Me.txtQty21.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty21.ForeColor = System.Drawing.Color.Red
        Me.txtQty21.Location = New System.Drawing.Point(208, 295)
        Me.txtQty21.Name = "txtQty21"
        Me.txtQty21.Size = New System.Drawing.Size(98, 30)
        Me.txtQty21.TabIndex = 41
        Me.txtQty21.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem21
        '
        Me.cmdItem21.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem21.Location = New System.Drawing.Point(208, 247)
        Me.cmdItem21.Name = "cmdItem21"
        Me.cmdItem21.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem21.TabIndex = 40
        Me.cmdItem21.Text = "Button1"
        Me.cmdItem21.UseVisualStyleBackColor = False
        '
        'txtQty20
        '
        Me.txtQty20.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty20.ForeColor = System.Drawing.Color.Red
        Me.txtQty20.Location = New System.Drawing.Point(106, 295)
        Me.txtQty20.Name = "txtQty20"
        Me.txtQty20.Size = New System.Drawing.Size(98, 30)
        Me.txtQty20.TabIndex = 39
        Me.txtQty20.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem20
        '
        Me.cmdItem20.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem20.Location = New System.Drawing.Point(106, 248)
        Me.cmdItem20.Name = "cmdItem20"
        Me.cmdItem20.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem20.TabIndex = 38
        Me.cmdItem20.Text = "Button1"
        Me.cmdItem20.UseVisualStyleBackColor = False
        '
        'txtQty19
        '
        Me.txtQty19.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty19.ForeColor = System.Drawing.Color.Red
        Me.txtQty19.Location = New System.Drawing.Point(4, 295)
        Me.txtQty19.Name = "txtQty19"
        Me.txtQty19.Size = New System.Drawing.Size(98, 30)
        Me.txtQty19.TabIndex = 37
        Me.txtQty19.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem19
        '
        Me.cmdItem19.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem19.Location = New System.Drawing.Point(4, 247)
        Me.cmdItem19.Name = "cmdItem19"
        Me.cmdItem19.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem19.TabIndex = 36
        Me.cmdItem19.Text = "Button1"
        Me.cmdItem19.UseVisualStyleBackColor = False
        '
        'txtQty18
        '
        Me.txtQty18.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty18.ForeColor = System.Drawing.Color.Red
        Me.txtQty18.Location = New System.Drawing.Point(514, 214)
        Me.txtQty18.Name = "txtQty18"
        Me.txtQty18.Size = New System.Drawing.Size(98, 30)
        Me.txtQty18.TabIndex = 35
        Me.txtQty18.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem18
        '
        Me.cmdItem18.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem18.Location = New System.Drawing.Point(514, 166)
        Me.cmdItem18.Name = "cmdItem18"
        Me.cmdItem18.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem18.TabIndex = 34
        Me.cmdItem18.Text = "Button1"
        Me.cmdItem18.UseVisualStyleBackColor = False
        '
        'txtQty17
        '
        Me.txtQty17.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty17.ForeColor = System.Drawing.Color.Red
        Me.txtQty17.Location = New System.Drawing.Point(412, 214)
        Me.txtQty17.Name = "txtQty17"
        Me.txtQty17.Size = New System.Drawing.Size(98, 30)
        Me.txtQty17.TabIndex = 33
        Me.txtQty17.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem17
        '
        Me.cmdItem17.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem17.Location = New System.Drawing.Point(412, 166)
        Me.cmdItem17.Name = "cmdItem17"
        Me.cmdItem17.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem17.TabIndex = 32
        Me.cmdItem17.Text = "Button1"
        Me.cmdItem17.UseVisualStyleBackColor = False
        '
        'txtQty16
        '
        Me.txtQty16.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty16.ForeColor = System.Drawing.Color.Red
        Me.txtQty16.Location = New System.Drawing.Point(310, 214)
        Me.txtQty16.Name = "txtQty16"
        Me.txtQty16.Size = New System.Drawing.Size(98, 30)
        Me.txtQty16.TabIndex = 31
        Me.txtQty16.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem16
        '
        Me.cmdItem16.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem16.Location = New System.Drawing.Point(310, 166)
        Me.cmdItem16.Name = "cmdItem16"
        Me.cmdItem16.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem16.TabIndex = 30
        Me.cmdItem16.Text = "Button1"
        Me.cmdItem16.UseVisualStyleBackColor = False
        '
        'txtQty15
        '
        Me.txtQty15.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty15.ForeColor = System.Drawing.Color.Red
        Me.txtQty15.Location = New System.Drawing.Point(208, 214)
        Me.txtQty15.Name = "txtQty15"
        Me.txtQty15.Size = New System.Drawing.Size(98, 30)
        Me.txtQty15.TabIndex = 29
        Me.txtQty15.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem15
        '
        Me.cmdItem15.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem15.Location = New System.Drawing.Point(208, 166)
        Me.cmdItem15.Name = "cmdItem15"
        Me.cmdItem15.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem15.TabIndex = 28
        Me.cmdItem15.Text = "Button1"
        Me.cmdItem15.UseVisualStyleBackColor = False
        '
        'txtQty14
        '
        Me.txtQty14.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty14.ForeColor = System.Drawing.Color.Red
        Me.txtQty14.Location = New System.Drawing.Point(106, 214)
        Me.txtQty14.Name = "txtQty14"
        Me.txtQty14.Size = New System.Drawing.Size(98, 30)
        Me.txtQty14.TabIndex = 27
        Me.txtQty14.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem14
        '
        Me.cmdItem14.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem14.Location = New System.Drawing.Point(106, 167)
        Me.cmdItem14.Name = "cmdItem14"
        Me.cmdItem14.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem14.TabIndex = 26
        Me.cmdItem14.Text = "Button1"
        Me.cmdItem14.UseVisualStyleBackColor = False
        '
        'txtQty13
        '
        Me.txtQty13.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty13.ForeColor = System.Drawing.Color.Red
        Me.txtQty13.Location = New System.Drawing.Point(4, 214)
        Me.txtQty13.Name = "txtQty13"
        Me.txtQty13.Size = New System.Drawing.Size(98, 30)
        Me.txtQty13.TabIndex = 25
        Me.txtQty13.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem13
        '
        Me.cmdItem13.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem13.Location = New System.Drawing.Point(4, 166)
        Me.cmdItem13.Name = "cmdItem13"
        Me.cmdItem13.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem13.TabIndex = 24
        Me.cmdItem13.Text = "Button1"
        Me.cmdItem13.UseVisualStyleBackColor = False
        '
        'txtQty12
        '
        Me.txtQty12.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty12.ForeColor = System.Drawing.Color.Red
        Me.txtQty12.Location = New System.Drawing.Point(514, 133)
        Me.txtQty12.Name = "txtQty12"
        Me.txtQty12.Size = New System.Drawing.Size(98, 30)
        Me.txtQty12.TabIndex = 23
        Me.txtQty12.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem12
        '
        Me.cmdItem12.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem12.Location = New System.Drawing.Point(514, 85)
        Me.cmdItem12.Name = "cmdItem12"
        Me.cmdItem12.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem12.TabIndex = 22
        Me.cmdItem12.Text = "Button1"
        Me.cmdItem12.UseVisualStyleBackColor = False
        '
        'txtQty11
        '
        Me.txtQty11.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty11.ForeColor = System.Drawing.Color.Red
        Me.txtQty11.Location = New System.Drawing.Point(412, 133)
        Me.txtQty11.Name = "txtQty11"
        Me.txtQty11.Size = New System.Drawing.Size(98, 30)
        Me.txtQty11.TabIndex = 21
        Me.txtQty11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem11
        '
        Me.cmdItem11.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem11.Location = New System.Drawing.Point(412, 85)
        Me.cmdItem11.Name = "cmdItem11"
        Me.cmdItem11.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem11.TabIndex = 20
        Me.cmdItem11.Text = "Button1"
        Me.cmdItem11.UseVisualStyleBackColor = False
        '
        'txtQty10
        '
        Me.txtQty10.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty10.ForeColor = System.Drawing.Color.Red
        Me.txtQty10.Location = New System.Drawing.Point(310, 133)
        Me.txtQty10.Name = "txtQty10"
        Me.txtQty10.Size = New System.Drawing.Size(98, 30)
        Me.txtQty10.TabIndex = 19
        Me.txtQty10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem10
        '
        Me.cmdItem10.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem10.Location = New System.Drawing.Point(310, 85)
        Me.cmdItem10.Name = "cmdItem10"
        Me.cmdItem10.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem10.TabIndex = 18
        Me.cmdItem10.Text = "Button1"
        Me.cmdItem10.UseVisualStyleBackColor = False
        '
        'txtQty09
        '
        Me.txtQty09.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty09.ForeColor = System.Drawing.Color.Red
        Me.txtQty09.Location = New System.Drawing.Point(208, 133)
        Me.txtQty09.Name = "txtQty09"
        Me.txtQty09.Size = New System.Drawing.Size(98, 30)
        Me.txtQty09.TabIndex = 17
        Me.txtQty09.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem09
        '
        Me.cmdItem09.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem09.Location = New System.Drawing.Point(208, 85)
        Me.cmdItem09.Name = "cmdItem09"
        Me.cmdItem09.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem09.TabIndex = 16
        Me.cmdItem09.Text = "Button1"
        Me.cmdItem09.UseVisualStyleBackColor = False
        '
        'txtQty08
        '
        Me.txtQty08.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty08.ForeColor = System.Drawing.Color.Red
        Me.txtQty08.Location = New System.Drawing.Point(106, 133)
        Me.txtQty08.Name = "txtQty08"
        Me.txtQty08.Size = New System.Drawing.Size(98, 30)
        Me.txtQty08.TabIndex = 15
        Me.txtQty08.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem08
        '
        Me.cmdItem08.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem08.Location = New System.Drawing.Point(106, 86)
        Me.cmdItem08.Name = "cmdItem08"
        Me.cmdItem08.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem08.TabIndex = 14
        Me.cmdItem08.Text = "Button1"
        Me.cmdItem08.UseVisualStyleBackColor = False
        '
        'txtQty07
        '
        Me.txtQty07.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty07.ForeColor = System.Drawing.Color.Red
        Me.txtQty07.Location = New System.Drawing.Point(4, 133)
        Me.txtQty07.Name = "txtQty07"
        Me.txtQty07.Size = New System.Drawing.Size(98, 30)
        Me.txtQty07.TabIndex = 13
        Me.txtQty07.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem07
        '
        Me.cmdItem07.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem07.Location = New System.Drawing.Point(4, 85)
        Me.cmdItem07.Name = "cmdItem07"
        Me.cmdItem07.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem07.TabIndex = 12
        Me.cmdItem07.Text = "Button1"
        Me.cmdItem07.UseVisualStyleBackColor = False
        '
        'txtQty06
        '
        Me.txtQty06.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty06.ForeColor = System.Drawing.Color.Red
        Me.txtQty06.Location = New System.Drawing.Point(514, 52)
        Me.txtQty06.Name = "txtQty06"
        Me.txtQty06.Size = New System.Drawing.Size(98, 30)
        Me.txtQty06.TabIndex = 11
        Me.txtQty06.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem06
        '
        Me.cmdItem06.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem06.Location = New System.Drawing.Point(514, 4)
        Me.cmdItem06.Name = "cmdItem06"
        Me.cmdItem06.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem06.TabIndex = 10
        Me.cmdItem06.Text = "Button1"
        Me.cmdItem06.UseVisualStyleBackColor = False
        '
        'txtQty05
        '
        Me.txtQty05.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty05.ForeColor = System.Drawing.Color.Red
        Me.txtQty05.Location = New System.Drawing.Point(412, 52)
        Me.txtQty05.Name = "txtQty05"
        Me.txtQty05.Size = New System.Drawing.Size(98, 30)
        Me.txtQty05.TabIndex = 9
        Me.txtQty05.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem05
        '
        Me.cmdItem05.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem05.Location = New System.Drawing.Point(412, 4)
        Me.cmdItem05.Name = "cmdItem05"
        Me.cmdItem05.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem05.TabIndex = 8
        Me.cmdItem05.Text = "Button1"
        Me.cmdItem05.UseVisualStyleBackColor = False
        '
        'txtQty04
        '
        Me.txtQty04.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty04.ForeColor = System.Drawing.Color.Red
        Me.txtQty04.Location = New System.Drawing.Point(310, 52)
        Me.txtQty04.Name = "txtQty04"
        Me.txtQty04.Size = New System.Drawing.Size(98, 30)
        Me.txtQty04.TabIndex = 7
        Me.txtQty04.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem04
        '
        Me.cmdItem04.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem04.Location = New System.Drawing.Point(310, 4)
        Me.cmdItem04.Name = "cmdItem04"
        Me.cmdItem04.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem04.TabIndex = 6
        Me.cmdItem04.Text = "Button1"
        Me.cmdItem04.UseVisualStyleBackColor = False
        '
        'txtQty03
        '
        Me.txtQty03.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty03.ForeColor = System.Drawing.Color.Red
        Me.txtQty03.Location = New System.Drawing.Point(208, 52)
        Me.txtQty03.Name = "txtQty03"
        Me.txtQty03.Size = New System.Drawing.Size(98, 30)
        Me.txtQty03.TabIndex = 5
        Me.txtQty03.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem03
        '
        Me.cmdItem03.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem03.Location = New System.Drawing.Point(208, 4)
        Me.cmdItem03.Name = "cmdItem03"
        Me.cmdItem03.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem03.TabIndex = 4
        Me.cmdItem03.Text = "Button1"
        Me.cmdItem03.UseVisualStyleBackColor = False
        '
        'txtQty02
        '
        Me.txtQty02.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty02.ForeColor = System.Drawing.Color.Red
        Me.txtQty02.Location = New System.Drawing.Point(106, 52)
        Me.txtQty02.Name = "txtQty02"
        Me.txtQty02.Size = New System.Drawing.Size(98, 30)
        Me.txtQty02.TabIndex = 3
        Me.txtQty02.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem02
        '
        Me.cmdItem02.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem02.Location = New System.Drawing.Point(106, 5)
        Me.cmdItem02.Name = "cmdItem02"
        Me.cmdItem02.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem02.TabIndex = 2
        Me.cmdItem02.Text = "Button1"
        Me.cmdItem02.UseVisualStyleBackColor = False
        '
        'txtQty01
        '
        Me.txtQty01.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtQty01.ForeColor = System.Drawing.Color.Red
        Me.txtQty01.Location = New System.Drawing.Point(4, 52)
        Me.txtQty01.Name = "txtQty01"
        Me.txtQty01.Size = New System.Drawing.Size(98, 30)
        Me.txtQty01.TabIndex = 1
        Me.txtQty01.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdItem01
        '
        Me.cmdItem01.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItem01.Location = New System.Drawing.Point(4, 6)
        Me.cmdItem01.Name = "cmdItem01"
        Me.cmdItem01.Size = New System.Drawing.Size(98, 48)
        Me.cmdItem01.TabIndex = 0
        Me.cmdItem01.Text = "Button1"
        Me.cmdItem01.UseVisualStyleBackColor = False
        '
        'fmSetAuto
        '
        Me.AcceptButton = Me.cmdOK
        Me.C1SizerLight1.SetAutoResize(Me, True)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(616, 515)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fmSetAuto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "fmSetAuto"
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblItemName As System.Windows.Forms.Label
    Friend WithEvents txtSetQty As System.Windows.Forms.TextBox
    Friend WithEvents cmdQty As System.Windows.Forms.Button
    Friend WithEvents cmdQtyAdd1 As System.Windows.Forms.Button
    Friend WithEvents cmdQtyMinus1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdPageDown As System.Windows.Forms.Button
    Friend WithEvents cmdPageUP As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdPrev As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkOrderS2 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents txtQty30 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem30 As System.Windows.Forms.Button
    Friend WithEvents txtQty29 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem29 As System.Windows.Forms.Button
    Friend WithEvents txtQty28 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem28 As System.Windows.Forms.Button
    Friend WithEvents txtQty27 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem27 As System.Windows.Forms.Button
    Friend WithEvents txtQty26 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem26 As System.Windows.Forms.Button
    Friend WithEvents txtQty25 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem25 As System.Windows.Forms.Button
    Friend WithEvents txtQty24 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem24 As System.Windows.Forms.Button
    Friend WithEvents txtQty23 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem23 As System.Windows.Forms.Button
    Friend WithEvents txtQty22 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem22 As System.Windows.Forms.Button
    Friend WithEvents txtQty21 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem21 As System.Windows.Forms.Button
    Friend WithEvents txtQty20 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem20 As System.Windows.Forms.Button
    Friend WithEvents txtQty19 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem19 As System.Windows.Forms.Button
    Friend WithEvents txtQty18 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem18 As System.Windows.Forms.Button
    Friend WithEvents txtQty17 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem17 As System.Windows.Forms.Button
    Friend WithEvents txtQty16 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem16 As System.Windows.Forms.Button
    Friend WithEvents txtQty15 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem15 As System.Windows.Forms.Button
    Friend WithEvents txtQty14 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem14 As System.Windows.Forms.Button
    Friend WithEvents txtQty13 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem13 As System.Windows.Forms.Button
    Friend WithEvents txtQty12 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem12 As System.Windows.Forms.Button
    Friend WithEvents txtQty11 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem11 As System.Windows.Forms.Button
    Friend WithEvents txtQty10 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem10 As System.Windows.Forms.Button
    Friend WithEvents txtQty09 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem09 As System.Windows.Forms.Button
    Friend WithEvents txtQty08 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem08 As System.Windows.Forms.Button
    Friend WithEvents txtQty07 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem07 As System.Windows.Forms.Button
    Friend WithEvents txtQty06 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem06 As System.Windows.Forms.Button
    Friend WithEvents txtQty05 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem05 As System.Windows.Forms.Button
    Friend WithEvents txtQty04 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem04 As System.Windows.Forms.Button
    Friend WithEvents txtQty03 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem03 As System.Windows.Forms.Button
    Friend WithEvents txtQty02 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem02 As System.Windows.Forms.Button
    Friend WithEvents txtQty01 As System.Windows.Forms.TextBox
    Friend WithEvents cmdItem01 As System.Windows.Forms.Button
End Class
