Public Class fmSetInvoice
    Inherits System.Windows.Forms.Form
    ' === 輸入買方統一編號 ===
    Friend WithEvents lblMsg As Label
    Friend WithEvents txtBNo As TextBox
    Friend WithEvents cmdBack As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdExit As Button

    ''' <summary>
    ''' The buyer's tax ID: 8 digits, or empty for none. psBNo is written only on OK; cancel
    ''' returns False.
    ''' </summary>
    Public Function ShowForm(ByRef psBNo As String) As Boolean
        On Error GoTo ErrorHand
        lblMsg.Text = "請輸入統一編號8碼, 不需要請直接按[確認]"
        txtBNo.Text = psBNo
        Me.ActiveControl = txtBNo
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            psBNo = txtBNo.Text
            ShowForm = True
        End If
        Exit Function
ErrorHand:
        ErrorSave("fmSetInvoice.ShowForm", "")
        Resume Next
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If txtBNo.Text <> "" And Not txtBNo.Text Like "########" Then
            lblMsg.Text = "統一編號須為8碼數字"
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdNum_Click(ByVal sender As Object, ByVal e As EventArgs)
        If txtBNo.Text.Length < 8 Then txtBNo.Text = txtBNo.Text & CType(sender, Button).Text
    End Sub

    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBack.Click
        If txtBNo.Text <> "" Then txtBNo.Text = Strings.Left(txtBNo.Text, txtBNo.Text.Length - 1)
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim oFont As New Font("新細明體", 20.25!, FontStyle.Bold, GraphicsUnit.Point, CType(136, Byte))
        lblMsg = New Label()
        txtBNo = New TextBox()
        lblMsg.BackColor = Color.FromArgb(255, 255, 192)
        lblMsg.Font = New Font("微軟正黑體", 15.75!, FontStyle.Regular, GraphicsUnit.Point, CType(136, Byte))
        lblMsg.Location = New Point(10, 8)
        lblMsg.Size = New Size(460, 60)
        lblMsg.TextAlign = ContentAlignment.MiddleCenter
        txtBNo.Font = New Font("新細明體", 36.0!, FontStyle.Regular, GraphicsUnit.Point, CType(136, Byte))
        txtBNo.Location = New Point(10, 74)
        txtBNo.MaxLength = 8
        txtBNo.Size = New Size(460, 65)
        txtBNo.TextAlign = HorizontalAlignment.Right
        Me.Controls.Add(lblMsg)
        Me.Controls.Add(txtBNo)
        For i = 0 To 9
            ' 1-9 in three rows, 0 under them
            Dim oBtn As New Button()
            oBtn.Font = oFont
            oBtn.Location = IIf(i = 0, New Point(10, 405), New Point(10 + ((i - 1) Mod 3) * 95, 150 + ((i - 1) \ 3) * 85))
            oBtn.Size = New Size(91, 80)
            oBtn.Text = CStr(i)
            oBtn.TabStop = False
            oBtn.UseVisualStyleBackColor = True
            AddHandler oBtn.Click, AddressOf cmdNum_Click
            Me.Controls.Add(oBtn)
        Next
        cmdBack = NewButton("←", 150, 80, oFont)
        cmdExit = NewButton("離開", 235, 80, oFont)
        cmdOK = NewButton("確認", 320, 165, oFont)
        cmdExit.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdExit
        Me.BackColor = Color.FromArgb(192, 255, 255)
        Me.ClientSize = New Size(480, 500)
        Me.ControlBox = False
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
    End Sub

    Private Function NewButton(ByVal psText As String, ByVal piTop As Integer, ByVal piHeight As Integer, ByVal poFont As Font) As Button
        Dim oBtn As New Button()
        oBtn.Font = poFont
        oBtn.Location = New Point(300, piTop)
        oBtn.Size = New Size(170, piHeight)
        oBtn.Text = psText
        oBtn.UseVisualStyleBackColor = True
        Me.Controls.Add(oBtn)
        Return oBtn
    End Function
End Class
