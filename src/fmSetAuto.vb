''' <summary>
''' Lets the user build a multi-level set item and writes the result into a grid. ShowForm creates
''' the set from the type number and item name. If the set has nothing to display, ShowForm writes
''' the order at once and shows no dialog. Otherwise thirty button and quantity-box slots show the
''' current page of the current level. The level and page buttons move through the set and redraw
''' through DisplayPage. Item buttons add to an item's quantity and clicking a quantity box takes
''' one away. When the dialog ends with OK, ShowForm outputs the set to the grid.
''' </summary>
Public Class fmSetAuto
    ''' <summary>
    ''' mButtonList and mQtyTextList are parallel lists: index i pairs a button with its quantity
    ''' box. InitForm fills both in the same order, and DisplayPage and the item click handler
    ''' depend on that shared index.
    ''' </summary>
    Dim mButtonList As New List(Of Button)
    Dim mQtyTextList As New List(Of TextBox)
    ''' <summary>
    ''' The set being edited, created anew on each ShowForm call. Every handler reads it, so none of
    ''' them can run before ShowForm has assigned it.
    ''' </summary>
    Private _SetItems As S1Set
    ''' <summary>
    ''' The type number is kept for the item click handler's fallback note query.
    ''' </summary>
    Dim msTypeNo As String = ""
    Dim msItemName As String = ""
    ''' <summary>
    ''' Returns True when the grid received the order, either directly or after OK, and False when
    ''' the dialog ends any other way.
    ''' </summary>
    Public Function ShowForm(ByVal psTypeNo As String, ByVal psItemName As String, ByVal piQty As Integer, ByRef pGrid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic) As Boolean
        On Error GoTo Err_Handler
        Dim bSuccess As Boolean = False
        lblItemName.Text = psItemName
        msTypeNo = psTypeNo
        msItemName = psItemName

        ' InitForm fills the slot lists that DisplayPage loops over, so it must run before the
        ' first DisplayPage. Its "1" in txtSetQty is overwritten by the set quantity two lines
        ' below.
        InitForm()
        cmdPrev.Visible = False
        cmdNext.Visible = False
        _SetItems = New S1Set(psTypeNo, psItemName)
        _SetItems.Qty = piQty
        txtSetQty.Text = _SetItems.Qty
        ' With nothing to display, the order goes straight to the grid and the dialog never opens.
        If _SetItems.DisplayItems = 0 Then
            _SetItems.OutputOrder(pGrid)
            Return True
        Else
            ' The return value of NextLevel decides whether Next is offered. Prev was hidden
            ' above, so the user starts with nothing before this level.
            cmdNext.Visible = _SetItems.NextLevel()
            ' GotoFirstPage's return value decides whether Page Down shows. Page Up stays hidden
            ' because the first page has nothing before it.
            cmdPageDown.Visible = _SetItems.CurrentLevel.GotoFirstPage()
            cmdPageUP.Visible = False
            DisplayPage()
        End If

        ' Any result other than OK, including closing the window, leaves the grid untouched.
        Select Case ShowDialog()
            Case Windows.Forms.DialogResult.OK
                _SetItems.OutputOrder(pGrid)
                Return True
            Case Else
                Return False
        End Select
        bSuccess = True
L1:
        On Error GoTo 0
        Return bSuccess
