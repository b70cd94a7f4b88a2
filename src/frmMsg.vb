''' <summary>
''' A modal message box with one OK button. ShowMsg sets the text and, for a positive seconds value,
''' starts Timer1, whose first tick closes the dialog as if OK were pressed.
''' </summary>
Public Class frmMsg
    Inherits System.Windows.Forms.Form
    ' === 訊息視窗 (確定) ===
    Friend WithEvents lblMsg As Label
    Friend WithEvents cmdOK As Button
    Friend WithEvents Timer1 As Timer

    ''' <summary>
    ''' Shows the message until OK. With seconds the box closes itself after that time; pbWait
    ''' hides OK, so the user must wait the whole time.
    ''' </summary>
    Public Sub ShowMsg(ByVal psMsg As String, Optional ByVal pvSeconds As String = "", Optional ByVal pbWait As Boolean = False)
        On Error GoTo ErrorHand
        lblMsg.Text = psMsg
        Timer1.Enabled = False
        ' Val gives 0 for "" or text, so no timer is set. "2.5" gives 2500 ms.
        If Val(pvSeconds) > 0 Then
            Timer1.Interval = CInt(Val(pvSeconds) * 1000)
            Timer1.Enabled = True
        End If
        ' OK hides only when pbWait is set and a timer runs. With pbWait but no seconds, OK stays,
        ' so the box can still close.
        cmdOK.Visible = Not (pbWait And Timer1.Enabled)
        Me.ShowDialog()
        ' Stopped whichever way the dialog closed, so a pending tick cannot close the next
        ' message.
        Timer1.Enabled = False
        Exit Sub
ErrorHand:
        ErrorSave("frmMsg.ShowMsg", "")
        Resume Next
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        lblMsg = New Label()
        cmdOK = New Button()
        Timer1 = New Timer()
        lblMsg.BackColor = Color.White
        lblMsg.Font = New Font("微軟正黑體", 20.25!, FontStyle.Regular, GraphicsUnit.Point, CType(136, Byte))
        lblMsg.ForeColor = Color.FromArgb(0, 0, 192)
        lblMsg.Location = New Point(20, 20)
        lblMsg.Size = New Size(600, 270)
        lblMsg.TextAlign = ContentAlignment.MiddleCenter
        cmdOK.DialogResult = Windows.Forms.DialogResult.OK
        cmdOK.Font = New Font("新細明體", 20.25!, FontStyle.Bold, GraphicsUnit.Point, CType(136, Byte))
        cmdOK.Location = New Point(240, 305)
        cmdOK.Size = New Size(160, 75)
        cmdOK.Text = "確定"
        cmdOK.UseVisualStyleBackColor = True
        Me.AcceptButton = cmdOK
        Me.BackColor = Color.FromArgb(255, 255, 192)
        Me.ClientSize = New Size(640, 400)
        Me.ControlBox = False
        Me.Controls.Add(lblMsg)
        Me.Controls.Add(cmdOK)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
    End Sub
End Class
