''' <summary>
''' An on-screen keypad dialog. InitializeComponent builds four rows of key buttons from fixed
''' strings, plus back, clear, exit and OK along the bottom. Each key appends its character to
''' txtKey, or replaces the whole text while any of it is selected. OK (or Enter) and exit (or
''' Escape) close the dialog, and ShowInput2 copies the text out only after OK.
''' </summary>
Public Class frmANumKey
    Inherits System.Windows.Forms.Form
    ' === 英數字鍵盤輸入 ===
    Friend WithEvents lblMsg As Label
    Friend WithEvents txtKey As TextBox
    Friend WithEvents cmdBack As Button
    Friend WithEvents cmdClear As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdExit As Button

    ''' <summary>
    ''' On-screen letters and digits (a scanner may type into the box too). psInputText is written
    ''' only on OK; the default is preselected, so the first key replaces it.
    ''' </summary>
    Public Function ShowInput2(ByRef psInputText As String, Optional ByVal psTitle As String = "", Optional ByVal psDefault As String = "") As Boolean
        On Error GoTo ErrorHand
        lblMsg.Text = psTitle
        txtKey.Text = psDefault
        txtKey.SelectAll()
        Me.ActiveControl = txtKey
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            psInputText = txtKey.Text
            ShowInput2 = True
        End If
        Exit Function
ErrorHand:
        ErrorSave("frmANumKey.ShowInput2", "")
        Resume Next
    End Function

    Private Sub cmdKey_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The default preselected by ShowInput2 makes the first key replace it.
        If txtKey.SelectionLength > 0 Then
            txtKey.Text = CType(sender, Button).Text
        Else
            txtKey.Text = txtKey.Text & CType(sender, Button).Text
        End If
        ' Focus goes back to the box so typing or a scanner keeps landing there. Putting the caret
        ' at the end leaves nothing selected, so later keys append.
        txtKey.Focus()
        txtKey.SelectionStart = txtKey.Text.Length
    End Sub

    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBack.Click
        If txtKey.Text = "" Then Exit Sub
        ' "AB12" becomes "AB1". The empty check above keeps the length from reaching -1, which
        ' Strings.Left rejects.
        txtKey.Text = Strings.Left(txtKey.Text, txtKey.Text.Length - 1)
        txtKey.SelectionStart = txtKey.Text.Length
    End Sub

    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClear.Click
        txtKey.Text = ""
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim saRows() As String = {"1234567890", "QWERTYUIOP", "ASDFGHJKL/", "ZXCVBNM+-."}
        Dim oFont As New Font("新細明體", 20.25!, FontStyle.Bold, GraphicsUnit.Point, CType(136, Byte))
        lblMsg = New Label()
        txtKey = New TextBox()
        lblMsg.Font = New Font("微軟正黑體", 15.75!, FontStyle.Regular, GraphicsUnit.Point, CType(136, Byte))
        lblMsg.Location = New Point(10, 8)
        lblMsg.Size = New Size(760, 40)
        lblMsg.TextAlign = ContentAlignment.MiddleCenter
        txtKey.Font = New Font("新細明體", 36.0!, FontStyle.Regular, GraphicsUnit.Point, CType(136, Byte))
        txtKey.Location = New Point(10, 52)
        txtKey.Size = New Size(760, 65)
        Me.Controls.Add(lblMsg)
        Me.Controls.Add(txtKey)
        For iRow = 0 To 3
            For iCol = 0 To saRows(iRow).Length - 1
                Dim oBtn As New Button()
                oBtn.Font = oFont
                oBtn.Location = New Point(10 + iCol * 76, 130 + iRow * 76)
                oBtn.Size = New Size(72, 72)
                oBtn.Text = saRows(iRow).Substring(iCol, 1)
                oBtn.TabStop = False
                oBtn.UseVisualStyleBackColor = True
                AddHandler oBtn.Click, AddressOf cmdKey_Click
                Me.Controls.Add(oBtn)
            Next
        Next
        cmdBack = NewButton("←", 10, oFont)
        cmdClear = NewButton("清除", 200, oFont)
        cmdExit = NewButton("離開", 390, oFont)
        cmdOK = NewButton("確認", 580, oFont)
        cmdExit.DialogResult = Windows.Forms.DialogResult.Cancel
        cmdOK.DialogResult = Windows.Forms.DialogResult.OK
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdExit
        Me.BackColor = Color.FromArgb(192, 255, 255)
        Me.ClientSize = New Size(780, 520)
        Me.ControlBox = False
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
    End Sub

    Private Function NewButton(ByVal psText As String, ByVal piLeft As Integer, ByVal poFont As Font) As Button
        Dim oBtn As New Button()
        oBtn.Font = poFont
        ' All four share y = 440. Lefts 10, 200, 390 and 580 at 180 wide leave 10-pixel gaps.
        oBtn.Location = New Point(piLeft, 440)
        oBtn.Size = New Size(180, 72)
        oBtn.Text = psText
        oBtn.UseVisualStyleBackColor = True
        Me.Controls.Add(oBtn)
        Return oBtn
    End Function
End Class
