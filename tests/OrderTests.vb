' Rules the ordering jobs rest on, through the program's own code over a fresh BKSQL database.
Public Class OrderTests

    Public Sub New()
        ' Each test gets a fresh BKSQL database from NewTestDb, and the program's shared
        ' connection is pointed at it. Rows added by one test therefore never reach another.
        FitsDB.goFC = New FitsConnection(TestCntStr(NewTestDb()))
        ' gOPDate is set to today's date in yyyy/MM/dd form, so orders and checks saved below are
        ' dated today.
        gOPDate = Format(Now, "yyyy/MM/dd")
        ' Type 1 discounts to 90%. A price of 0.01 marks a level as unused: Plain skips level 1
        ' this way. Rows of TypeNo 1101 are the set's parts, with a level in CtrlFlag and the
        ' set's name in Remark. Tea and Fries cost nothing, while Cola adds 20.
        For Each s In {"INSERT INTO MENUTYPE (TypeNo, TypeName, Price1Cap, Price2Cap, Discount) VALUES (1, 'N', 'L', 'S', 90), (2, 'SET', '', '', 0)",
                       "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, ItemType, Price1, Price2, Price3, KPType, ItemCode, AvailQty, AvailTime, CtrlFlag, Remark, OpenCode) VALUES " &
                       "(1, 1, 'Beef', '', 125, 100, 0.01, '', 'A1', 0, '', '', '', ''), (1, 2, 'Plain', '', 0.01, 50, 0.01, '', 'A2', 0, '', '', '', ''), " &
                       "(2, 1, 'SetA', 'S1', 150, 0.01, 0.01, '', 'S1', 0, '', '1', '', ''), " &
                       "(1101, 1, 'Tea', '', 0, 0, 0, '', 'Y', 0, '', 'LV1', 'SetA', ''), (1101, 2, 'Cola', 'A1', 20, 0, 0, '', 'G', 0, '', 'LV1', 'SetA', ''), " &
                       "(1101, 1, 'Fries', '', 0, 0, 0, '', 'Y', 0, '', 'LV2', 'SetA', '')"}
            FitsDB.goFC.Query(s)
        Next
    End Sub

    ' Answers the dialogs that open while pAct runs: OK on the item form, any message box closed.
    Friend Shared Sub WithDialogs(ByVal pAct As Action)
        ' The timer in Answering hands each modal form to this answer. The item form is confirmed
        ' with its default quantity, and every other dialog is closed unanswered.
        Answering(Sub(f)
                      If TypeOf f Is AVM03.fmItem Then
                          CType(f.Controls.Find("cmdOK", True)(0), Windows.Forms.Button).PerformClick()
                      Else
                          f.Close()
                      End If
                  End Sub, pAct)
    End Sub

    <Fact>
    Public Sub Welcome_DineInTakesItsTableAndOpensTheMenu()
        ' Pressing the dine-in button is expected to pick table 88 and swap the welcome form for
        ' the main menu form.
        Dim oW = AVM03.My.MyProject.Forms.fmWelcome
        CType(oW.Controls.Find("cmdTblType1", True)(0), Windows.Forms.Button).PerformClick()
        Assert.Equal("88", AVM03.bmAVM.msTblNo)
        Assert.True(AVM03.My.MyProject.Forms.fmAVM03.Visible)
        Assert.False(oW.Visible)
    End Sub

    <Fact>
    Public Sub Order_TypeDiscountPriceLevelAndCheckNumber()
        Dim oList = AVM03.My.MyProject.Forms.fmList
        Dim oGrid = AVM03.My.MyProject.Forms.fmAVM03.fgTmp
        ' Rows = 1 keeps only the header row of the order grid, so the data rows start at 1.
        oList.fgTmp.Rows = 1
        WithDialogs(Sub()
                        oList.AddOrderTmp(1, "Beef", oGrid)
                        oList.AddOrderTmp(1, "Plain", oGrid)
                    End Sub)
        Assert.Equal(3, oList.fgTmp.Rows)
        ' 125 × 90% = 112.5, which the program is expected to round half up to 113 at price level
        ' 1.
        Assert.Equal("113", oList.fgTmp(1, AVM03.fmList.FGTMP_Price) & "")       '125 at 90%, half up
        Assert.Equal("1", oList.fgTmp(1, AVM03.fmList.FGTMP_PriceType) & "")
        ' Plain's level-1 price is 0.01, so level 2 is used: 50 × 90% = 45.
        Assert.Equal("45", oList.fgTmp(2, AVM03.fmList.FGTMP_Price) & "")        'price 1 unused: level 2
        Assert.Equal("2", oList.fgTmp(2, AVM03.fmList.FGTMP_PriceType) & "")

        ' Table, area and POS number are set here because the saved check and its number are built
        ' from them.
        AVM03.bmAVM.msTblName = "T" : AVM03.bmAVM.msTblNo = "1" : AVM03.bmAVM.msAreaNo = "1"
        AVM03.bmBK3.gPOSID = "P07" : AVM03.bmBK3.gvNoByDate = "20261215"
        Dim bSaved As Boolean
        WithDialogs(Sub()
                        ' The second save follows a new order line. It must get the next check
                        ' number and store only the newly added line, not the already saved ones
                        ' again.
                        bSaved = oList.SaveOrderCheck()
                        oList.AddOrderTmp(1, "Plain", oGrid)
                        bSaved = bSaved AndAlso oList.SaveOrderCheck()
                    End Sub)
        Assert.True(bSaved)
        Dim lRs = FitsDB.goFC.Execute("SELECT CheckNo, CheckAmt FROM OCHECK ORDER BY CheckNo", 0)
        ' gvNoByDate 20261215 gives 261215, POS P07 gives 07, and the daily sequence gives 0001.
        Assert.Equal("261215070001", lRs("CheckNo") & "")                        'date, POS, sequence
        ' The first check is 113 + 45 = 158.
        Assert.Equal(158, CInt(lRs("CheckAmt")))
        lRs.MoveNext()
        Assert.Equal("261215070002", lRs("CheckNo") & "")
        ' The count is 3: Beef and Plain from the first check, plus the second Plain alone.
        Assert.Equal("3", FitsDB.goFC.Execute("SELECT COUNT(*) AS n FROM ORDERI", 0)("n") & "")   'items saved once
    End Sub

    <Fact>
    Public Sub OrderTime_WindowAndWeekday()
        Dim oList = AVM03.My.MyProject.Forms.fmList
        Dim h = Now.Hour
        Dim r1, r2, r3, r4 As Boolean
        WithDialogs(Sub()
                        ' The window runs from the start of the previous hour to the end of the
                        ' next. At 23:xx this becomes 2200-0059, so the check must allow windows
                        ' that wrap past midnight.
                        r1 = oList.OrderTimeCheck(Format((h + 23) Mod 24, "00") & "00-" & Format((h + 1) Mod 24, "00") & "59")
                        ' This window starts two hours ahead, so the current time never falls
                        ' inside it.
                        r2 = oList.OrderTimeCheck(Format((h + 2) Mod 24, "00") & "00-" & Format((h + 3) Mod 24, "00") & "00")
                        ' After [DC] comes a weekday numbered Monday = 1 to Sunday = 7. The first
                        ' call gives today's number. The second gives tomorrow's, with Sunday 7
                        ' wrapping to 1.
                        r3 = oList.OrderTimeCheck("[DC]" & Weekday(Now, FirstDayOfWeek.Monday))
                        r4 = oList.OrderTimeCheck("[DC]" & (Weekday(Now, FirstDayOfWeek.Monday) Mod 7) + 1)
                    End Sub)
        Assert.True(r1)         'also across midnight
        Assert.False(r2)
        Assert.True(r3)
        Assert.False(r4)
    End Sub

    <Fact>
    Public Sub SetMeal_TwoSetsChargedOnceAndLevelLimitScales()
        Dim oList = AVM03.My.MyProject.Forms.fmList
        oList.fgTmp.Rows = 1
        Answering(Sub(f)
                      If TypeOf f Is AVM03.fmItem Then
                          ' On the item form, the 2 button and then OK order two sets. The set
                          ' form then opens again after each tap until OK.
                          Tap(CType(f, AVM03.fmItem).cmdN02) : Tap(CType(f, AVM03.fmItem).cmdOK)        '2 sets
                      ElseIf CType(f, AVM03.fmSetAuto).txtQty02.Text = "" Then
                          Tap(CType(f, AVM03.fmSetAuto).cmdItem02)                                     'Cola (+20) once
                      Else
                          Tap(CType(f, AVM03.fmSetAuto).cmdOK)
                      End If
                  End Sub, Sub() oList.AddOrderTmp(2, "SetA", AVM03.My.MyProject.Forms.fmAVM03.fgTmp))
        ' The grid should hold the header, the set row, Cola and Fries.
        Assert.Equal(4, oList.fgTmp.Rows)
        Assert.Equal("2", oList.fgTmp(1, AVM03.fmList.FGTMP_Qty) & "")
        Assert.Equal(320, oList.getTotal())                                     '150 x 2 + 20
        ' Cola was picked once, so its quantity is 1. Fries, the only part at level LV2, follows
        ' the set quantity of 2.
        Assert.Equal({"Cola,1", "Fries,2"}, {oList.fgTmp(2, AVM03.fmList.FGTMP_ItemName) & "," & oList.fgTmp(2, AVM03.fmList.FGTMP_Qty), oList.fgTmp(3, AVM03.fmList.FGTMP_ItemName) & "," & oList.fgTmp(3, AVM03.fmList.FGTMP_Qty)})

        Dim oSet As New AVM03.S1Set("2", "SetA")
        ' DisplayItems is expected to be 1, the single level in which the customer chooses.
        Assert.Equal(1, oSet.DisplayItems)                                       'one choice level shown
        oSet.NextLevel()
        Dim oLV = oSet.CurrentLevel
        ' The limit is one item per set, so adding 1 to an empty level just reaches it.
        Assert.Equal(AVM03.CompareResult.equal, oLV.CheckQty(1))                 'limit 1 a set
        oLV.OrderItems(0).Qty = 1
        Dim r As AVM03.CompareResult
        ' One item is already chosen, so adding another exceeds the limit. That check opens a
        ' message, which WithDialogs closes.
        WithDialogs(Sub() r = oLV.CheckQty(1))
        Assert.Equal(AVM03.CompareResult.big, r)
        ' With two sets the limit doubles to 2. Adding 1 now gives equal, and adding 0 gives
        ' small.
        oSet.Qty = 2
        Assert.Equal(AVM03.CompareResult.equal, oLV.CheckQty(1))
        Assert.Equal(AVM03.CompareResult.small, oLV.CheckQty(0))
    End Sub

    <Fact>
    Public Sub SetMeal_SidesOnlyThenUnusedRowsServedLaterCopiesAndQuantityInput()
        ' Soup sits at LV1 but its Remark does not name SetA, so it must never show in SetA. The
        ' LV3 cake is the item the test expects to be served later.
        FitsDB.goFC.Query("INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, ItemType, Price1, Price2, Price3, KPType, ItemCode, AvailQty, AvailTime, CtrlFlag, Remark, OpenCode) VALUES " &
                          "(1101, 3, 'Soup', 'Q1', 0, 0, 0, '', 'C', 0, '', 'LV1', 'X', ''), (1101, 1, '稍後Cake', '', 0, 0, 0, '', 'Y', 0, '', 'LV3', 'SetA', '')")
        Dim oList = AVM03.My.MyProject.Forms.fmList
        Dim fOrder = Sub() oList.AddOrderTmp(2, "SetA", AVM03.My.MyProject.Forms.fmAVM03.fgTmp)
        oList.fgTmp.Rows = 1
        Dim n As Integer = 0
        Answering(Sub(f)
                      ' A frmSure prompt is closed without confirming. Exit Sub keeps each dialog
                      ' from falling through to the set-form cast below.
                      If TypeOf f Is AVM03.fmItem Then Tap(CType(f, AVM03.fmItem).cmdN02) : Tap(CType(f, AVM03.fmItem).cmdOK) : Exit Sub
                      If TypeOf f Is AVM03.frmSure Then f.Close() : Exit Sub
                      Dim sa = CType(f, AVM03.fmSetAuto)
                      ' chkOrderS2 asks for the sides only, without the set itself.
                      sa.chkOrderS2.Checked = True
                      n += 1
                      ' n picks the button for each showing of the set form: first Tea, then Cola,
                      ' then OK every time after that.
                      Tap({sa.cmdItem01, sa.cmdItem02, sa.cmdOK}(Math.Min(n, 3) - 1))           'Tea, then Cola (+20)
                  End Sub, fOrder)
        Assert.Equal("Tea,0", oList.fgTmp(1, AVM03.fmList.FGTMP_ItemName) & "," & oList.fgTmp(1, AVM03.fmList.FGTMP_Amt))
        ' Ordering sides only drops the set price. Tea keeps its 0 and Cola its 20.
        Assert.Equal(20, oList.getTotal())                                      'sides only: Cola keeps its price

        ' Rows = 1 starts a new order, so this set's own row comes back.
        oList.fgTmp.Rows = 1                                                    'the next set has its set row again
        Dim lsQtyAfterInput As String = ""
        n = 0
        Answering(Sub(f)
                      If TypeOf f Is AVM03.fmItem Then
                          Tap(CType(f, AVM03.fmItem).cmdN02) : Tap(CType(f, AVM03.fmItem).cmdOK)        '2 sets
                      ElseIf TypeOf f Is AVM03.frmNumKey Then
                          ' 0.4 typed as the set quantity is expected to be refused. The quantity
                          ' box must stay at 2.
                          CType(f, AVM03.frmNumKey).txtKey.Text = "0.4" : Tap(CType(f, AVM03.frmNumKey).cmdOK)
                      ElseIf TypeOf f Is AVM03.frmSure Then
                          f.Close()
                      ElseIf lsQtyAfterInput = "" Then
                          lsQtyAfterInput = "asked"
                          Tap(CType(f, AVM03.fmSetAuto).cmdQty)
                      Else
                          ' The quantity box is read on the first set form shown after the keypad
                          ' input. The string "asked" marks that the form is not done yet.
                          If lsQtyAfterInput = "asked" Then lsQtyAfterInput = CType(f, AVM03.fmSetAuto).txtSetQty.Text
                          n += 1
                          ' Cola is tapped on the next two showings, once for each of the two
                          ' sets, and then OK.
                          Tap(If(n < 3, CType(f, AVM03.fmSetAuto).cmdItem02, CType(f, AVM03.fmSetAuto).cmdOK))    'Cola, once a set
                      End If
                  End Sub, fOrder)
        Assert.Equal("2", lsQtyAfterInput)                                       'a quantity rounding to 0 is refused
        Dim lsRows As New List(Of String)
        For r = 1 To oList.fgTmp.Rows - 1
            ' The served-later copies must continue the order-line numbering 1, 2, 3…, with no
            ' gaps or repeats.
            Assert.Equal(CStr(r), oList.fgTmp(r, AVM03.fmList.FGTMP_ListNo) & "")    'served-later copies numbered on
            lsRows.Add(oList.fgTmp(r, AVM03.fmList.FGTMP_ItemName) & "," & oList.fgTmp(r, AVM03.fmList.FGTMP_Qty))
        Next
        Assert.Equal({"SetA,2", "Cola,2", "Fries,2", "稍後Cake,1", "稍後Cake,1"}, lsRows)    'no unused Soup
        ' 150 × 2 for the sets + 20 × 2 for Cola = 340.
        Assert.Equal(340, oList.getTotal())
    End Sub
End Class
