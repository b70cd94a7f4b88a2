' Stand-in for the maker's sign-in module: fmAPLogin asks for a staff ID and password and checks
' them against the USERS table (UserID, UserName, Passwd) of the menu database (BK35MENU).

Namespace FitsIDSA

    Public Class fmAPLogin
        Inherits Form

        Friend WithEvents lblMsg As Label
        Friend WithEvents txtUserID As TextBox
        Friend WithEvents txtPasswd As TextBox
        Friend WithEvents cmdOK As Button
        Friend WithEvents cmdExit As Button
        Private moFC As FitsAPI.FitsConnection

        ''' <summary>
        ''' True when the ID and password match a row of USERS; a wrong ID or password, or cancel,
        ''' gives False. The callers pass False as the second argument; it changes nothing here.
        ''' </summary>
        Public Shared Function ShowLoginAVM(ByVal poFC As FitsAPI.FitsConnection, ByVal pbOption As Boolean) As Boolean
            Using oForm As New fmAPLogin()
                oForm.moFC = poFC
                Return oForm.ShowDialog() = DialogResult.OK
            End Using
        End Function

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Dim lRs = moFC.Query("SELECT Passwd FROM USERS WHERE UserID = ?", txtUserID.Text)
            If Not lRs.EOF AndAlso lRs(0) & "" = txtPasswd.Text Then
                Me.DialogResult = DialogResult.OK
            Else
                Me.DialogResult = DialogResult.Abort
            End If
        End Sub

        Public Sub New()
            Dim oFont As New Font("新細明體", 20.25!, FontStyle.Regular, GraphicsUnit.Point, CType(136, Byte))
            lblMsg = New Label()
            txtUserID = New TextBox()
            txtPasswd = New TextBox()
            cmdOK = New Button()
            cmdExit = New Button()
            lblMsg.Location = New Point(20, 20)
            lblMsg.Size = New Size(440, 40)
            lblMsg.Text = "請輸入員工編號及密碼"
            txtUserID.Location = New Point(20, 70)
            txtUserID.Name = "txtUserID"
            txtUserID.Size = New Size(440, 40)
            txtPasswd.Location = New Point(20, 130)
            txtPasswd.Name = "txtPasswd"
            txtPasswd.PasswordChar = "*"c
            txtPasswd.Size = New Size(440, 40)
            cmdOK.Location = New Point(60, 200)
            cmdOK.Name = "cmdOK"
            cmdOK.Size = New Size(160, 70)
            cmdOK.Text = "確定"
            cmdExit.DialogResult = DialogResult.Cancel
            cmdExit.Location = New Point(260, 200)
            cmdExit.Size = New Size(160, 70)
            cmdExit.Text = "取消"
            Me.Controls.AddRange(New Control() {lblMsg, txtUserID, txtPasswd, cmdOK, cmdExit})
            Me.AcceptButton = cmdOK
            Me.CancelButton = cmdExit
            Me.BackColor = Color.FromArgb(255, 255, 192)
            Me.ClientSize = New Size(480, 300)
            Me.ControlBox = False
            Me.Font = oFont
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.Name = "fmAPLogin"
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Text = "Login"
            Me.TopMost = True
        End Sub
    End Class

End Namespace
