''' <summary>
''' A modal yes/no box. Yes and No close the dialog with DialogResult Yes or No, and ShowMsg returns
''' True only for Yes. Enter presses whichever button ShowMsg makes the accept button.
''' </summary>
Public Class frmSure
    Inherits System.Windows.Forms.Form
    ' === 確認視窗 (是/否) ===
    Friend WithEvents lblMsg As Label
    Friend WithEvents cmdYes As Button
    Friend WithEvents cmdNo As Button

    ''' <summary>
    ''' Returns True on Yes. pvDefault "N" (or False) makes No the default button.
    ''' </summary>
    Public Function ShowMsg(ByVal psMsg As String, Optional ByVal psTitle As String = "", Optional ByVal pvDefault As Object = "Y", Optional ByVal psYes As String = "", Optional ByVal psNo As String = "") As Boolean
        On Error GoTo ErrorHand
        lblMsg.Text = psMsg
        Me.Text = psTitle
        ' CStr(False) is "False", so a Boolean False matches like "n". Any other value, True
        ' included, keeps Yes as the default.
        If UCase(CStr(pvDefault)) = "N" Or UCase(CStr(pvDefault)) = "FALSE" Then
            Me.AcceptButton = cmdNo
        Else
            Me.AcceptButton = cmdYes
        End If
        Me.ActiveControl = CType(Me.AcceptButton, Control)
        ' Any close other than Yes gives False.
        ShowMsg = (Me.ShowDialog() = Windows.Forms.DialogResult.Yes)
        Exit Function
ErrorHand:
        ErrorSave("frmSure.ShowMsg", "")
        Resume Next
    End Function

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        lblMsg = New Label()
        cmdYes = New Button()
        cmdNo = New Button()
        lblMsg.BackColor = Color.White
        lblMsg.Font = New Font("微軟正黑體", 20.25!, FontStyle.Regular, GraphicsUnit.Point, CType(136, Byte))
        lblMsg.ForeColor = Color.FromArgb(0, 0, 192)
        lblMsg.Location = New Point(20, 20)
        lblMsg.Size = New Size(600, 270)
        lblMsg.TextAlign = ContentAlignment.MiddleCenter
        cmdYes.DialogResult = Windows.Forms.DialogResult.Yes
        cmdYes.Font = New Font("新細明體", 20.25!, FontStyle.Bold, GraphicsUnit.Point, CType(136, Byte))
        cmdYes.Location = New Point(120, 305)
        cmdYes.Text = "是"
        cmdYes.Size = New Size(160, 75)
        cmdYes.UseVisualStyleBackColor = True
        cmdNo.DialogResult = Windows.Forms.DialogResult.No
        cmdNo.Font = cmdYes.Font
        cmdNo.Location = New Point(360, 305)
        cmdNo.Text = "否"
        cmdNo.Size = New Size(160, 75)
        cmdNo.UseVisualStyleBackColor = True
        Me.BackColor = Color.FromArgb(255, 255, 192)
        Me.ClientSize = New Size(640, 400)
        Me.ControlBox = False
        Me.Controls.Add(lblMsg)
        Me.Controls.Add(cmdYes)
        Me.Controls.Add(cmdNo)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
    End Sub
End Class
