' Shows a modal picker for an item's note text. ShowForm loads note rows for a type code into
' mItemNoteList, and InitForm lays out 60 check boxes over them. Each check box toggle edits
' txtMenuNote and the running extra charge mvAddPrice, while the seat, copy and keyboard buttons
' also append to or alter the same text. When OK closes the dialog, ShowForm hands the text and
' charge back through its ByRef arguments, and the reserve check box decides whether the text is
' kept for the next opening.
Imports System.Drawing
Imports System.Windows.Forms

Public Class fmItemNote

    ''' <summary>
    ''' Shared, so a kept note outlives this form and is restored by the next instance's InitForm. OK
    ''' sets or clears it and Cancel always clears it.
    ''' </summary>
    Private Shared msReserve As String = ""

    ''' <summary>
    ''' Rows loaded by ShowForm. Row i feeds check box i in InitForm, so only the first 60 rows get
    ''' a visible box.
    ''' </summary>
    Private mItemNoteList As List(Of MENUNOTE)

    Private mCheckBoxList As New List(Of CheckBox)
    Private mButtonList As New List(Of Button)
    Private mFormHeight As Integer
    ''' <summary>
    ''' Set to "Y" by cmdSeat_Click, and nothing in this class sets it back. Once set,
    ''' chkNote_CheckedChanged appends Tag numbers instead of note text.
    ''' </summary>
    Private msSeat As String = ""
    ''' <summary>
    ''' Running extra charge, built by adding and subtracting the Tag values of toggled notes.
    ''' </summary>
    Private mvAddPrice As Decimal = 0

    ''' <summary>
    ''' Returns False without showing the form when no note rows match. Otherwise it returns True
    ''' only if the dialog ends with OK.
    ''' </summary>
    Public Function ShowForm(psTypeNo As String, ByRef psItemNote As String,
                             ByRef psAddPrice As String, Optional psITEM_AN As String = "") As Boolean
        Dim liReturn As DialogResult

        Dim lo As FitsRS
        Dim lbyMenuNote As MENUNOTE


        mItemNoteList = New List(Of MENUNOTE)
        mvAddPrice = 0
        ' Without an item code, every note of the type is read except those whose remark contains
        ' POS, and each remark later becomes a box's charge. With a code, only rows whose remark
        ' equals that code are read, and Remark comes back as '', so every charge is Val("") = 0.
        If psITEM_AN = "" Then
            vSQL = "Select * from menunote"
            vSQL = vSQL & " where TypeNo = " & psTypeNo
            vSQL += " and not ( remark like '%POS%'  ) "
            vSQL = vSQL & " order by listno"
            goFC.SQL = vSQL
        Else
            vSQL = "SELECT RNo, TypeNo, ListNo, ItemNote, FileDate, UpdDate, '' as Remark "
            vSQL = vSQL & " From MENUNOTE"
            vSQL = vSQL & " Where TypeNo = " & psTypeNo
            vSQL = vSQL & "   And Remark = " & QuotStr(psITEM_AN, False)
            vSQL = vSQL & " ORDER BY ListNo"
            goFC.SQL = vSQL
        End If

        lo = goFC.Execute("", 0)
        If lo.EOF Then
            Return False
        End If

        While Not lo.EOF
            lbyMenuNote = New MENUNOTE(lo)

            mItemNoteList.Add(lbyMenuNote)
            lo.MoveNext()
        End While
        Call InitForm()

        liReturn = Me.ShowDialog()

        If liReturn = Windows.Forms.DialogResult.OK Then
            psItemNote = txtMenuNote.Text
            ' psAddPrice is a String, so the Decimal total is converted to text here.
            psAddPrice = mvAddPrice
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub InitForm()
        Dim lsFont As String
        Dim liSize As Integer
        Dim i As Integer
        Dim lliBTNHeight As Integer
        Dim lliChkWidth As Integer
        Dim lsSIZE As String
        Dim lvCheck As CheckBox

        If msReserve <> "" Then '按下確定記錄點得內容
            txtMenuNote.Text = msReserve
            chkReserve.Checked = True
        Else
            txtMenuNote.Text = ""
            chkReserve.Checked = False
        End If

        If GetSetting("AP7", "WS", "chkShowSeatNo", "") = "Y" Then
            chkShowSeatNo.Checked = True
        Else
            chkShowSeatNo.Checked = False
        End If

        plSeat.Visible = False

        lsSIZE = ""
        If goFC.GetParamValue("ItemNoteFontSize", lsSIZE) = False Then
            liSize = 14
        Else
            liSize = ValFS(lsSIZE)
        End If
        ' Falls back to 14 point when the parameter is absent or gives a size below 7, for example
        ' "5".
        If liSize < 7 Then liSize = 14
        plItem.Controls.Clear()
        plSeat.Controls.Clear()

        ' 顯示ItemNote
        Me.Refresh()
        ' The grid is 6 columns by 10 rows. With a 463 x 625 panel, rows are Int(459 / 10) = 45
        ' apart and columns Int(617 / 6) = 102 wide, so box 7 sits at Left 110, Top 65.
        lliBTNHeight = Int((plItem.Height - 4) / 10) '每一行位置
        lliChkWidth = Int((plItem.Width - 8) / 6) '橫行數

        lsFont = "Arial" '題名字型
        ' All 60 boxes are always created, and those past the note count stay hidden. This lets
        ' the layout stay fixed however many rows were loaded.
        For i = 0 To 59 '顯示密度
            lvCheck = New CheckBox
            lvCheck.Width = lliChkWidth
            lvCheck.Height = 30
            lvCheck.Text = "ItemNote:" & i

            lvCheck.Font = New Font(lsFont, liSize)
            lvCheck.Left = 8 + lliChkWidth * (i Mod 6) '位置
            lvCheck.Top = 20 + lliBTNHeight * Int(i / 6)

            AddHandler lvCheck.CheckedChanged, AddressOf chkNote_CheckedChanged
            If i < mItemNoteList.Count Then '顯示內容
                lvCheck.Visible = True
                ' Tag holds the note's numeric charge, which chkNote_CheckedChanged adds or
                ' subtracts.
                lvCheck.Tag = Val(mItemNoteList(i).Remark)
                lvCheck.Text = mItemNoteList(i).ItemNote
            Else
                lvCheck.Visible = False
            End If
            mCheckBoxList.Add(lvCheck)
            plItem.Controls.Add(lvCheck)
        Next

    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click

        ' Only OK with chkReserve checked keeps the text for the next instance.
        If chkReserve.Checked Then '記錄值
            msReserve = txtMenuNote.Text
        Else
            msReserve = ""
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click

        msReserve = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' The choice is stored with SaveSetting and read back by InitForm. When InitForm changes
    ''' Checked, this handler runs again, rewrites the same value and resizes the form.
    ''' </summary>
    Private Sub chkShowSeatNo_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkShowSeatNo.CheckedChanged
        If chkShowSeatNo.Checked Then
            SaveSetting("AP7", "WS", "chkShowSeatNo", "Y")
            plSeat.Visible = True
            Me.Height = 590
        Else
            SaveSetting("AP7", "WS", "chkShowSeatNo", "N")
            plSeat.Visible = False
            Me.Height = 442
        End If


    End Sub

    ''' <summary>
    ''' Keeps txtMenuNote as "."-separated entries, optionally led by "-", with mvAddPrice in step.
    ''' Example: from empty text, checking A with Tag 5 gives "A" and 5, then checking B with Tag 3
    ''' gives "A.B" and 8.
    ''' </summary>
    Private Sub chkNote_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkNote.CheckedChanged
        On Error GoTo L1
        Dim lvNote As CheckBox

        lvNote = TryCast(sender, CheckBox)
        ' After a seat button, each toggle, checked or unchecked, appends the box's Tag number
        ' instead of its text. For example, "A(2)" with Tag 5 becomes "A(2).5".
        If msSeat = "Y" Then
            If txtMenuNote.Text = "" Then
                txtMenuNote.Text = lvNote.Text
                mvAddPrice = Val(lvNote.Tag)
            Else
                mvAddPrice = mvAddPrice + Val(lvNote.Tag)
                If txtMenuNote.Text = "-" Then
                    txtMenuNote.Text = txtMenuNote.Text & Val(lvNote.Tag)
                Else
                    txtMenuNote.Text = txtMenuNote.Text & "." & Val(lvNote.Tag)
                End If
            End If
            GoTo go_exit
        End If

        ' CheckBox click
        If lvNote.Checked Then
            If txtMenuNote.Text = "" Then
                txtMenuNote.Text = lvNote.Text
                mvAddPrice = Val(lvNote.Tag)
            Else
                mvAddPrice = mvAddPrice + Val(lvNote.Tag)
                ' A bare "-" takes the first entry with no separator, giving "-A" rather than
                ' "-.A".
                If txtMenuNote.Text = "-" Then
                    txtMenuNote.Text = txtMenuNote.Text & lvNote.Text
                Else
                    txtMenuNote.Text = txtMenuNote.Text & "." & lvNote.Text
                End If
            End If
            GoTo go_exit
        End If
        '  清除
        Dim lvDP As Object
        Dim lvN2 As Object
        Dim lvPos As Integer

        lvDP = Val(lvNote.Tag)
        If txtMenuNote.Text = "" Then GoTo go_exit

        Dim lsAddNote As String
        lsAddNote = ""
        ' Wrapping in "." makes every note start and end with ".", so ".note." matches whole
        ' entries. For example, "-A.B" becomes "-.A.B.", and clearing A gives "-B".
        If Microsoft.VisualBasic.Left(txtMenuNote.Text, 1) = "-" Then
            lsAddNote = "-." & Mid(txtMenuNote.Text, 2) & "."

        Else
            lsAddNote = "." & txtMenuNote.Text & "."
        End If

        lvN2 = "." & lvNote.Text & "."
        lvPos = InStr(1, lsAddNote, lvN2)
        ' The charge stays unchanged when the box's text is not found as a whole entry, for
        ' example after the text was edited by hand.
        If lvPos < 1 Then
            GoTo go_exit
        End If

        ' Replace removes the first matching entry, and the charge is subtracted once.
        lsAddNote = Replace(lsAddNote, lvN2, ".", 1, 1)
        ' Drops the trailing "." added above. The leading wrapper dot is skipped by the Mid
        ' offsets below: 3 skips "-." and 2 skips ".".
        lsAddNote = Microsoft.VisualBasic.Left(lsAddNote, Len(lsAddNote) - 1)
        mvAddPrice = mvAddPrice - lvDP
        If Microsoft.VisualBasic.Left(lsAddNote, 1) = "-" Then
            txtMenuNote.Text = "-" & Mid(lsAddNote, 3)
        Else
            txtMenuNote.Text = Mid(lsAddNote, 2)
        End If
        GoTo go_exit

