' A paid order saved by fmList (SaveOrderCheck, as the pay button calls it) issues its invoice:
' in AP7 mode (AP7\IP\InvE_AP7=Y) the e-invoice of ProcInvoice, otherwise through BKInvoice.
' The range AB00000050 ends with the order, so the waiting range AC takes over.
Public Class InvoicePathTests
    Inherits InvoiceFixture
    ''' <summary>
    ''' Read once per test instance so that PayOrder's Finally can put the AP7 mode back, since the
    ''' fixture's Dispose restores only the BK3\IP keys and the connection string.
    ''' </summary>
    Private ReadOnly mSavedAP7 As String = GetSetting("AP7", "IP", "InvE_AP7")

    ' Starts fmList with the invoice settings, pays 牛肉麵 120 + 紅茶 30 with buyer 12345675 (as
    ' the payment screen hands them back) and returns the check number and what the invoice printer got.
    Private Function PayOrder(ByVal psInvE_AP7 As String, ByRef psCheckNo As String) As String
        SaveSetting("AP7", "IP", "InvE_AP7", psInvE_AP7)
        ' NextInvNo equals MaxInvNo, so this order's invoice takes the last number of the AB range
        ' and the numbering must then move to the UpdInvNo/UpdMaxInvNo pair.
        For Each kv In {"InvPrintType=T70E2", "InvPrintPort=COM9", "InvE_Dir=" & TmpDir, "NextInvNo=AB00000050", "MaxInvNo=AB00000050", "UpdInvNo=AC00000001", "UpdMaxInvNo=AC00000100"}
            SaveSetting("BK3", "IP", Split(kv, "=")(0), Split(kv, "=")(1))
        Next
        ' The stored connection string is emptied, so the path without AP7 can show that paying
        ' wrote the current CntStr back to this key.
        SaveSetting("ID_KIT", "ADOCntStr", "AP7", "")
        gCntStr = CntStr
        goFC.Query("INSERT INTO MENUTYPE (TypeNo, TypeName, Remark, Price1Cap, Price2Cap, Price3Cap, Discount) VALUES (1, 'N', '', '', '', '', 0)")
        goFC.Query("INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, ItemType, Price1, Price2, Price3, KPType, ItemCode, AvailQty, AvailTime, CtrlFlag, Remark, OpenCode) VALUES " &
                   "(1, 1, '牛肉麵', '', 120, 0, 0, '', 'A1', 0, '', '', '', ''), (1, 2, '紅茶', '', 30, 0, 0, '', 'A2', 0, '', '', '', '')")
        ' InvHeadSkip 2 and InvTailJump 3 come back in the AP7 printout as the ESC d 2 and ESC d 3
        ' feeds.
        goFC.Query("INSERT INTO PARAM VALUES ('InvE', 'Y'), ('StoreID', 'S01'), ('InvHeadSkip', '2'), ('InvTailJump', '3')")
        AVM03.bmBK3.InitBK3()
        AVM03.bmBK3.gvNoByDate = "20261215"
        Dim oList As AVM03.fmList = Nothing
        ' fmList is built inside WithDialogs so that any dialog raised by its setup is answered
        ' instead of waiting for a user.
        OrderTests.WithDialogs(Sub() oList = New AVM03.fmList())
        AVM03.bmAVM.msTblName = "內用M"
        Try
            ' The listener has to exist, and the INI has to name its port, before SaveOrderCheck
            ' prints.
            Dim t = Printer()
            Dim bSaved As Boolean
            ' msInvBNo is private, so reflection plants the buyer number. It then shows up in
            ' INVOICE.BNo, in the printed bytes and in the INVE rows.
            GetType(AVM03.fmList).GetField("msInvBNo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(oList, "12345675")
            OrderTests.WithDialogs(Sub()
                                       oList.AddOrderTmp(1, "牛肉麵", AVM03.My.MyProject.Forms.fmAVM03.fgTmp)
                                       oList.AddOrderTmp(1, "紅茶", AVM03.My.MyProject.Forms.fmAVM03.fgTmp)
                                       bSaved = oList.SaveOrderCheck()
                                   End Sub)
            Assert.True(bSaved)
            psCheckNo = goFC.Query("SELECT CheckNo FROM OCHECK")("CheckNo")
            Dim rs = goFC.Query("SELECT CheckNo, InvAmt, BNo FROM INVOICE WHERE InvNo = ?", "AB00000050")
            Assert.Equal(psCheckNo, rs("CheckNo"))
            ' 120 + 30 = 150, the whole order on one invoice.
            Assert.Equal(150.0, CDbl(rs("InvAmt")))
            Assert.Equal("12345675", rs("BNo"))
            ' AB00000050 was the last number of its range, so the next number and the maximum now
            ' come from the waiting AC pair.
            Assert.Equal("AC00000001", GetSetting("BK3", "IP", "NextInvNo"))     'range end: the waiting range
            Assert.Equal("AC00000100", GetSetting("BK3", "IP", "MaxInvNo"))
            Dim s = Printed(t)
            Assert.Contains("AB-00000050", s)
            Assert.Contains("12345675", s)
            Assert.Contains("牛肉麵", s)
            Return s
        Finally
            ' Runs even when an assertion fails, so the form is closed and the AP7 mode restored
            ' for the next test.
            oList.Close()
            SaveSetting("AP7", "IP", "InvE_AP7", mSavedAP7)
        End Try
    End Function

    <Fact>
    Public Sub AP7_EInvoiceRowsFilesAndPrint()
        Dim lsCheckNo As String = ""
        Dim s = PayOrder("Y", lsCheckNo)
        ' The printed bytes open with the init sequence and the head skip of 2, and they end with
        ' the tail feed of 3 and the cut.
        Assert.StartsWith(AVM03.frmTM88.ESC_INIT & ChrW(27) & "d" & ChrW(2), s)   'head skip, then the tail feed
        Assert.EndsWith(ChrW(27) & "d" & ChrW(3) & AVM03.frmTM88.ESC_CUT, s)
        Dim rs = goFC.Query("SELECT LineText FROM INVE WHERE InvNo = ? AND ListNo > 0 ORDER BY ListNo", "AB00000050")
        ' With a buyer number the lines carry prices before tax: 120 / 1.05 = 114.2857, and 30 /
        ' 1.05 = 28.5714 on the second item.
        Assert.Equal("牛肉麵:1:114.2857: :120", rs("LineText"))                  'buyer: prices before tax
        Assert.Equal("12345675", goFC.Query("SELECT LineText FROM INVE WHERE LineType = 'BNO'")("LineText"))
        ' The e-invoice path writes one ADD file per invoice number under InvE_Dir.
        Dim lsAdd = IO.File.ReadAllLines(IO.Path.Combine(TmpDir, "ADD", "AB00000050.txt"))
        Assert.StartsWith("2026/12/15,", lsAdd(0))
        Assert.Contains("," & lsCheckNo & ",12345675,", lsAdd(0))
        ' The file holds a header line followed by one line per item, which makes three lines for
        ' two items.
        Assert.Equal(3, lsAdd.Length)
        Assert.Equal("紅茶:1:28.5714: :30", lsAdd(2))
        Assert.Equal("AB00000050", GetSetting("BK3", "IP", "LastInvNo"))
        ' invLast.txt records the next number after the range switch, not the number that was just
        ' issued.
        Assert.Equal("AC00000001", AVM03.bmInvE.GetInvLast(IO.Path.Combine(TmpDir, "invLast.txt")))
    End Sub

    <Fact>
    Public Sub WithoutAP7_BKInvoiceIssuesIt()
        Dim lsCheckNo As String = ""
        Dim s = PayOrder("", lsCheckNo)
        Assert.Contains(lsCheckNo, s)
        ' On the path without AP7, no INVE rows are written.
        Assert.Equal("0", goFC.Query("SELECT COUNT(*) AS n FROM INVE")("n") & "")
        Assert.Equal(CntStr, GetSetting("ID_KIT", "ADOCntStr", "AP7"))
    End Sub
End Class
