''' <summary>
''' Shows a message window in three ways: ShowForm clears it and shows it with no buttons, ShowMsg
''' shows text modelessly with cmdExit and optional beeps, and ShowWait shows it modally and reports
''' whether cmdOK was pressed. A one-second timer, started in the constructor, raises miCountTime
''' toward miWaitTime and hides the form when it reaches it. Each show path therefore resets
''' miCountTime to restart that countdown. Both buttons only hide the form.
''' </summary>
Public Class fmAvmMsg
    ' === 訊息視窗 ===
    Dim miWaitTime As Integer = 20
    Dim miCountTime As Integer = 0

    Public Sub ShowForm()
        On Error GoTo ErrorHand

        cmdOK.Visible = False
        cmdExit.Visible = False
        txtMsg.Text = ""
        ' miWaitTime is not set here, so the countdown is 20 until ShowWait or ShowMsg changes it.
        miCountTime = 0
        Me.Show()

        Exit Sub
ErrorHand:
        bmBase.ErrorProc("fmAvmMsg_ShowForm")
        Resume Next
    End Sub


    Public Function ShowWait(ByVal psMsg As String, Optional ByVal pbNoCancel As Boolean = False) As Boolean
        On Error GoTo ErrorHand
        txtMsg.Text = psMsg
        cmdOK.Visible = True
        ' A modal wait gets 30 seconds, against 10 for ShowMsg.
        miWaitTime = 30
        miCountTime = 0
        ' With pbNoCancel the only ways out are cmdOK or the timeout.
        If pbNoCancel = True Then
            cmdExit.Visible = False
        Else
            cmdExit.Visible = True
        End If
        ' Hiding a modal form ends ShowDialog with Cancel, so a timeout or cmdExit returns False;
        ' only cmdOK, whose DialogResult is OK, returns True. A message still shown by ShowMsg or
        ' ShowForm is hidden first, as ShowDialog refuses a visible form.
        Me.Hide()
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ShowWait = True
        Else
            ShowWait = False
        End If
        Exit Function
ErrorHand:
        ErrorSave("ShowWait", "")
        Resume Next
    End Function


    ' 顯示訊息，停留時對無法做任何動作，等待時間過, 自至關閉
    Public Sub ShowMsg(ByVal psMsg As String, Optional ByVal piBeepCount As Integer = 0)
        On Error GoTo ErrorHand

        miWaitTime = 10   '等時間
        miCountTime = 0
        cmdExit.Visible = True
        txtMsg.Text = psMsg
        If piBeepCount > 0 Then
            For i = 1 To piBeepCount
                Beep()
            Next i
        End If
        Me.Show()
        Exit Sub
ErrorHand:
        ErrorSave("ShowMsg", "")
        Resume Next
    End Sub

    Public Sub New()
        ' A design requirement for Windows Forms
        InitializeComponent()
        Call InitForm()

    End Sub

    Private Sub InitForm()
        On Error GoTo ErrorHand

        C1SizerLight1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        DoEvents()

        Timer1.Interval = 1000
        ' The timer keeps ticking even while the form is hidden.
        Timer1.Enabled = True
        initCaption(Me)

        Me.Text = ""
        ControlBox = False
        Me.Cursor = Cursors.Default

        '-- 清除指定按鍵之色彩跟背景
        cmdExit.FlatStyle = FlatStyle.Flat
        cmdExit.FlatAppearance.BorderSize = 0
        cmdExit.FlatAppearance.MouseDownBackColor = Color.Transparent
        cmdExit.FlatAppearance.MouseOverBackColor = Color.Transparent
        cmdExit.BackColor = Color.Transparent

        DoEvents()

        C1SizerLight1.Enabled = True
        Exit Sub
ErrorHand:
        ErrorProc("fmAvmMsg_InitForm")
        Resume Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Hide()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Hide()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error GoTo ErrorHand

        miCountTime += 1
        ' With miWaitTime 10, after 3 ticks the label shows 7.
        lblCount.Text = miWaitTime - miCountTime
        ' The test uses >= so the count still ends the wait if it has already passed miWaitTime.
        If miCountTime >= miWaitTime Then
            Me.Hide()
        End If
        Exit Sub
ErrorHand:
        ErrorSave("Timer1_Tick", "")
        Resume Next
    End Sub
End Class
