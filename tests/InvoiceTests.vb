''' <summary>
''' Receipts and invoices against a database made from DB/BKSQL.sql, the BK3\IP registry keys and a
''' printer port: [PORT] of a test INI points COM9 at a TcpListener on 127.0.0.1, whose bytes are
''' read back as Big5 text.
''' </summary>
Public MustInherit Class InvoiceFixture
    Implements IDisposable
    Private Shared ReadOnly Keys() As String = {"NextInvNo", "MaxInvNo", "LastInvNo", "UpdInvNo", "UpdMaxInvNo", "POS", "InvPrintPort", "InvPrintType", "InvE_Dir"}
    Private ReadOnly mSaved As New Dictionary(Of String, String)
    Private ReadOnly mSavedCnt As String = GetSetting("ID_KIT", "ADOCntStr", "AP7")
    Public ReadOnly TmpDir As String
    Public ReadOnly CntStr As String
    Private mListener As Net.Sockets.TcpListener

    Public Sub New()
        For Each k In Keys
            mSaved(k) = GetSetting("BK3", "IP", k)
            SaveSetting("BK3", "IP", k, "")
        Next
        Dim lsDb As String = NewTestDb()
        TmpDir = IO.Path.GetDirectoryName(lsDb)
        CntStr = TestCntStr(lsDb)
        goFC = New FitsConnection(CntStr)
        gOPDate = "2026/12/15"
    End Sub

    ''' <summary>Saves check C001 (牛肉麵 x1 120, 紅茶 x2 60; total 180) with its items.</summary>
    Public Sub SaveCheck()
        Dim c As New AVM03.OCHECK
        c.CheckNo = "C001" : c.CheckDate = gOPDate : c.OPDate = "" : c.BillTime = "12:00"
        c.OrderAmt = 180 : c.Discount = 0 : c.CheckAmt = 180 : c.PayType = "" : c.POSID = "01" : c.StoreID = "S1"
        Assert.True(c.AddNew(goFC))
        For Each it In {New Object() {"牛肉麵", 1, 120}, New Object() {"紅茶", 2, 60}}
            Dim i As New AVM03.ORDERI
            i.RefCheckNo = "C001" : i.OrderPID = "T1-1" : i.OrderDate = gOPDate : i.OrderTime = "12:00:00"
            i.ItemName = it(0) : i.Qty = it(1) : i.Amt = it(2) : i.ListNo = it(1)
            Assert.True(i.AddNew(goFC))
        Next
    End Sub

    ''' <summary>Points port COM9 at a new listener and returns the task that reads what is printed.</summary>
    Public Function Printer() As Threading.Tasks.Task(Of String)
        If mListener IsNot Nothing Then mListener.Stop()
        mListener = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        mListener.Start()
        gINIFile = IO.Path.Combine(TmpDir, "AP7.ini")
        IO.File.WriteAllText(gINIFile, "[PORT]" & vbCrLf & "COM9=127.0.0.1:" & CType(mListener.LocalEndpoint, Net.IPEndPoint).Port & vbCrLf)
        Dim l = mListener
        Return Threading.Tasks.Task.Run(Function()
                                            Using cl = l.AcceptTcpClient(), ms As New IO.MemoryStream
                                                cl.GetStream().CopyTo(ms)
                                                Return Text.Encoding.GetEncoding(950).GetString(ms.ToArray())
                                            End Using
                                        End Function)
    End Function

    Public Shared Function Printed(ByVal t As Threading.Tasks.Task(Of String)) As String
        Assert.True(t.Wait(5000), "nothing printed")
        Return t.Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mListener IsNot Nothing Then mListener.Stop()
        For Each k In Keys
            SaveSetting("BK3", "IP", k, mSaved(k))
        Next
        SaveSetting("ID_KIT", "ADOCntStr", "AP7", mSavedCnt)
    End Sub
End Class

Public Class ReceiptTests
    Inherits InvoiceFixture

    <Fact>
    Public Sub ReceiptHoldsItemsTotalAndChange_OrSaysWhyNot()
        SaveCheck()
        Dim lsErr As String = ""
        Dim t = Printer()
        Dim tm As New AVM03.frmTM88
        tm.AVM_PrintCheck("C001", "收現: 200, 找零: 20", "COM9", lsErr)
        Dim s = Printed(t)
        Assert.Equal("", lsErr)
        Assert.Contains("牛肉麵 x1", s)
        Assert.Contains("紅茶 x2", s)
        Assert.Contains("合計 180", s)
        Assert.Contains("找零: 20", s)

        tm.AVM_PrintCheck("C999", "", "COM9", lsErr)
        Assert.Contains("C999", lsErr)
        lsErr = ""
        tm.AVM_PrintCheck("C001", "", "COM8", lsErr)
        Assert.Contains("COM8", lsErr)
    End Sub
End Class

Public Class BKInvoiceTests
    Inherits InvoiceFixture
    Public Sub New()
        SaveCheck()
        SaveSetting("ID_KIT", "ADOCntStr", "AP7", CntStr)
        SaveSetting("BK3", "IP", "InvPrintPort", "COM9")
    End Sub

    Private Function Issue(ByRef psText As String) As BKInvoice
        Dim b As New BKInvoice With {.CheckNo = "C001", .BNo = "12345678", .ProcMsg = "找零: 20"}
        Dim t = Printer()
        If b.PrintInv() Then psText = Printed(t)
        Return b
    End Function

    <Fact>
    Public Sub RecordsPrintsAndAdvancesWithinTrack()
        SaveSetting("BK3", "IP", "NextInvNo", "AB00000049")
        SaveSetting("BK3", "IP", "MaxInvNo", "AB00000100")
        Dim s As String = ""
        Dim b = Issue(s)
        Assert.Equal("", b.ErrorMsg)
        Dim rs = goFC.Query("SELECT CheckNo, InvAmt, BNo FROM INVOICE WHERE InvNo = ?", "AB00000049")
        Assert.False(rs.EOF)
        Assert.Equal("C001", rs("CheckNo"))
        Assert.Equal(180.0, CDbl(rs("InvAmt")))
        Assert.Contains("AB-00000049", s)
        Assert.Contains("牛肉麵", s)
        Assert.Contains("總計:180", s)
        Assert.Contains("找零: 20", s)
        Assert.Equal("AB00000050", GetSetting("BK3", "IP", "NextInvNo"))
        Assert.Equal("AB00000049", GetSetting("BK3", "IP", "LastInvNo"))
    End Sub

    <Fact>
    Public Sub RangeEndIsCaught()
        SaveSetting("BK3", "IP", "NextInvNo", "AB00000100")
        SaveSetting("BK3", "IP", "MaxInvNo", "AB00000100")
        Dim s As String = ""
        Assert.Equal("", Issue(s).ErrorMsg)
        Assert.Equal("", GetSetting("BK3", "IP", "NextInvNo"))
        Assert.Equal("InvOut", GetSetting("BK3", "IP", "POS"))
        Assert.NotEqual("", Issue(s).ErrorMsg)

        SaveSetting("BK3", "IP", "NextInvNo", "AB00000101")
        Assert.Contains("超出區間", Issue(s).ErrorMsg)
    End Sub
End Class

Public Class InvNumberTests
    Inherits InvoiceFixture

    <Fact>
    Public Sub WaitingRangeTakesOverAndLowRangeAsksForNext()
        SaveSetting("BK3", "IP", "InvE_Dir", TmpDir)
        SaveSetting("BK3", "IP", "NextInvNo", "")
        Assert.False(AVM03.bmInvE.ChangeNextInvNo())
        SaveSetting("BK3", "IP", "UpdInvNo", "AC00000001")
        SaveSetting("BK3", "IP", "UpdMaxInvNo", "AC00000100")
        Assert.True(AVM03.bmInvE.ChangeNextInvNo())
        Assert.Equal("AC00000001", GetSetting("BK3", "IP", "NextInvNo"))
        Assert.Equal("AC00000100", GetSetting("BK3", "IP", "MaxInvNo"))
        Assert.Equal("AC00000001", AVM03.bmInvE.GetInvLast(IO.Path.Combine(TmpDir, "invLast.txt")))
        Assert.False(AVM03.bmInvE.CheckInvNOBENext())
        SaveSetting("BK3", "IP", "NextInvNo", "AC00000060")
        Assert.True(AVM03.bmInvE.CheckInvNOBENext())
        Assert.Equal("InvNext", GetSetting("BK3", "IP", "POS"))
    End Sub

    <Fact>
    Public Sub NextNoDupFindsIssuedNumber()
        Dim inv As New AVM03.INVOICE With {.InvNo = "AD00000007", .InvDate = "2026/12/01", .CheckNo = "C001"}
        Assert.True(inv.AddNew(goFC))
        Dim lvDate As Object = Nothing
        Assert.True(AVM03.bmInvE.CheckNextNoDup("AD00000007", lvDate))
        Assert.Equal("2026/12/01", lvDate)
        Assert.False(AVM03.bmInvE.CheckNextNoDup("AD00000008", lvDate))
    End Sub

    <Fact>
    Public Sub InvoiceFilesRoundTrip()
        Dim lsFile = IO.Path.Combine(TmpDir, "AE00000001.txt")
        Assert.True(AVM03.bmInvE.WriteInvE("2026/12/15,12:00:00,C001", New List(Of String) From {"牛肉麵:1:120: :120"}, lsFile))
        Assert.Equal({"2026/12/15,12:00:00,C001", "牛肉麵:1:120: :120"}, IO.File.ReadAllLines(lsFile))

        Dim lsLast = IO.Path.Combine(TmpDir, "invLast.txt")
        Assert.True(AVM03.bmInvE.WriteInvLast("AE00000002", "AE00000001", lsLast, ""))
        Assert.Equal("AE00000002", AVM03.bmInvE.GetInvLast(lsLast))
        Assert.Equal("", AVM03.bmInvE.GetInvLast(IO.Path.Combine(TmpDir, "none.txt")))
    End Sub
End Class