' Any runtime error is reported through ErrorProc with the method name, and Resume L1 returns
' bSuccess, which is still False at that point.
Err_Handler:
        ErrorProc("ShowForm")
        Resume L1
        Return bSuccess
    End Function
    ''' <summary>
    ''' Redraws all thirty slots from whatever the current level's indexer returns for slot numbers
    ''' 0 to 29.
    ''' </summary>
    Private Sub DisplayPage()
        Dim mItem As ISetItem
        Dim mLevel As S1LV
        Dim i As Integer
        mLevel = _SetItems.CurrentLevel
        ' A single-page level hides the paging buttons. Otherwise ShowForm and the level and page
        ' handlers set them for the page shown.
        If mLevel.Pages = 1 Then
            cmdPageDown.Visible = False
            cmdPageUP.Visible = False
        End If

        ' Everything is hidden first, so slots filled by a fuller earlier page don't stay on
        ' screen.
        For i = 0 To mButtonList.Count - 1
            mButtonList(i).Visible = False
            mQtyTextList(i).Visible = False
        Next
        For i = 0 To mButtonList.Count - 1
            mItem = mLevel(i)
            ' A Nothing entry leaves its slot hidden, so a short page shows only its own items.
            If mItem Is Nothing Then Continue For
            mButtonList(i).Visible = True
            mQtyTextList(i).Visible = True
            mButtonList(i).BackColor = mItem.Color
            mButtonList(i).Text = mItem.ItemName
            ' A zero quantity shows as an empty box rather than "0".
            If mItem.Qty = 0 Then
                mQtyTextList(i).Text = ""
            Else
                mQtyTextList(i).Text = mItem.Qty
            End If

            ' Both controls carry the item in Tag, so the shared click handlers find the item from
            ' the sender alone.
            mButtonList(i).Tag = mItem
            mQtyTextList(i).Tag = mItem
        Next
    End Sub
    Private Sub InitForm()
        Dim i As Integer

        ' The lists are cleared before refilling, so calling ShowForm again on the same form
        ' instance doesn't double them.
        mButtonList.Clear()
        mButtonList.Add(cmdItem01)
        mButtonList.Add(cmdItem02)
        mButtonList.Add(cmdItem03)
        mButtonList.Add(cmdItem04)
        mButtonList.Add(cmdItem05)
        mButtonList.Add(cmdItem06)
        mButtonList.Add(cmdItem07)
        mButtonList.Add(cmdItem08)
        mButtonList.Add(cmdItem09)
        mButtonList.Add(cmdItem10)
        mButtonList.Add(cmdItem11)
        mButtonList.Add(cmdItem12)
        mButtonList.Add(cmdItem13)
        mButtonList.Add(cmdItem14)
        mButtonList.Add(cmdItem15)
        mButtonList.Add(cmdItem16)
        mButtonList.Add(cmdItem17)
        mButtonList.Add(cmdItem18)
        mButtonList.Add(cmdItem19)
        mButtonList.Add(cmdItem20)

        mButtonList.Add(cmdItem21)
        mButtonList.Add(cmdItem22)
        mButtonList.Add(cmdItem23)
        mButtonList.Add(cmdItem24)
        mButtonList.Add(cmdItem25)
        mButtonList.Add(cmdItem26)
        mButtonList.Add(cmdItem27)
        mButtonList.Add(cmdItem28)
        mButtonList.Add(cmdItem29)
        mButtonList.Add(cmdItem30)

        mQtyTextList.Clear()
        mQtyTextList.Add(txtQty01)
        mQtyTextList.Add(txtQty02)
        mQtyTextList.Add(txtQty03)
        mQtyTextList.Add(txtQty04)
        mQtyTextList.Add(txtQty05)
        mQtyTextList.Add(txtQty06)
        mQtyTextList.Add(txtQty07)
        mQtyTextList.Add(txtQty08)
        mQtyTextList.Add(txtQty09)
        mQtyTextList.Add(txtQty10)
        mQtyTextList.Add(txtQty11)
        mQtyTextList.Add(txtQty12)
        mQtyTextList.Add(txtQty13)
        mQtyTextList.Add(txtQty14)
        mQtyTextList.Add(txtQty15)
        mQtyTextList.Add(txtQty16)
        mQtyTextList.Add(txtQty17)
        mQtyTextList.Add(txtQty18)
        mQtyTextList.Add(txtQty19)
        mQtyTextList.Add(txtQty20)

        mQtyTextList.Add(txtQty21)
        mQtyTextList.Add(txtQty22)
        mQtyTextList.Add(txtQty23)
        mQtyTextList.Add(txtQty24)
        mQtyTextList.Add(txtQty25)
        mQtyTextList.Add(txtQty26)
        mQtyTextList.Add(txtQty27)
        mQtyTextList.Add(txtQty28)
        mQtyTextList.Add(txtQty29)
        mQtyTextList.Add(txtQty30)

        ' All slots start hidden and blank until DisplayPage fills the ones the current page uses.
        For i = 0 To mButtonList.Count - 1
            mButtonList(i).Text = ""
            mButtonList(i).Visible = False
        Next
        For i = 0 To mQtyTextList.Count - 1
            mQtyTextList(i).Text = ""
            mQtyTextList(i).Visible = False
        Next
        txtSetQty.Text = "1"
        chkOrderS2.Checked = False
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The checkbox is copied into the set before closing, so OutputOrder in ShowForm sees it.
        _SetItems.OrderS2 = chkOrderS2.Checked
        ' Setting DialogResult closes the modal dialog, and ShowDialog in ShowForm returns OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
        ' The return value of PrevLevel decides whether Prev stays visible. Next is always shown
        ' after moving back, and the new level opens on its first page.
        cmdPrev.Visible = _SetItems.PrevLevel()
        cmdNext.Visible = True
        cmdPageDown.Visible = _SetItems.CurrentLevel.GotoFirstPage()
        cmdPageUP.Visible = False
        DisplayPage()
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' Prev is always shown after moving forward. The return value of NextLevel decides whether
        ' Next stays visible.
        cmdPrev.Visible = True
        cmdNext.Visible = _SetItems.NextLevel()
        cmdPageDown.Visible = _SetItems.CurrentLevel.GotoFirstPage()
        cmdPageUP.Visible = False
        DisplayPage()
    End Sub

    ''' <summary>
    ''' One handler serves all thirty item buttons. On an item's first pick (quantity 0) it may
    ''' first offer a note picker. It then asks the item's level whether one more unit fits.
    ''' </summary>
    Private Sub cmdItem01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdItem30.Click, cmdItem29.Click, cmdItem28.Click, cmdItem27.Click, cmdItem26.Click, _
                                                                                                   cmdItem25.Click, cmdItem24.Click, cmdItem23.Click, cmdItem22.Click, cmdItem21.Click, _
                                                                                                   cmdItem20.Click, cmdItem19.Click, cmdItem18.Click, cmdItem17.Click, cmdItem16.Click, _
                                                                                                   cmdItem15.Click, cmdItem14.Click, cmdItem13.Click, cmdItem12.Click, cmdItem11.Click, _
                                                                                                   cmdItem10.Click, cmdItem09.Click, cmdItem08.Click, cmdItem07.Click, cmdItem06.Click, _
                                                                                                   cmdItem05.Click, cmdItem04.Click, cmdItem03.Click, cmdItem02.Click, cmdItem01.Click
        Dim sAddPrice, spItemNote As String
        Dim oButton As Button
        Dim mItem As ISetItem
        On Error GoTo Err_Handler
        oButton = TryCast(sender, Button)
        mItem = TryCast(oButton.Tag, ISetItem)
        Dim j As Integer
        ' Note lookup happens only when the item has no quantity yet, so later picks of the same
        ' item skip the note dialog.
        If mItem.Qty = 0 Then
            Dim fs As FitsRS
            ' The first query looks for notes under type 1001 whose Remark matches the item name.
            vSQL = "SELECT ItemNote, '' as Remark "
            vSQL = vSQL & " From MENUNOTE"
            vSQL = vSQL & " Where TypeNo = 1001 "
            vSQL = vSQL & "   And Remark = " & QuotStr(mItem.ItemName, False)
            vSQL = vSQL & " ORDER BY ListNo"
            fs = FitsDB.goFC.Execute(vSQL, 0)

            ' With no name-specific notes, the code falls back to every note for the form's own
            ' type number.
            If fs.EOF Then
                vSQL = "SELECT ItemNote, '' as Remark "
                vSQL = vSQL & " From MENUNOTE"
                vSQL = vSQL & " Where TypeNo = " & ValFS(msTypeNo)
                vSQL = vSQL & " ORDER BY ListNo"
                fs = FitsDB.goFC.Execute(vSQL, 0)

            End If
            ' The note picker opens only if one of the two queries returned rows. The note text it
            ' returns through spItemNote is stored on the item only when the picker returns True.
            If fs.EOF = False Then
                If fmItemNote.ShowForm("1001", spItemNote, sAddPrice, mItem.ItemName) = True Then
                    mItem.ItemNote = spItemNote
                End If
            End If

        End If

        ' equal adds one and moves on by itself: to the next level if Next is showing, otherwise
        ' through OK, which closes the dialog. Any result other than equal or small leaves
        ' the quantity unchanged.
        Select Case mItem.LVITem.CheckQty(1)
            Case CompareResult.equal
                mItem.Qty += 1
                If cmdNext.Visible = True Then
                    cmdNext.PerformClick()
                Else
                    cmdOK.PerformClick()
                End If
                Exit Sub
            Case CompareResult.small
                mItem.Qty += 1
                ' IndexOf finds which slot the sender occupies, so the matching quantity box is
                ' updated, since this handler serves every slot.
                j = mButtonList.IndexOf(oButton)
                mQtyTextList(j).Text = mItem.Qty
        End Select