L1:
        ErrorProc("fmItemNote_chkNote_Click")
        Resume go_exit
go_exit:
        On Error Resume Next
        ' Moves the caret to the end, so further typing continues after the last entry.
        txtMenuNote.Select(txtMenuNote.TextLength, 0)

        txtMenuNote.Focus()

    End Sub

    Private Sub cmdSeat_Click(sender As System.Object, e As System.EventArgs) Handles cmdSeat.Click
        On Error Resume Next

        Dim lvButton As Button

        lvButton = TryCast(sender, Button)

        ' The seat label is appended with no "." separator. For example, Tag 2 adds "(2)".
        txtMenuNote.Text = txtMenuNote.Text & "(" & lvButton.Tag & ")"
        msSeat = "Y"
    End Sub

    Private Sub cmdCopy_Click(sender As System.Object, e As System.EventArgs) Handles cmdCopy.Click
        On Error Resume Next
        ' Toggles a leading "-" on the whole note. chkNote_CheckedChanged keeps that "-" in front
        ' when it adds or clears entries.
        If Microsoft.VisualBasic.Left(txtMenuNote.Text, 1) = "-" Then
            txtMenuNote.Text = Mid(txtMenuNote.Text, 2)
        Else
            txtMenuNote.Text = "-" & txtMenuNote.Text
        End If

    End Sub

    Private Sub cmdKB_Click(sender As System.Object, e As System.EventArgs) Handles cmdKB.Click
        On Error GoTo L1
        Dim lvInput2 As String

L0:
        lvInput2 = ""
        vMsg = _T("附加說明, 一般X3代表3份. S2代表座位第2(不要超過20碼)", "")

        If frmANumKey.ShowInput2(lvInput2, "", vMsg) = False Then GoTo go_exit
        ' Input longer than 20 characters shows a message and reopens the prompt. An empty entry,
        ' or cancelling the prompt, leaves the text unchanged.
        If Len(lvInput2) > 20 Then
            vMsg = _T("備註說明不能超過20碼", "")
            frmSure.ShowMsg(vMsg, "", "N", "", "")
            GoTo L0
        End If

        If Len(lvInput2) > 0 Then
            txtMenuNote.Text = txtMenuNote.Text & lvInput2
            txtMenuNote.Select(txtMenuNote.TextLength, 0)

        End If
        GoTo go_exit

L1:
        ErrorProc("fmItemNote_cmdKB_Click")
        Resume go_exit
go_exit:
        On Error Resume Next
        Return
    End Sub

    Private Sub chkReserve_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkReserve.CheckedChanged

    End Sub

End Class
