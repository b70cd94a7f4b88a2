''' <summary>
''' A picker dialog: ShowPick rebuilds the panel with one button for each choice, then shows the
''' form modally. A choice button's Click stores its text in msPick and closes the dialog with OK,
''' while cmdExit (or Escape) closes it with Cancel. The form is not disposed when it closes, so one
''' instance can serve repeated calls, and every button shares one font field.
''' </summary>
Public Class fmPickBtn
    Inherits System.Windows.Forms.Form
    ' === 選項按鈕 (一個選項一個按鈕) ===
    Friend WithEvents lblTitle As Label
    Friend WithEvents pnlBtn As FlowLayoutPanel
    Friend WithEvents cmdExit As Button
    Dim msPick As String = ""
    Dim moBtnFont As New Font("微軟正黑體", 20.25!, FontStyle.Bold, GraphicsUnit.Point, CType(136, Byte))

    ''' <summary>
    ''' One button a choice; a tap hands back its text and returns True. Cancel returns False and
    ''' leaves psPick unchanged. The start-up sets this form's bounds to fmAVM03's.
    ''' </summary>
    Public Function ShowPick(ByRef psPick As String, ByVal psTitle As String, ByVal paItems As List(Of String)) As Boolean
        On Error GoTo ErrorHand
        lblTitle.Text = psTitle
        ' Disposing a button also removes it from the panel, so this loop ends. With an empty
        ' list, only the title and cancel button remain.
        Do While pnlBtn.Controls.Count > 0
            pnlBtn.Controls(0).Dispose()
        Loop
        For Each sItem As String In paItems
            Dim oBtn As New Button()
            oBtn.BackColor = Color.White
            oBtn.Font = moBtnFont
            oBtn.Margin = New Padding(10)
            oBtn.Size = New Size(220, 100)
            oBtn.Text = sItem
            AddHandler oBtn.Click, AddressOf cmdPick_Click
            pnlBtn.Controls.Add(oBtn)
        Next
        ' msPick is not cleared between calls, but it is copied only on OK, and only a choice
        ' button sets OK.
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            psPick = msPick
            ShowPick = True
        End If
        Exit Function
ErrorHand:
        ErrorSave("fmPickBtn.ShowPick", "")
        Resume Next
    End Function

    Private Sub cmdPick_Click(ByVal sender As Object, ByVal e As EventArgs)
        msPick = CType(sender, Button).Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        lblTitle = New Label()
        pnlBtn = New FlowLayoutPanel()
        cmdExit = New Button()
        lblTitle.Dock = DockStyle.Top
        lblTitle.Font = New Font("微軟正黑體", 24.0!, FontStyle.Bold, GraphicsUnit.Point, CType(136, Byte))
        lblTitle.ForeColor = Color.FromArgb(0, 0, 192)
        lblTitle.Size = New Size(800, 90)
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        pnlBtn.AutoScroll = True
        pnlBtn.Dock = DockStyle.Fill
        pnlBtn.Padding = New Padding(20)
        cmdExit.DialogResult = Windows.Forms.DialogResult.Cancel
        cmdExit.Dock = DockStyle.Bottom
        cmdExit.Font = New Font("新細明體", 20.25!, FontStyle.Bold, GraphicsUnit.Point, CType(136, Byte))
        cmdExit.Size = New Size(800, 90)
        cmdExit.Text = "取消"
        cmdExit.UseVisualStyleBackColor = True
        Me.Controls.Add(pnlBtn)
        Me.Controls.Add(cmdExit)
        Me.Controls.Add(lblTitle)
        Me.CancelButton = cmdExit
        Me.BackColor = Color.FromArgb(255, 255, 192)
        Me.ClientSize = New Size(800, 600)
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.TopMost = True
    End Sub
End Class