L1:
        On Error GoTo 0
        Exit Sub
' Errors such as a failed query or a button without an item in Tag are reported through ErrorProc.
' The handler then exits without further change.
Err_Handler:
        ErrorProc("cmdItem01_Click")
        Resume L1
    End Sub
    ''' <summary>
    ''' One handler serves all thirty quantity boxes. Each click removes one unit, and nothing
    ''' happens at 0. Unlike DisplayPage, this handler writes "0" into the box: from 2, two clicks
    ''' show 1 and then "0", and a third click does nothing.
    ''' </summary>
    Private Sub txtQty01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQty30.Click, txtQty29.Click, txtQty28.Click, txtQty27.Click, txtQty26.Click, _
                                                                                                   txtQty25.Click, txtQty24.Click, txtQty23.Click, txtQty22.Click, txtQty21.Click, _
                                                                                                   txtQty20.Click, txtQty19.Click, txtQty18.Click, txtQty17.Click, txtQty16.Click, _
                                                                                                   txtQty15.Click, txtQty14.Click, txtQty13.Click, txtQty12.Click, txtQty11.Click, _
                                                                                                   txtQty10.Click, txtQty09.Click, txtQty08.Click, txtQty07.Click, txtQty06.Click, _
                                                                                                   txtQty05.Click, txtQty04.Click, txtQty03.Click, txtQty02.Click, txtQty01.Click
        Dim oTextBox As TextBox
        Dim mItem As ISetItem
        oTextBox = TryCast(sender, TextBox)
        mItem = TryCast(oTextBox.Tag, ISetItem)
        If mItem.Qty > 0 Then
            mItem.Qty -= 1
            oTextBox.Text = mItem.Qty
        End If
    End Sub
    Private Sub txtQty01_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQty30.DoubleClick, txtQty29.DoubleClick, txtQty28.DoubleClick, txtQty27.DoubleClick, txtQty26.DoubleClick, _
                                                                                                          txtQty25.DoubleClick, txtQty24.DoubleClick, txtQty23.DoubleClick, txtQty22.DoubleClick, txtQty21.DoubleClick, _
                                                                                                          txtQty20.DoubleClick, txtQty19.DoubleClick, txtQty18.DoubleClick, txtQty17.DoubleClick, txtQty16.DoubleClick, _
                                                                                                          txtQty15.DoubleClick, txtQty14.DoubleClick, txtQty13.DoubleClick, txtQty12.DoubleClick, txtQty11.DoubleClick, _
                                                                                                          txtQty10.DoubleClick, txtQty09.DoubleClick, txtQty08.DoubleClick, txtQty07.DoubleClick, txtQty06.DoubleClick, _
                                                                                                          txtQty05.DoubleClick, txtQty04.DoubleClick, txtQty03.DoubleClick, txtQty02.DoubleClick, txtQty01.DoubleClick

    End Sub
    Private Sub cmdPageUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPageUP.Click
        ' The return value of PrevPage decides whether Page Up remains. Page Down is always shown,
        ' because the page just left is still ahead.
        cmdPageUP.Visible = _SetItems.CurrentLevel.PrevPage()
        cmdPageDown.Visible = True

        DisplayPage()
    End Sub

    Private Sub cmdPageDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPageDown.Click
        ' The return value of NextPage decides whether Page Down remains. Page Up is always shown,
        ' because a page now lies behind.
        cmdPageDown.Visible = _SetItems.CurrentLevel.NextPage()
        cmdPageUP.Visible = True
        DisplayPage()
    End Sub
    Private Sub cmdQtyMinus1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQtyMinus1.Click
        ' The set quantity never drops below 1. At 1 this button does nothing and the page is not
        ' redrawn.
        If _SetItems.Qty > 1 Then
            _SetItems.Qty -= 1
            txtSetQty.Text = _SetItems.Qty
            DisplayPage()
        End If
    End Sub

    Private Sub cmdQtyAdd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQtyAdd1.Click
        ' No upper limit is checked here. The page is redrawn after every change.
        _SetItems.Qty += 1
        txtSetQty.Text = _SetItems.Qty
        DisplayPage()
    End Sub

    Private Sub cmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQty.Click
        Dim psInput As String = ""
        ' Cancelling the keypad changes nothing. Only a confirmed entry is checked and applied.
        If frmNumKey.ShowInput(psInput, _T("請輸入主餐數量", ""), "") = True Then

            ' A fractional entry is rounded by CInt: 2.7 becomes 3 and 2.5 becomes 2. Input that
            ' rounds to 0 or below, non-numeric or empty input included, gets the zero message.
            If CInt(Val(psInput)) <= 0 Then
                frmSure.ShowMsg(_T("主餐數量不可為零", ""), _T("請輸入主餐數量", ""), "N", "", "")
            Else
                _SetItems.Qty = CInt(Val(psInput))
                txtSetQty.Text = _SetItems.Qty
                DisplayPage()
            End If
        End If
    End Sub
End Class
