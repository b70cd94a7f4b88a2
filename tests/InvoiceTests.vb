''' <summary>
''' Receipts and invoices against a database made from DB/BKSQL.sql, the BK3\IP registry keys and a
''' printer port: [PORT] of a test INI points COM9 at a TcpListener on 127.0.0.1, whose bytes are
''' read back as Big5 text.
''' </summary>
Public MustInherit Class InvoiceFixture
    Implements IDisposable
    ''' <summary>
    ''' These BK3\IP keys are blanked for each test and written back in Dispose, so a test starts
    ''' with no invoice range and no printer settings.
    ''' </summary>
    Private Shared ReadOnly Keys() As String = {"NextInvNo", "MaxInvNo", "LastInvNo", "UpdInvNo", "UpdMaxInvNo", "POS", "InvPrintPort", "InvPrintType", "InvE_Dir"}
    Private ReadOnly mSaved As New Dictionary(Of String, String)
    ''' <summary>
    ''' This field initializer runs before the constructor body, so it keeps the value that was
    ''' stored before any test code ran.
    ''' </summary>
    Private ReadOnly mSavedCnt As String = GetSetting("ID_KIT", "ADOCntStr", "AP7")
    Public ReadOnly TmpDir As String
    Public ReadOnly CntStr As String
    Private mListener As Net.Sockets.TcpListener

    Public Sub New()
        For Each k In Keys
            mSaved(k) = GetSetting("BK3", "IP", k)
            SaveSetting("BK3", "IP", k, "")
        Next
        ' Each fixture gets a fresh database. Its directory also holds the test INI, the ADD files
        ' and invLast.txt.
        Dim lsDb As String = NewTestDb()
        TmpDir = IO.Path.GetDirectoryName(lsDb)
        CntStr = TestCntStr(lsDb)
        goFC = New FitsConnection(CntStr)
        ' The business date is fixed so that the invoice rows and the ADD file dates are
        ' predictable.
        gOPDate = "2026/12/15"
    End Sub

    ''' <summary>Points port COM9 at a new listener and returns the task that reads what is printed.</summary>
    Public Function Printer() As Threading.Tasks.Task(Of String)
        ' Each call replaces the previous listener, and only the newest listener's bytes are read
        ' back.
        If mListener IsNot Nothing Then mListener.Stop()
        ' Port 0 lets the OS pick a free loopback port. The port it picked is written into the INI
        ' below.
        mListener = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        mListener.Start()
        gINIFile = IO.Path.Combine(TmpDir, "AP7.ini")
        IO.File.WriteAllText(gINIFile, "[PORT]" & vbCrLf & "COM9=127.0.0.1:" & CType(mListener.LocalEndpoint, Net.IPEndPoint).Port & vbCrLf)
        ' Copied into a local so that the task keeps reading this listener even if a later Printer
        ' call replaces mListener.
        Dim l = mListener
        Return Threading.Tasks.Task.Run(Function()
                                            ' The task accepts one connection and reads until the
                                            ' printing side closes it. The bytes are then decoded
                                            ' with code page 950 (Big5) so that Chinese item names
                                            ' can be asserted.
                                            Using cl = l.AcceptTcpClient(), ms As New IO.MemoryStream
                                                cl.GetStream().CopyTo(ms)
                                                Return Text.Encoding.GetEncoding(950).GetString(ms.ToArray())
                                            End Using
                                        End Function)
    End Function

    Public Shared Function Printed(ByVal t As Threading.Tasks.Task(Of String)) As String
        ' Fails the test if no connection has closed within 5000 ms, for example when nothing was
        ' sent to COM9.
        Assert.True(t.Wait(5000), "nothing printed")
        Return t.Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mListener IsNot Nothing Then mListener.Stop()
        For Each k In Keys
            SaveSetting("BK3", "IP", k, mSaved(k))
        Next
        ' The connection-string key is restored too, because the invoice path tests overwrite it.
        SaveSetting("ID_KIT", "ADOCntStr", "AP7", mSavedCnt)
    End Sub
