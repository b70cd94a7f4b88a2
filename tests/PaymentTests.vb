''' <summary>
''' Cash and LINE Pay through the program's payment code, against the device stand-in
''' (EXE\DeviceSim.exe) started on free 127.0.0.1 ports of a test INI, a fresh BKSQL database and
''' a temporary printer folder. Money is typed on the stand-in's console.
''' </summary>
Public Class PaymentTests
    Implements IDisposable
    ''' <summary>
    ''' These are the KP printer names in the AP7 registry section. The constructor overwrites them
    ''' and Dispose writes them back.
    ''' </summary>
    Private Shared ReadOnly KP() As String = {"OrderPrinter", "OK_Printer", "OB_Printer", "PackPrinter"}
    ''' <summary>
    ''' Holds each registry value as found before the test, so that Dispose can restore it.
    ''' </summary>
    Private ReadOnly mSavedKP As New Dictionary(Of String, String)
    ''' <summary>
    ''' DeviceSim writes each port's printout to a file named after that port in this folder, which
    ''' Printed reads.
    ''' </summary>
    Private ReadOnly mPrnDir As String
    Private ReadOnly mSim As Diagnostics.Process
    ''' <summary>
    ''' Filled with DeviceSim's output lines on the reader thread and read by WaitFor, so every
    ''' access locks it.
    ''' </summary>
    Private ReadOnly mOut As New List(Of String)

    Public Sub New()
        Dim lsDb = NewTestDb()
        Dim lsDir = IO.Path.GetDirectoryName(lsDb)
        mPrnDir = IO.Path.Combine(lsDir, "PRN")
        goFC = New FitsConnection(TestCntStr(lsDb))
        gOPDate = Format(Now, "yyyy/MM/dd")
        goFC.Query("INSERT INTO MENUTYPE (TypeNo, TypeName, Price1Cap, Price2Cap, Discount, Remark) VALUES (1, '麵食', '', '', 0, '')")
        goFC.Query("INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, ItemType, Price1, Price2, Price3, KPType, ItemCode, AvailQty, AvailTime, CtrlFlag, Remark, OpenCode) VALUES (1, 1, '牛肉麵', '', 155, 0.01, 0.01, '', 'A1', 0, '', '', '', '')")

        ' The INI points LINE Pay and every device port at a loopback port that DeviceSim is given
        ' through the same file.
        Dim lsIni As New Text.StringBuilder("[PARAM]" & vbCrLf & "LINEPAY_URL=127.0.0.1:" & FreePort() & vbCrLf & "[PORT]" & vbCrLf)
        For Each s In {"COM1", "COM2", "COM5", "COM6", "OK_Printer"}
            lsIni.Append(s & "=127.0.0.1:" & FreePort() & vbCrLf)
        Next
        gINIFile = IO.Path.Combine(lsDir, "AP7.ini")
        IO.File.WriteAllText(gINIFile, lsIni.ToString)
        For Each k In KP
            mSavedKP(k) = GetSetting("AP7", "KP", k)
            ' Only OK_Printer gets a value, its own name, which matches a port entry in the INI.
            ' The other three stay empty.
            SaveSetting("AP7", "KP", k, If(k = "OK_Printer", k, ""))
        Next
        ' These flags select cash with coins and make COM2 the receipt printer. They are the
        ' defaults that single tests change.
        AVM03.bmAVM.gsAVMTEST = "" : AVM03.bmAVM.gsAVMMODE = "" : AVM03.bmAVM.gsAVM_NO_COIN = "" : AVM03.bmAVM.gsAVM_PRN_PORT = "COM2"
        AVM03.bmBK3.gbPrintInv = False
        AVM03.My.MyProject.Forms.fmAvmMsg.Hide()       'a message left up by another test
        ' The check number date is set to today, matching gOPDate.
        AVM03.bmBK3.gPOSID = "P07" : AVM03.bmBK3.gvNoByDate = Format(Now, "yyyyMMdd")

        ' DeviceSim runs under mono with the INI path and the printer folder as arguments. Its
        ' standard input takes typed money and its standard output is collected into mOut.
        mSim = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DeviceSim.exe") & """ """ & gINIFile & """ """ & mPrnDir & """") With
                                         {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        AddHandler mSim.OutputDataReceived, Sub(o, e)
                                                SyncLock mOut
                                                    If e.Data IsNot Nothing Then mOut.Add(e.Data)
                                                End SyncLock
                                            End Sub
        mSim.BeginOutputReadLine()
        ' Tests start only after DeviceSim reports ready, so its ports accept connections.
        WaitFor("ready")
    End Sub

    Private Shared Function FreePort() As Integer
        ' Binding to port 0 lets the system choose a free port. The listener is stopped so
        ' DeviceSim can take that port.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>Waits until the stand-in has told an event containing psText.</summary>
    Private Sub WaitFor(ByVal psText As String)
        ' Output is polled every 20 ms for up to 5 s. Any line seen so far counts, including lines
        ' from earlier in the same test.
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do
            SyncLock mOut
                If mOut.Exists(Function(s) s.Contains(psText)) Then Exit Sub
            End SyncLock
            Threading.Thread.Sleep(20)
        Loop While sw.ElapsedMilliseconds < 5000
        Assert.Fail("the stand-in never told: " & psText)
    End Sub

    Private Function Printed(ByVal psPort As String) As String
        WaitFor(psPort & " printed")
        ' The printout is decoded as code page 950 to compare the Chinese receipt text.
        Return Text.Encoding.GetEncoding(950).GetString(IO.File.ReadAllBytes(IO.Path.Combine(mPrnDir, psPort & ".txt")))
    End Function

    ''' <summary>
    ''' Plays the customer while pAct runs: on the payment screen presses psPay ("cash" or "line")
    ''' once and then the exit (noting the screen left up), types psCode on the keypad, answers
    ''' every message with OK; returns the messages.
    ''' </summary>
    Private Shared Function Customer(ByVal psPay As String, ByVal psCode As String, ByVal pAct As Action) As List(Of String)
        Dim lMsgs As New List(Of String)
        Dim lbPaid As Boolean = False
        Answering(Sub(f)
                      Dim b As Windows.Forms.Button = Nothing
                      If TypeOf f Is AVM03.fmPayMent Then
                          Dim p = CType(f, AVM03.fmPayMent)
                          ' After the payment button, the payment screen comes up once more before
                          ' any message appears. That first showing is left alone.
                          If lbPaid AndAlso lMsgs.Count = 0 Then Exit Sub     'the printer check before the first message
                          If lbPaid Then lMsgs.Add("(payment screen still up)")
                          ' The first time the screen appears, the chosen way of paying is
                          ' pressed. Any later time the exit is pressed and the screen is recorded
                          ' in lMsgs.
                          b = If(lbPaid, p.cmdExit, If(psPay = "cash", p.cmdCashPay, p.cmdLinePay))
                          lbPaid = True
                      ElseIf TypeOf f Is AVM03.frmANumKey Then
                          CType(f, AVM03.frmANumKey).txtKey.Text = psCode
                          b = CType(f, AVM03.frmANumKey).cmdOK
                      ElseIf TypeOf f Is AVM03.fmAvmMsg Then
                          lMsgs.Add(CType(f, AVM03.fmAvmMsg).txtMsg.Text)
                          b = CType(f, AVM03.fmAvmMsg).cmdOK
                      ElseIf TypeOf f Is AVM03.frmMsg Then
                          lMsgs.Add(CType(f, AVM03.frmMsg).lblMsg.Text)
                          b = CType(f, AVM03.frmMsg).cmdOK
                      Else
                          ' Any other dialog is taken to be the item form and confirmed.
                          b = CType(f, AVM03.fmItem).cmdOK
                      End If
                      b.PerformClick()
                  End Sub, pAct)
        Return lMsgs
    End Function

    ''' <summary>Orders 牛肉麵 (155) at table T1 and pays it on the payment screen with psPay.</summary>
    Private Function PayOrder(ByVal psPay As String, Optional ByVal psCode As String = "") As List(Of String)
        Dim oList = AVM03.My.MyProject.Forms.fmList
        oList.fgTmp.Rows = 1
        AVM03.bmAVM.msTblName = "T1" : AVM03.bmAVM.msTblNo = "1" : AVM03.bmAVM.msAreaNo = "1"
        Return Customer(psPay, psCode, Sub()
                                           oList.AddOrderTmp(1, "牛肉麵", AVM03.My.MyProject.Forms.fmAVM03.fgTmp)
                                           ' The pay button's private Click handler is called by
                                           ' reflection, with no sender, as a click on it would.
                                           GetType(AVM03.fmList).GetMethod("cmdPayCheck_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oList, {Nothing, EventArgs.Empty})
                                       End Sub)
    End Function

    Private Function Checks() As FitsRS
        Return goFC.Execute("SELECT * FROM OCHECK", 0)
    End Function

    <Fact>
    Public Sub Cash_TakesMoneyPaysChangeSavesCountersAndPrints()
        ' The bill is typed before paying, so DeviceSim already has it when the program waits for
        ' money.
        mSim.StandardInput.WriteLine("bill 500")
        PayOrder("cash")
        Dim c = Checks()
        Assert.False(c.EOF)
        Assert.Equal(155.0, CDbl(c("CashAmt")))
        ' 500 − 155 = 345 change, paid as 300 in notes and 45 in coins. The coins are 0 × 1, 1 ×
        ' 5, 4 × 10 and 0 × 50.
        Assert.Equal({500.0, 0, 300, 45, 0, 1, 4, 0},                     'bills in, coins in, notes out, coins out, 1/5/10/50 out
                     Array.ConvertAll({"PrePayAmt", "DOAmt", "RoomAmt", "MiscAmt", "CustCount01", "CustCount02", "CustCount03", "CustCount04"}, Function(k) CDbl(c(k))))
        WaitFor("COM5 paid out 3 x bill 100")
        WaitFor("COM6 paid out 4 x coin 10")
        Assert.Contains("收現: 500, 找零: 345", Printed("COM2"))
        Assert.Contains("牛肉麵 x1", Printed("OK_Printer"))
    End Sub

    <Fact>
    Public Sub Cash_TooLittlePrintsRefundSlipAndSavesNothing()
        ' gsAVM_NO_COIN = "Y" takes bills only. With a 1 s timeout, 100 paid for 155 ends the wait
        ' short.
        AVM03.bmAVM.gsAVM_NO_COIN = "Y"                 'bills only: the wait ends at giPayTimeOut
        AVM03.bmAVM03.giPayTimeOut = 1
        Try
            mSim.StandardInput.WriteLine("bill 100")
            Dim lMsgs = PayOrder("cash")
            Assert.Contains(lMsgs, Function(s) s.Contains("已收金額:100"))
            Assert.DoesNotContain("(payment screen still up)", lMsgs)
            Assert.True(AVM03.My.MyProject.Forms.fmWelcome.Visible)             'the next customer
        Finally
            ' The finally block restores the 90 s timeout even if an assertion above fails.
            AVM03.bmAVM03.giPayTimeOut = 90
        End Try
        Assert.Contains("退款金額: 100", Printed("COM2"))
        ' A payment that falls short must leave no check saved.
        Assert.True(Checks().EOF)
    End Sub

    <Fact>
    Public Sub LinePay_ScannedCodeSavesPayType2()
        PayOrder("line", "LP0001")
        Dim c = Checks()
        Assert.Equal("2", c("PayType"))
        Assert.Equal(155.0, CDbl(c("PayAmt2")))
        Assert.Equal(0.0, CDbl(c("CashAmt")))
        ' This is DeviceSim's log line for the LINE Pay request: the amount 155, the scanned code
        ' LP0001 and the answer OK.
        WaitFor("PAY|LPAY|155|LP0001 -> OK")
    End Sub

    <Fact>
    Public Sub LinePay_EmptyCodeDeclined()
        Dim lMsgs = PayOrder("line", "")
        Assert.Contains(lMsgs, Function(s) s.Contains("LINEPAY付款失敗"))
        Assert.True(Checks().EOF)
    End Sub

    <Fact>
    Public Sub AcceptPay_CountsBillsAndCoins()
        For Each s In {"bill 100", "coin 50", "coin 10", "coin 5", "coin 1"}
            mSim.StandardInput.WriteLine(s)
        Next
        Dim liPaid, c50, c10, c05, c01 As Integer
        ' 100 + 50 + 10 + 5 + 1 = 166, with one coin of each kind counted.
        Assert.True(AVM03.bmAVM03.AcceptPay(166, liPaid, c50, c10, c05, c01))
        Assert.Equal({166, 1, 1, 1, 1}, {liPaid, c50, c10, c05, c01})
        mSim.StandardInput.WriteLine("bill 100")
        Assert.True(AVM03.bmAVM03.L70Accept(100, liPaid))                        'bills only: the full amount is a success
        Assert.Equal(100, liPaid)
    End Sub

    <Fact>
    Public Sub NotInstalledMessageUp_LinePayStillAsksFirst()
        ' The card payment button brings up a message that stays up. ShowWait must still ask, and
        ' the exit answer must return False.
        Tap(AVM03.My.MyProject.Forms.fmPayMent.cmdUCardPay)                       'its message stays up for a while
        Dim lbOK As Boolean = True
        Answering(Sub(f) Tap(CType(f, AVM03.fmAvmMsg).cmdExit),
                  Sub() lbOK = AVM03.My.MyProject.Forms.fmAvmMsg.ShowWait("本次點單共計155元", False))
        Assert.False(lbOK)
    End Sub

    <Fact>
    Public Sub SilentDevices_AreNotReportedReady()
        ' The listener accepts the connection but never replies, and the INI is rewritten so that
        ' COM2 and COM5 both point at it.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)         'takes the connection, never answers
        l.Start()
        IO.File.WriteAllText(gINIFile, "[PORT]" & vbCrLf & "COM2=127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port & vbCrLf &
                             "COM5=127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port & vbCrLf)
        AVM03.bmAVM03.giPayTimeOut = 1
        Try
            Assert.NotEqual("", AVM03.bmAVM03.CheckEpsonERR("COM2"))              'the system test's printer check
            Assert.False(AVM03.bmAVM03.CheckEpson("COM2"))
            ' CheckNDE runs on a task so that a check that never returns fails after 20 s instead
            ' of hanging the run.
            Dim t = Threading.Tasks.Task.Run(Function() AVM03.bmAVM03.CheckNDE())
            Assert.True(t.Wait(20000), "the note dispenser check still waits")
            Assert.False(t.Result)
        Finally
            AVM03.bmAVM03.giPayTimeOut = 90
            l.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub CashDP_SplitsChangeIntoNotesAndCoins()
        Dim liRefund, liBill, liCoin, c50, c10, c05, c01 As Integer
        ' 386 splits into 300 in notes and 86 in coins: 1 × 50 + 3 × 10 + 1 × 5 + 1 × 1, with
        ' nothing left to refund.
        Assert.True(AVM03.bmAVM03.CashDP(386, liRefund, liBill, liCoin, c50, c10, c05, c01))
        Assert.Equal({0, 300, 86, 1, 3, 1, 1}, {liRefund, liBill, liCoin, c50, c10, c05, c01})
        For Each s In {"COM5 paid out 3 x bill 100", "paid out 1 x coin 50", "paid out 3 x coin 10", "paid out 1 x coin 5", "paid out 1 x coin 1"}
            WaitFor(s)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' DeviceSim is killed if it is still running, and then the registry values in KP are put
        ' back as they were found.
        If Not mSim.HasExited Then mSim.Kill()
        mSim.Dispose()
        For Each k In KP
            SaveSetting("AP7", "KP", k, mSavedKP(k))
        Next
    End Sub
End Class
