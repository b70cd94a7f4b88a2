' A modal on-screen keypad dialog that collects plain digits, a password, an IP address or an
' amount. Each public entry function sets the shared _inputType mode and prepares the title, the
' default text, the caption of the extra key and the password mask, then blocks on ShowDialog. The
' ByRef argument receives the text only when the dialog closes with OK. cmdOK_Click validates the
' text according to the mode before accepting it, and txtKey_KeyPress filters typed characters by
' the same mode.
Option Strict Off
Option Explicit On
Public Class frmNumKey
    ''' <summary>
    ''' Mode read by cmdOK_Click and txtKey_KeyPress; every entry function resets it before showing
    ''' the dialog, so a previous call's mode never carries over.
    ''' </summary>
    Private _inputType As String = "Num"
    Private Sub fmNumKey_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        '功能 : Key Down
        If e.KeyCode = Keys.Enter Then cmdOK.PerformClick()
    End Sub
    Private Sub fmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        '功能 : Form Load
    End Sub
    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExit.Click
        ' Setting DialogResult closes the modal dialog, and the entry function then returns False
        ' without touching its ByRef argument.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClear.Click
        lblMsg.Text = ""
        txtKey.Text = ""
    End Sub
    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBack.Click
        lblMsg.Text = ""
        If txtKey.Text = "" Then Exit Sub
        ' Drops the last character, e.g. "123" becomes "12"; the empty check above keeps Length -
        ' 1 from reaching -1.
        txtKey.Text = Strings.Left(txtKey.Text, txtKey.Text.Length - 1)
    End Sub
    Private Sub cmdNum0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNum0.Click, cmdNum1.Click, cmdNum2.Click, cmdNum3.Click, cmdNum4.Click, cmdNum5.Click, cmdNum6.Click, cmdNum7.Click, cmdNum8.Click, cmdNum9.Click, cmdNum00.Click
        Dim oBtn As Button = TryCast(sender, Button)
        lblMsg.Text = ""
        ' A default preselected by SelectAll is replaced by the first key rather than appended to,
        ' e.g. selected "80" then "5" gives "5".
        If txtKey.SelectionLength > 0 Then
            txtKey.Text = oBtn.Text
        Else
            txtKey.Text = txtKey.Text + oBtn.Text
        End If
        txtKey.Focus()
        ' Moving the caret to the end clears the selection, so later presses append.
        txtKey.SelectionStart = txtKey.Text.Length
    End Sub
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' "Num" and "PWD" modes accept any text, including empty; the checks run on trimmed text,
        ' but the untrimmed text is what gets returned.
        Select Case _inputType
            Case "Amt"
                If Not IsNumeric(txtKey.Text.Trim) Then
                    lblMsg.Text = _T("請輸入正確的格式", "")
                    Exit Sub
                End If
            Case "IP"
                If Not IsIPAddr(txtKey.Text.Trim) Then
                    lblMsg.Text = _T("請輸入正確的IP位址", "")
                    Exit Sub
                End If
        End Select
        ' Reached only when the mode's check passes; a failed check leaves the dialog open with a
        ' message in lblMsg.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Public Function ShowInput(ByRef psInputText As String, Optional ByVal psTitle As String = "", Optional ByVal psDefault As String = "") As Boolean
        Dim oResult As DialogResult
        _inputType = "Num"
        If psTitle = "" Then
            Me.Text = _T("請輸入數字", "")
        Else
            Me.Text = psTitle
            ' Only this mode also shows the caller's title in lblMsg, and any keypad button clears
            ' it.
            lblMsg.Text = psTitle
        End If
        txtKey.Text = psDefault
        If psDefault <> "" Then txtKey.SelectAll()
        ' The extra key reads "00" in number and password modes and "." in IP and amount modes.
        cmdNum00.Text = "00"
        txtKey.PasswordChar = ""
        txtKey.Select()
        oResult = Me.ShowDialog()
        If oResult = Windows.Forms.DialogResult.OK Then
            psInputText = txtKey.Text
        Else
            Return False
        End If
        Return True
    End Function
    Public Function InputPassword(ByRef psInputText As String, Optional ByVal psTitle As String = "") As Boolean
        Dim oResult As DialogResult
        _inputType = "PWD"
        If psTitle = "" Then
            Me.Text = _T("請輸入密碼", "")
        Else
            Me.Text = psTitle
        End If
        cmdNum00.Text = "00"
        txtKey.Text = ""
        ' The other entry functions reset PasswordChar, so the mask does not persist when the same
        ' form instance is reused.
        txtKey.PasswordChar = "*"
        oResult = Me.ShowDialog()
        If oResult = Windows.Forms.DialogResult.OK Then
            psInputText = txtKey.Text
        Else
            Return False
        End If
        Return True
    End Function
    Public Function InputIPAddr(ByRef psInputText As String, Optional ByVal psTitle As String = "", Optional ByVal psDefault As String = "") As Boolean
        Dim oResult As DialogResult
        _inputType = "IP"
        If psTitle = "" Then
            Me.Text = _T("請輸入IP位址", "")
        Else
            Me.Text = psTitle
        End If
        txtKey.Text = psDefault
        If psDefault <> "" Then txtKey.SelectAll()
        cmdNum00.Text = "."
        txtKey.PasswordChar = ""
        oResult = Me.ShowDialog()
        If oResult = Windows.Forms.DialogResult.OK Then
            psInputText = txtKey.Text
        Else
            Return False
        End If
        Return True
    End Function
    Public Function InputAmt(ByRef psInputText As String, Optional ByVal psTitle As String = "", Optional ByVal psDefault As String = "") As Boolean
        Dim oResult As DialogResult
        _inputType = "Amt"
        If psTitle = "" Then
            Me.Text = _T("請輸入金額", "")
        Else
            Me.Text = psTitle
        End If
        cmdNum00.Text = "."
        txtKey.Text = psDefault
        If psDefault <> "" Then txtKey.SelectAll()
        txtKey.PasswordChar = ""
        oResult = Me.ShowDialog()
        If oResult = Windows.Forms.DialogResult.OK Then
            psInputText = txtKey.Text
        Else
            Return False
        End If
        Return True
    End Function
    Private Sub txtKey_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKey.KeyPress
        '功能 : Key Press
        Select Case e.KeyChar
            ' Digits and the dot pass through, except that amount and password modes discard a
            ' typed dot; every other character, including control keys such as Backspace, is
            ' discarded.
            Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                If _inputType = "Amt" Or _inputType = "PWD" Then
                    If e.KeyChar = "." Then e.KeyChar = ""
                End If
            Case Else
                e.KeyChar = ""
        End Select
    End Sub
    Private Function IsIPAddr(ByVal psIP As String) As Boolean
        '功能 : 檢查字串是否為IP格式
        Dim oAT As Integer
        Dim loAt() As String = psIP.Split(".")
        If loAt.Length <> 4 Then Return False
        For oAT = 0 To UBound(loAt)
            If Val(loAt(oAT)) > 255 Or Val(loAt(oAT)) < 0 Then Return False
            If Trim(loAt(oAT)) = "" Then Return False
            If (oAT = 3 Or oAT = 0) Then
                If Val(loAt(oAT)) = 0 Then Return False
            End If
        Next
        Return True
    End Function
    Sub New()
        ' 此為設計工具所需的呼叫。
        InitializeComponent()
    End Sub
    Sub init()
        '功能 :初始化
        On Error GoTo ErrHandler
        ' Any error here jumps to ErrHandler, which calls ErrorProc and then resumes at the next
        ' statement.
        RBottomForm(Me)
ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandler:
        ErrorProc("ProcessName")
        Resume Next
    End Sub
End Class
