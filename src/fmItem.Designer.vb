<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmItem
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmItem))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlItem = New System.Windows.Forms.Panel()
        Me.lblQty = New System.Windows.Forms.Button()
        Me.cmdN05 = New System.Windows.Forms.Button()
        Me.cmdN04 = New System.Windows.Forms.Button()
        Me.cmdN03 = New System.Windows.Forms.Button()
        Me.cmdN02 = New System.Windows.Forms.Button()
        Me.cmdN01 = New System.Windows.Forms.Button()
        Me.lblItemDscp = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtItemDscp = New System.Windows.Forms.TextBox()
        Me.picItemImg = New System.Windows.Forms.PictureBox()
        Me.txtItemNote = New System.Windows.Forms.TextBox()
        Me.cmdItemNote = New System.Windows.Forms.Button()
        Me.lbl01 = New System.Windows.Forms.Label()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdMinus = New System.Windows.Forms.Button()
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.pnlMain.SuspendLayout()
        Me.pnlItem.SuspendLayout()
        CType(Me.picItemImg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.pnlItem)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(640, 662)
        Me.pnlMain.TabIndex = 3
        '
        'pnlItem
        '
        Me.pnlItem.BackColor = System.Drawing.Color.White
        Me.pnlItem.Controls.Add(Me.cmdExit)
        Me.pnlItem.Controls.Add(Me.lblQty)
        Me.pnlItem.Controls.Add(Me.cmdN05)
        Me.pnlItem.Controls.Add(Me.cmdN04)
        Me.pnlItem.Controls.Add(Me.cmdN03)
        Me.pnlItem.Controls.Add(Me.cmdN02)
        Me.pnlItem.Controls.Add(Me.cmdN01)
        Me.pnlItem.Controls.Add(Me.lblItemDscp)
        Me.pnlItem.Controls.Add(Me.cmdOK)
        Me.pnlItem.Controls.Add(Me.txtItemDscp)
        Me.pnlItem.Controls.Add(Me.picItemImg)
        Me.pnlItem.Controls.Add(Me.txtItemNote)
        Me.pnlItem.Controls.Add(Me.cmdItemNote)
        Me.pnlItem.Controls.Add(Me.lbl01)
        Me.pnlItem.Controls.Add(Me.cmdAdd)
        Me.pnlItem.Controls.Add(Me.cmdMinus)
        Me.pnlItem.Location = New System.Drawing.Point(1, 1)
        Me.pnlItem.Name = "pnlItem"
        Me.pnlItem.Size = New System.Drawing.Size(639, 658)
        Me.pnlItem.TabIndex = 0
        '
        'lblQty
        '
        Me.lblQty.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblQty.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblQty.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQty.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblQty.Location = New System.Drawing.Point(478, 406)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.Size = New System.Drawing.Size(81, 51)
        Me.lblQty.TabIndex = 91
        Me.lblQty.TabStop = False
        Me.lblQty.Text = "1"
        Me.lblQty.UseVisualStyleBackColor = False
        '
        'cmdN05
        '
        Me.cmdN05.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdN05.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdN05.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdN05.ForeColor = System.Drawing.Color.White
        Me.cmdN05.Location = New System.Drawing.Point(388, 407)
        Me.cmdN05.Name = "cmdN05"
        Me.cmdN05.Size = New System.Drawing.Size(74, 51)
        Me.cmdN05.TabIndex = 90
        Me.cmdN05.TabStop = False
        Me.cmdN05.Text = "5"
        Me.cmdN05.UseVisualStyleBackColor = False
        '
        'cmdN04
        '
        Me.cmdN04.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdN04.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdN04.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdN04.ForeColor = System.Drawing.Color.White
        Me.cmdN04.Location = New System.Drawing.Point(314, 407)
        Me.cmdN04.Name = "cmdN04"
        Me.cmdN04.Size = New System.Drawing.Size(74, 51)
        Me.cmdN04.TabIndex = 89
        Me.cmdN04.TabStop = False
        Me.cmdN04.Text = "4"
        Me.cmdN04.UseVisualStyleBackColor = False
        '
        'cmdN03
        '
        Me.cmdN03.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdN03.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdN03.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdN03.ForeColor = System.Drawing.Color.White
        Me.cmdN03.Location = New System.Drawing.Point(240, 407)
        Me.cmdN03.Name = "cmdN03"
        Me.cmdN03.Size = New System.Drawing.Size(74, 51)
        Me.cmdN03.TabIndex = 88
        Me.cmdN03.TabStop = False
        Me.cmdN03.Text = "3"
        Me.cmdN03.UseVisualStyleBackColor = False
        '
        'cmdN02
        '
        Me.cmdN02.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdN02.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdN02.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdN02.ForeColor = System.Drawing.Color.White
        Me.cmdN02.Location = New System.Drawing.Point(166, 407)
        Me.cmdN02.Name = "cmdN02"
        Me.cmdN02.Size = New System.Drawing.Size(74, 51)
        Me.cmdN02.TabIndex = 87
        Me.cmdN02.TabStop = False
        Me.cmdN02.Text = "2"
        Me.cmdN02.UseVisualStyleBackColor = False
        '
        'cmdN01
        '
        Me.cmdN01.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdN01.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdN01.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdN01.ForeColor = System.Drawing.Color.White
        Me.cmdN01.Location = New System.Drawing.Point(92, 407)
        Me.cmdN01.Name = "cmdN01"
        Me.cmdN01.Size = New System.Drawing.Size(74, 51)
        Me.cmdN01.TabIndex = 86
        Me.cmdN01.TabStop = False
        Me.cmdN01.Text = "1"
        Me.cmdN01.UseVisualStyleBackColor = False
        '
        'lblItemDscp
        '
        Me.lblItemDscp.Font = New System.Drawing.Font("微軟正黑體", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblItemDscp.ForeColor = System.Drawing.Color.Black
        Me.lblItemDscp.Location = New System.Drawing.Point(285, 56)
        Me.lblItemDscp.Name = "lblItemDscp"
        Me.lblItemDscp.Size = New System.Drawing.Size(338, 34)
        Me.lblItemDscp.TabIndex = 85
        Me.lblItemDscp.Text = "供保雞丁 $90"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.White
        Me.cmdOK.FlatAppearance.BorderSize = 0
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
        Me.cmdOK.Location = New System.Drawing.Point(189, 489)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(206, 74)
        Me.cmdOK.TabIndex = 84
        Me.cmdOK.Text = "確定"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'txtItemDscp
        '
        Me.txtItemDscp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtItemDscp.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtItemDscp.Location = New System.Drawing.Point(2, 571)
        Me.txtItemDscp.Multiline = True
        Me.txtItemDscp.Name = "txtItemDscp"
        Me.txtItemDscp.Size = New System.Drawing.Size(405, 51)
        Me.txtItemDscp.TabIndex = 82
        Me.txtItemDscp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtItemDscp.Visible = False
        '
        'picItemImg
        '
        Me.picItemImg.Location = New System.Drawing.Point(47, 40)
        Me.picItemImg.Name = "picItemImg"
        Me.picItemImg.Size = New System.Drawing.Size(217, 175)
        Me.picItemImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picItemImg.TabIndex = 81
        Me.picItemImg.TabStop = False
        Me.picItemImg.Visible = False
        '
        'txtItemNote
        '
        Me.txtItemNote.Font = New System.Drawing.Font("新細明體", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.txtItemNote.Location = New System.Drawing.Point(201, 586)
        Me.txtItemNote.Name = "txtItemNote"
        Me.txtItemNote.Size = New System.Drawing.Size(410, 36)
        Me.txtItemNote.TabIndex = 13
        Me.txtItemNote.Visible = False
        '
        'cmdItemNote
        '
        Me.cmdItemNote.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdItemNote.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdItemNote.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdItemNote.Location = New System.Drawing.Point(57, 605)
        Me.cmdItemNote.Name = "cmdItemNote"
        Me.cmdItemNote.Size = New System.Drawing.Size(103, 45)
        Me.cmdItemNote.TabIndex = 12
        Me.cmdItemNote.TabStop = False
        Me.cmdItemNote.Text = "口味要求"
        Me.cmdItemNote.UseVisualStyleBackColor = False
        Me.cmdItemNote.Visible = False
        '
        'lbl01
        '
        Me.lbl01.AutoSize = True
        Me.lbl01.Font = New System.Drawing.Font("微軟正黑體", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lbl01.ForeColor = System.Drawing.Color.Black
        Me.lbl01.Location = New System.Drawing.Point(11, 421)
        Me.lbl01.Name = "lbl01"
        Me.lbl01.Size = New System.Drawing.Size(75, 37)
        Me.lbl01.TabIndex = 10
        Me.lbl01.Text = "數量"
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.Color.White
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAdd.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.Location = New System.Drawing.Point(578, 407)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(49, 51)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.TabStop = False
        Me.cmdAdd.Text = "+"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdMinus
        '
        Me.cmdMinus.BackColor = System.Drawing.Color.White
        Me.cmdMinus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMinus.Font = New System.Drawing.Font("Arial", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMinus.Location = New System.Drawing.Point(146, 595)
        Me.cmdMinus.Name = "cmdMinus"
        Me.cmdMinus.Size = New System.Drawing.Size(83, 51)
        Me.cmdMinus.TabIndex = 0
        Me.cmdMinus.TabStop = False
        Me.cmdMinus.Text = "-"
        Me.cmdMinus.UseVisualStyleBackColor = False
        Me.cmdMinus.Visible = False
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
        Me.cmdExit.Location = New System.Drawing.Point(18, 484)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(89, 79)
        Me.cmdExit.TabIndex = 99
        Me.cmdExit.TabStop = False
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'fmItem
        '
        Me.C1SizerLight1.SetAutoResize(Me, False)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(640, 662)
        Me.Controls.Add(Me.pnlMain)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fmItem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.pnlMain.ResumeLayout(False)
        Me.pnlItem.ResumeLayout(False)
        Me.pnlItem.PerformLayout()
        CType(Me.picItemImg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pnlItem As System.Windows.Forms.Panel
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdMinus As System.Windows.Forms.Button
    Friend WithEvents lbl01 As System.Windows.Forms.Label
    Friend WithEvents cmdItemNote As System.Windows.Forms.Button
    Friend WithEvents txtItemNote As System.Windows.Forms.TextBox
    Friend WithEvents txtItemDscp As System.Windows.Forms.TextBox
    Friend WithEvents picItemImg As System.Windows.Forms.PictureBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblItemDscp As System.Windows.Forms.Label
    Friend WithEvents cmdN05 As System.Windows.Forms.Button
    Friend WithEvents cmdN04 As System.Windows.Forms.Button
    Friend WithEvents cmdN03 As System.Windows.Forms.Button
    Friend WithEvents cmdN02 As System.Windows.Forms.Button
    Friend WithEvents cmdN01 As System.Windows.Forms.Button
    Friend WithEvents lblQty As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
End Class
