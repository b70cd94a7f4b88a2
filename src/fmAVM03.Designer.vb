Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmAVM03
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

    '注意:  以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmAVM03))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.cmdUpDown = New System.Windows.Forms.Button()
        Me.fgTmp = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.pnlMenuType = New System.Windows.Forms.Panel()
        Me.cmdMenuType = New System.Windows.Forms.Button()
        Me.pnlMenuItem = New System.Windows.Forms.Panel()
        Me.cmdItemName = New System.Windows.Forms.Button()
        Me.picItemImg = New System.Windows.Forms.PictureBox()
        Me.pnlFunc = New System.Windows.Forms.Panel()
        Me.cmdLinePay = New System.Windows.Forms.Button()
        Me.cmdItemNote = New System.Windows.Forms.Button()
        Me.cmdClearItem = New System.Windows.Forms.Button()
        Me.cmdNextPage = New System.Windows.Forms.Button()
        Me.cmdMenuItem = New System.Windows.Forms.Button()
        Me.cmdClearAll = New System.Windows.Forms.Button()
        Me.cmdPayCheck = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlMain.SuspendLayout()
        CType(Me.fgTmp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMenuType.SuspendLayout()
        Me.pnlMenuItem.SuspendLayout()
        CType(Me.picItemImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFunc.SuspendLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.cmdUpDown)
        Me.pnlMain.Controls.Add(Me.fgTmp)
        Me.pnlMain.Controls.Add(Me.pnlMenuType)
        Me.pnlMain.Controls.Add(Me.cmdNextPage)
        Me.pnlMain.Controls.Add(Me.pnlMenuItem)
        Me.pnlMain.Controls.Add(Me.cmdClearAll)
        Me.pnlMain.Controls.Add(Me.cmdPayCheck)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(692, 766)
        Me.pnlMain.TabIndex = 3
        '
        'cmdUpDown
        '
        Me.cmdUpDown.BackgroundImage = CType(resources.GetObject("cmdUpDown.BackgroundImage"), System.Drawing.Image)
        Me.cmdUpDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdUpDown.FlatAppearance.BorderSize = 0
        Me.cmdUpDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdUpDown.Location = New System.Drawing.Point(188, 728)
        Me.cmdUpDown.Name = "cmdUpDown"
        Me.cmdUpDown.Size = New System.Drawing.Size(38, 35)
        Me.cmdUpDown.TabIndex = 84
        Me.cmdUpDown.UseVisualStyleBackColor = True
        '
        'fgTmp
        '
        Me.fgTmp.BackColorBkg = System.Drawing.Color.White
        Me.fgTmp.BackColorFixed = System.Drawing.Color.Black
        Me.fgTmp.ColumnInfo = "10,0,0,0,0,170,Columns:"
        Me.fgTmp.FixedCols = 0
        Me.fgTmp.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.fgTmp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fgTmp.ForeColorFixed = System.Drawing.SystemColors.ActiveCaptionText
        Me.fgTmp.GridColor = System.Drawing.Color.Black
        Me.fgTmp.GridColorFixed = System.Drawing.Color.Black
        Me.fgTmp.GridLines = C1.Win.C1FlexGrid.Classic.GridStyleSettings.flexGridNone
        Me.fgTmp.GridLinesFixed = C1.Win.C1FlexGrid.Classic.GridStyleSettings.flexGridNone
        Me.fgTmp.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.fgTmp.Location = New System.Drawing.Point(3, 617)
        Me.fgTmp.Name = "fgTmp"
        Me.fgTmp.NodeClosedPicture = Nothing
        Me.fgTmp.NodeOpenPicture = Nothing
        Me.fgTmp.OutlineCol = -1
        Me.fgTmp.RowHeightMin = 40
        Me.fgTmp.Rows = 1
        Me.fgTmp.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgTmp.Size = New System.Drawing.Size(420, 146)
        Me.fgTmp.StyleInfo = resources.GetString("fgTmp.StyleInfo")
        Me.fgTmp.TabIndex = 81
        Me.fgTmp.TreeColor = System.Drawing.Color.DarkGray
        '
        'pnlMenuType
        '
        Me.pnlMenuType.BackColor = System.Drawing.Color.White
        Me.pnlMenuType.Controls.Add(Me.cmdMenuType)
        Me.pnlMenuType.Location = New System.Drawing.Point(0, 0)
        Me.pnlMenuType.Name = "pnlMenuType"
        Me.pnlMenuType.Size = New System.Drawing.Size(690, 60)
        Me.pnlMenuType.TabIndex = 2
        '
        'cmdMenuType
        '
        Me.cmdMenuType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdMenuType.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdMenuType.Location = New System.Drawing.Point(3, 1)
        Me.cmdMenuType.Name = "cmdMenuType"
        Me.cmdMenuType.Size = New System.Drawing.Size(100, 59)
        Me.cmdMenuType.TabIndex = 78
        Me.cmdMenuType.Text = "MenuType"
        Me.cmdMenuType.UseVisualStyleBackColor = False
        '
        'pnlMenuItem
        '
        Me.pnlMenuItem.BackColor = System.Drawing.Color.White
        Me.pnlMenuItem.Controls.Add(Me.cmdItemName)
        Me.pnlMenuItem.Controls.Add(Me.picItemImg)
        Me.pnlMenuItem.Controls.Add(Me.pnlFunc)
        Me.pnlMenuItem.Controls.Add(Me.cmdMenuItem)
        Me.pnlMenuItem.Location = New System.Drawing.Point(0, 61)
        Me.pnlMenuItem.Name = "pnlMenuItem"
        Me.pnlMenuItem.Size = New System.Drawing.Size(690, 550)
        Me.pnlMenuItem.TabIndex = 1
        '
        'cmdItemName
        '
        Me.cmdItemName.BackColor = System.Drawing.Color.White
        Me.cmdItemName.FlatAppearance.BorderSize = 0
        Me.cmdItemName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdItemName.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdItemName.Location = New System.Drawing.Point(24, 198)
        Me.cmdItemName.Name = "cmdItemName"
        Me.cmdItemName.Size = New System.Drawing.Size(100, 40)
        Me.cmdItemName.TabIndex = 81
        Me.cmdItemName.TabStop = False
        Me.cmdItemName.Text = "MenuItem"
        Me.cmdItemName.UseVisualStyleBackColor = False
        '
        'picItemImg
        '
        Me.picItemImg.Location = New System.Drawing.Point(24, 88)
        Me.picItemImg.Name = "picItemImg"
        Me.picItemImg.Size = New System.Drawing.Size(106, 58)
        Me.picItemImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picItemImg.TabIndex = 80
        Me.picItemImg.TabStop = False
        '
        'pnlFunc
        '
        Me.pnlFunc.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlFunc.Controls.Add(Me.cmdLinePay)
        Me.pnlFunc.Controls.Add(Me.cmdItemNote)
        Me.pnlFunc.Controls.Add(Me.cmdClearItem)
        Me.pnlFunc.Location = New System.Drawing.Point(24, 496)
        Me.pnlFunc.Name = "pnlFunc"
        Me.pnlFunc.Size = New System.Drawing.Size(668, 51)
        Me.pnlFunc.TabIndex = 0
        Me.pnlFunc.Visible = False
        '
        'cmdLinePay
        '
        Me.cmdLinePay.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdLinePay.FlatAppearance.BorderSize = 0
        Me.cmdLinePay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLinePay.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdLinePay.Location = New System.Drawing.Point(471, 7)
        Me.cmdLinePay.Name = "cmdLinePay"
        Me.cmdLinePay.Size = New System.Drawing.Size(91, 58)
        Me.cmdLinePay.TabIndex = 86
        Me.cmdLinePay.TabStop = False
        Me.cmdLinePay.Text = "LinePay"
        Me.cmdLinePay.UseVisualStyleBackColor = False
        Me.cmdLinePay.Visible = False
        '
        'cmdItemNote
        '
        Me.cmdItemNote.BackColor = System.Drawing.Color.Aqua
        Me.cmdItemNote.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdItemNote.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdItemNote.Location = New System.Drawing.Point(11, 7)
        Me.cmdItemNote.Name = "cmdItemNote"
        Me.cmdItemNote.Size = New System.Drawing.Size(92, 45)
        Me.cmdItemNote.TabIndex = 85
        Me.cmdItemNote.TabStop = False
        Me.cmdItemNote.Text = "口味需求"
        Me.cmdItemNote.UseVisualStyleBackColor = False
        '
        'cmdClearItem
        '
        Me.cmdClearItem.BackColor = System.Drawing.Color.Aqua
        Me.cmdClearItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClearItem.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdClearItem.Location = New System.Drawing.Point(109, 9)
        Me.cmdClearItem.Name = "cmdClearItem"
        Me.cmdClearItem.Size = New System.Drawing.Size(83, 43)
        Me.cmdClearItem.TabIndex = 84
        Me.cmdClearItem.TabStop = False
        Me.cmdClearItem.Text = "刪除項目"
        Me.cmdClearItem.UseVisualStyleBackColor = False
        '
        'cmdNextPage
        '
        Me.cmdNextPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdNextPage.FlatAppearance.BorderSize = 0
        Me.cmdNextPage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdNextPage.Font = New System.Drawing.Font("微軟正黑體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdNextPage.Image = CType(resources.GetObject("cmdNextPage.Image"), System.Drawing.Image)
        Me.cmdNextPage.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdNextPage.Location = New System.Drawing.Point(626, 614)
        Me.cmdNextPage.Name = "cmdNextPage"
        Me.cmdNextPage.Size = New System.Drawing.Size(61, 48)
        Me.cmdNextPage.TabIndex = 81
        Me.cmdNextPage.TabStop = False
        Me.cmdNextPage.Text = "下頁"
        Me.cmdNextPage.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdNextPage.UseVisualStyleBackColor = False
        '
        'cmdMenuItem
        '
        Me.cmdMenuItem.BackColor = System.Drawing.Color.White
        Me.cmdMenuItem.FlatAppearance.BorderSize = 0
        Me.cmdMenuItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMenuItem.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdMenuItem.Location = New System.Drawing.Point(24, 152)
        Me.cmdMenuItem.Name = "cmdMenuItem"
        Me.cmdMenuItem.Size = New System.Drawing.Size(100, 40)
        Me.cmdMenuItem.TabIndex = 79
        Me.cmdMenuItem.TabStop = False
        Me.cmdMenuItem.Text = "MenuItem"
        Me.cmdMenuItem.UseVisualStyleBackColor = False
        '
        'cmdClearAll
        '
        Me.cmdClearAll.BackColor = System.Drawing.Color.White
        Me.cmdClearAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClearAll.Font = New System.Drawing.Font("微軟正黑體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdClearAll.Image = CType(resources.GetObject("cmdClearAll.Image"), System.Drawing.Image)
        Me.cmdClearAll.Location = New System.Drawing.Point(429, 636)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.Size = New System.Drawing.Size(59, 55)
        Me.cmdClearAll.TabIndex = 83
        Me.cmdClearAll.TabStop = False
        Me.cmdClearAll.UseVisualStyleBackColor = False
        '
        'cmdPayCheck
        '
        Me.cmdPayCheck.BackColor = System.Drawing.Color.White
        Me.cmdPayCheck.FlatAppearance.BorderSize = 0
        Me.cmdPayCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPayCheck.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdPayCheck.Image = CType(resources.GetObject("cmdPayCheck.Image"), System.Drawing.Image)
        Me.cmdPayCheck.Location = New System.Drawing.Point(495, 636)
        Me.cmdPayCheck.Name = "cmdPayCheck"
        Me.cmdPayCheck.Size = New System.Drawing.Size(112, 118)
        Me.cmdPayCheck.TabIndex = 80
        Me.cmdPayCheck.TabStop = False
        Me.cmdPayCheck.Text = "去結帳"
        Me.cmdPayCheck.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPayCheck.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(692, 58)
        Me.Panel1.TabIndex = 0
        '
        'C1SizerLight1
        '
        Me.C1SizerLight1.Enabled = False
        Me.C1SizerLight1.ResizeFonts = False
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        '
        'fmAVM03
        '
        Me.C1SizerLight1.SetAutoResize(Me, False)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(692, 766)
        Me.Controls.Add(Me.pnlMain)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.Name = "fmAVM03"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "fmMain"
        Me.pnlMain.ResumeLayout(False)
        CType(Me.fgTmp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMenuType.ResumeLayout(False)
        Me.pnlMenuItem.ResumeLayout(False)
        CType(Me.picItemImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFunc.ResumeLayout(False)
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlMenuType As System.Windows.Forms.Panel
    Friend WithEvents pnlMenuItem As System.Windows.Forms.Panel
    Friend WithEvents pnlFunc As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdMenuType As System.Windows.Forms.Button
    Friend WithEvents cmdMenuItem As System.Windows.Forms.Button
    Friend WithEvents cmdNextPage As System.Windows.Forms.Button
    Friend WithEvents cmdPayCheck As System.Windows.Forms.Button
    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents cmdClearItem As System.Windows.Forms.Button
    Friend WithEvents cmdClearAll As System.Windows.Forms.Button
    Friend WithEvents cmdItemNote As System.Windows.Forms.Button
    Friend WithEvents picItemImg As System.Windows.Forms.PictureBox
    Friend WithEvents cmdItemName As System.Windows.Forms.Button
    Friend WithEvents cmdLinePay As System.Windows.Forms.Button
    Friend WithEvents fgTmp As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents cmdUpDown As System.Windows.Forms.Button

End Class