End Class

Public Class ReceiptTests
    Inherits InvoiceFixture

    <Fact>
    Public Sub Receipt_SaysWhyNotPrinted()
        Dim c As New AVM03.OCHECK
        c.CheckNo = "C001" : c.CheckDate = gOPDate : c.OPDate = "" : c.BillTime = "12:00"
        c.OrderAmt = 180 : c.Discount = 0 : c.CheckAmt = 180 : c.PayType = "" : c.POSID = "01" : c.StoreID = "S1"
        Assert.True(c.AddNew(goFC))
        Dim lsErr As String = ""
        Dim tm As New AVM03.frmTM88
        ' No OCHECK row has number C999, so the error message has to name that check number.
        tm.AVM_PrintCheck("C999", "", "COM9", lsErr)
        Assert.Contains("C999", lsErr)
        lsErr = ""
        ' Check C001 exists but the port is COM8, so this time the error names the port.
        tm.AVM_PrintCheck("C001", "", "COM8", lsErr)
        Assert.Contains("COM8", lsErr)
    End Sub
End Class

Public Class InvNumberTests
    Inherits InvoiceFixture

    <Fact>
    Public Sub NoWaitingRangeAndLowRangeAsksForNext()
        ' Every range key was blanked, so there is no waiting range to switch to and the call
        ' returns False.
        Assert.False(AVM03.bmInvE.ChangeNextInvNo())
        SaveSetting("BK3", "IP", "NextInvNo", "AC00000001")
        SaveSetting("BK3", "IP", "MaxInvNo", "AC00000100")
        ' From 1 to 100, plenty of numbers remain and no request is made. From 60 (41 numbers
        ' left), it asks for the next range and records InvNext under POS.
        Assert.False(AVM03.bmInvE.CheckInvNOBENext())
        SaveSetting("BK3", "IP", "NextInvNo", "AC00000060")
        Assert.True(AVM03.bmInvE.CheckInvNOBENext())
        Assert.Equal("InvNext", GetSetting("BK3", "IP", "POS"))
    End Sub
End Class

Public Class InvTermTests
    Inherits InvoiceFixture

    <Fact>
    Public Sub FirstDayOfOddMonth_WarnsOfTheUnchangedTrack()
        ' Reading My.Forms creates the default instances, so their own setup runs while the date
        ' still belongs to the old period.
        Dim lForms As Object() = {AVM03.My.MyProject.Forms.fmWelcome, AVM03.My.MyProject.Forms.fmList}    'made (and set up) before the day
        For Each kv In {"InvPrintType=T70E2", "InvPrintPort=COM9", "NextInvNo=AB00000011"}
            SaveSetting("BK3", "IP", Split(kv, "=")(0), Split(kv, "=")(1))
        Next
        ' Together with NextInvNo AB00000011, this makes the track look as if it is still in use
        ' from the previous period.
        goFC.Query("INSERT INTO INVOICE (InvNo, OPDate) VALUES ('AB00000010', '2026/12/31')")     'the last day of the old period
        gOPDate = "2027/01/01" : AVM03.bmBK3.gvInvE = ""
        Dim lMsgs As New List(Of String)
        ' Each message box is recorded and its OK button tapped, so that both initInvSetting calls
        ' run to the end.
        Answering(Sub(f)
                      lMsgs.Add(CType(f, AVM03.frmMsg).lblMsg.Text) : Tap(CType(f, AVM03.frmMsg).cmdOK)
                  End Sub, Sub()
                               For Each o As Object In lForms                                  'at the start and on the order list
                                   ' initInvSetting is private, so it is called through reflection
                                   ' on each form.
                                   o.GetType().GetMethod("initInvSetting", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o, Nothing)
                               Next
                           End Sub)
        ' One warning from each form is expected, which gives two.
        Assert.Equal(2, lMsgs.FindAll(Function(m) m.StartsWith("發票字軌檢查")).Count)
    End Sub
End Class
