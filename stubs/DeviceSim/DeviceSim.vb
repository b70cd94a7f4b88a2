' DeviceSim: a plain stand-in for the kiosk's devices and its payment gateway, so that the kiosk
' runs and is tested without hardware. It plays the bill acceptor (COM1), the note dispenser
' (COM5), the coin acceptor + hopper (COM6), the ESC/POS receipt and kitchen printers (every other
' name of the [PORT] section) and the LINE Pay gateway ([PARAM] LINEPAY_URL), each on the TCP
' endpoint (host:port) that DAT/AP7.ini names, speaking each protocol as bmAVM03.vb uses it.
' Lines typed on its console play the customer: "bill 100|200|500|1000", "coin 1|5|10|50".
' Start: mono DeviceSim.exe [ini file] [print folder]
'   (defaults ..\DAT\AP7.ini and ..\PRN, from the exe's folder; what is printed on a port is
'   appended to <print folder>\<port name>.txt). Every event is told on stdout.
Module DeviceSim
    Private mBills As New List(Of Integer)      '投入未收的紙鈔
    Private mCoins As New List(Of Integer)      '投入未收的硬幣
    Private mLock As New Object
    Private mOutLock As New Object
    Private msPrnDir As String
    Private ReadOnly mBillValues() As Integer = {100, 200, 500, 1000}   'escrow 40..43
    Private ReadOnly mCoinValues() As Integer = {1, 5, 10, 50}          'credit 10..40, hopper 1x..4x

    Sub Main(ByVal args() As String)
        Dim lsExeDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim lsIni As String = If(args.Length > 0, args(0), Path.Combine(lsExeDir, "..", "DAT", "AP7.ini"))
        msPrnDir = If(args.Length > 1, args(1), Path.Combine(lsExeDir, "..", "PRN"))
        Directory.CreateDirectory(msPrnDir)
        Dim lPorts = ReadSection(lsIni, "PORT")
        Dim lParams = ReadSection(lsIni, "PARAM")
        For Each lsName In lPorts.Keys
            Select Case UCase(lsName)
                Case "COM1" : Listen(lsName, lPorts(lsName), "bill acceptor", AddressOf BillAcceptor)
                Case "COM5" : Listen(lsName, lPorts(lsName), "note dispenser", AddressOf NoteDispenser)
                Case "COM6" : Listen(lsName, lPorts(lsName), "coin acceptor + hopper", AddressOf CoinHopper)
                Case Else : Listen(lsName, lPorts(lsName), "printer", AddressOf Printer)
            End Select
        Next
        If lParams.ContainsKey("LINEPAY_URL") Then
            Listen("LINEPAY", lParams("LINEPAY_URL"), "LINE Pay gateway", AddressOf Gateway)
        End If
        Say("ready; printer output in " & Path.GetFullPath(msPrnDir))
        Do
            Dim lsLine As String = Console.ReadLine()
            If lsLine Is Nothing Then Thread.Sleep(Timeout.Infinite) '無主控台: 只服務連接埠
            Dim lsWords() As String = LCase(lsLine).Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            Dim liValue As Integer = 0
            If lsWords.Length = 0 Then Continue Do
            If lsWords.Length = 2 Then Integer.TryParse(lsWords(1), liValue)
            If lsWords(0) = "bill" AndAlso Array.IndexOf(mBillValues, liValue) >= 0 Then
                SyncLock mLock
                    mBills.Add(liValue)
                End SyncLock
                Say("bill " & liValue & " inserted")
            ElseIf lsWords(0) = "coin" AndAlso Array.IndexOf(mCoinValues, liValue) >= 0 Then
                SyncLock mLock
                    mCoins.Add(liValue)
                End SyncLock
                Say("coin " & liValue & " inserted")
            Else
                Say("unknown command; type: bill 100|200|500|1000 or coin 1|5|10|50")
            End If
        Loop
    End Sub

    Private Sub Say(ByVal psMsg As String)
        SyncLock mOutLock
            Console.WriteLine(Now.ToString("HH:mm:ss.fff") & " " & psMsg)
            Console.Out.Flush()
        End SyncLock
    End Sub

    Private Function ReadSection(ByVal psFile As String, ByVal psSection As String) As Dictionary(Of String, String)
        Dim lDict As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim lbIn As Boolean = False
        For Each lsLine In File.ReadAllLines(psFile)
            Dim s As String = lsLine.Trim()
            Dim p As Integer = s.IndexOf("="c)
            If s.StartsWith("[") Then
                lbIn = String.Equals(s.Trim("["c, "]"c, " "c), psSection, StringComparison.OrdinalIgnoreCase)
            ElseIf lbIn AndAlso p > 0 AndAlso Not s.StartsWith(";") Then
                lDict(s.Substring(0, p).Trim()) = s.Substring(p + 1).Trim()
            End If
        Next
        Return lDict
    End Function

    Private Sub Listen(ByVal psName As String, ByVal psEndPoint As String, ByVal psKind As String, ByVal pServe As Action(Of String, Socket))
        Dim p As Integer = psEndPoint.LastIndexOf(":"c)
        Dim lAddr As IPAddress = Nothing
        Dim liPort As Integer
        If p < 1 OrElse Not IPAddress.TryParse(psEndPoint.Substring(0, p), lAddr) OrElse Not Integer.TryParse(psEndPoint.Substring(p + 1), liPort) Then
            Say(psName & "=" & psEndPoint & " is no host:port, skipped")
            Exit Sub
        End If
        Dim lListener As New TcpListener(lAddr, liPort)
        lListener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        lListener.Start()
        Say(psName & " (" & psKind & ") listening on " & psEndPoint)
        Dim lThread As New Thread(Sub()
                                      Do
                                          StartClient(psName, lListener.AcceptSocket(), pServe)
                                      Loop
                                  End Sub)
        lThread.IsBackground = True
        lThread.Start()
    End Sub

    Private Sub StartClient(ByVal psName As String, ByVal pSock As Socket, ByVal pServe As Action(Of String, Socket))
        Dim lThread As New Thread(Sub()
                                      Try
                                          pServe(psName, pSock)
                                      Catch ex As Exception
                                          Say(psName & " error: " & ex.Message)
                                      End Try
                                      pSock.Close()
                                  End Sub)
        lThread.IsBackground = True
        lThread.Start()
    End Sub

    ' Waits up to 20 ms for bytes and adds them to pBuf; False once the kiosk has closed the port.
    Private Function Receive(ByVal pSock As Socket, ByVal pBuf As List(Of Byte)) As Boolean
        If Not pSock.Poll(20000, SelectMode.SelectRead) Then Return True
        Dim lBytes(4095) As Byte
        Dim n As Integer = pSock.Receive(lBytes)
        If n = 0 Then Return False
        ReDim Preserve lBytes(n - 1)
        pBuf.AddRange(lBytes)
        Return True
    End Function

    ' COM1 bill acceptor, one byte a command: 3E enable, 5E disable, 0C status (answers 3E enabled /
    ' 5E disabled), 02 stack the bill in escrow. Once enabled and asked its status, it offers each
    ' inserted bill as 81 then 40/41/42/43 (100/200/500/1000); the bill counts when stacked.
    Private Sub BillAcceptor(ByVal psName As String, ByVal pSock As Socket)
        Dim lBuf As New List(Of Byte)
        Dim lbEnabled As Boolean = False, lbReady As Boolean = False
        Dim liEscrow As Integer = 0
        Dim ldLastSent As Date = Date.MinValue
        While Receive(pSock, lBuf)
            For Each b As Byte In lBuf
                Select Case b
                    Case &H3E
                        lbEnabled = True : lbReady = False
                        Say(psName & " bill acceptor enabled")
                    Case &H5E
                        If liEscrow > 0 Then Say(psName & " bill " & liEscrow & " returned")
                        lbEnabled = False : lbReady = False : liEscrow = 0
                        Say(psName & " bill acceptor disabled")
                    Case &HC
                        pSock.Send(New Byte() {If(lbEnabled, &H3E, &H5E)})
                        ldLastSent = Now : lbReady = lbEnabled
                        Say(psName & " status: " & If(lbEnabled, "enabled (3E)", "disabled (5E)"))
                    Case &H2
                        If liEscrow > 0 Then
                            SyncLock mLock
                                mBills.Remove(liEscrow)
                            End SyncLock
                            Say(psName & " bill " & liEscrow & " stacked")
                            liEscrow = 0
                        End If
                    Case Else
                        Say(psName & " unknown byte " & Hex(b))
                End Select
            Next
            lBuf.Clear()
            If lbReady AndAlso liEscrow = 0 AndAlso (Now - ldLastSent).TotalMilliseconds >= 300 Then
                SyncLock mLock
                    If mBills.Count > 0 Then liEscrow = mBills(0)
                End SyncLock
                If liEscrow > 0 Then
                    pSock.Send(New Byte() {&H81, CByte(&H40 + Array.IndexOf(mBillValues, liEscrow))})
                    ldLastSent = Now
                    Say(psName & " bill " & liEscrow & " in escrow")
                End If
            End If
        End While
    End Sub

    ' CRC-16 of the coin frames (HurcoCRC of stubs/) over piCount bytes from piStart.
    Private Function Crc16(ByVal pData() As Byte, ByVal piStart As Integer, ByVal piCount As Integer) As Integer
        Dim lPart(piCount - 1) As Byte
        Array.Copy(pData, piStart, lPart, 0, piCount)
        Dim lCrc() As Byte = New HurcoCRC.CRC16CCITT(HurcoCRC.CRC16CCITT.InitialCRCValue.NonZero1).ComputeCheckSumBytes(lPart)
        Return lCrc(0) Or (CInt(lCrc(1)) << 8)
    End Function

    ' 5A 80 LEN DATA CRC-low CRC-high, the CRC over 80 LEN DATA.
    Private Function CoinFrame(ByVal ParamArray pData() As Byte) As Byte()
        Dim lFrame(pData.Length + 4) As Byte
        lFrame(0) = &H5A : lFrame(1) = &H80 : lFrame(2) = CByte(pData.Length)
        pData.CopyTo(lFrame, 3)
        Dim lCrc As Integer = Crc16(lFrame, 1, pData.Length + 2)
        lFrame(pData.Length + 3) = CByte(lCrc And &HFF)
        lFrame(pData.Length + 4) = CByte(lCrc >> 8)
        Return lFrame
    End Function

    ' COM6 coin acceptor + hopper, frames 5A 80 LEN DATA CRC16. Commands: 01 reset, 0A enable,
    ' 09 disable, 07 poll, 73 xx pay out (x high: 1/2/3/4 = coin 1/5/10/50, x low: count - 1).
    ' Answers F0 ok; a poll answers F0 EE 10/20/30/40 for one inserted coin 1/5/10/50 (enabled only),
    ' and after a pay-out F0 83 (paying) then F0 84 xx (paid).
    Private Sub CoinHopper(ByVal psName As String, ByVal pSock As Socket)
        Dim lBuf As New List(Of Byte)
        Dim lbEnabled As Boolean = False
        Dim liPayStage As Integer = 0, lbPayArg As Byte = 0
        While Receive(pSock, lBuf)
            Do
                While lBuf.Count > 0 AndAlso lBuf(0) <> &H5A
                    lBuf.RemoveAt(0)
                End While
                If lBuf.Count < 3 OrElse lBuf.Count < lBuf(2) + 5 Then Exit Do
                Dim lFrame() As Byte = lBuf.GetRange(0, lBuf(2) + 5).ToArray()
                lBuf.RemoveRange(0, lFrame.Length)
                Dim n As Integer = lFrame(2)
                Dim lAnswer() As Byte = CoinFrame(&HF0)
                If n = 0 OrElse lFrame(1) <> &H80 OrElse Crc16(lFrame, 1, n + 2) <> (lFrame(n + 3) Or (CInt(lFrame(n + 4)) << 8)) Then
                    lAnswer = CoinFrame(&HF7)
                    Say(psName & " checksum error in " & BitConverter.ToString(lFrame))
                    pSock.Send(lAnswer)
                    Continue Do
                End If
                Select Case lFrame(3)
                    Case &H1
                        lbEnabled = False : liPayStage = 0
                        Say(psName & " reset")
                    Case &HA
                        lbEnabled = True
                        Say(psName & " coin acceptor enabled")
                    Case &H9
                        lbEnabled = False
                        Say(psName & " coin acceptor disabled")
                    Case &H7
                        If liPayStage = 1 Then
                            lAnswer = CoinFrame(&HF0, &H83)
                            liPayStage = 2
                        ElseIf liPayStage = 2 Then
                            lAnswer = CoinFrame(&HF0, &H84, lbPayArg)
                            liPayStage = 0
                            Dim liCoin As Integer = mCoinValues((lbPayArg >> 4) - 1), liCount As Integer = (lbPayArg And &HF) + 1
                            Say(psName & " paid out " & liCount & " x coin " & liCoin & " = " & liCount * liCoin)
                        ElseIf lbEnabled Then
                            Dim liCoin As Integer = 0
                            SyncLock mLock
                                If mCoins.Count > 0 Then liCoin = mCoins(0) : mCoins.RemoveAt(0)
                            End SyncLock
                            If liCoin > 0 Then
                                lAnswer = CoinFrame(&HF0, &HEE, CByte((Array.IndexOf(mCoinValues, liCoin) + 1) * &H10))
                                Say(psName & " coin " & liCoin & " credited")
                            End If
                        End If
                    Case &H73
                        If n = 2 AndAlso (lFrame(4) >> 4) >= 1 AndAlso (lFrame(4) >> 4) <= 4 Then
                            lbPayArg = lFrame(4) : liPayStage = 1
                            Say(psName & " paying out " & ((lbPayArg And &HF) + 1) & " x coin " & mCoinValues((lbPayArg >> 4) - 1))
                        Else
                            lAnswer = CoinFrame(&HF4)
                            Say(psName & " bad pay-out " & BitConverter.ToString(lFrame))
                        End If
                    Case Else
                        lAnswer = CoinFrame(&HF2)
                        Say(psName & " unknown command " & BitConverter.ToString(lFrame))
                End Select
                pSock.Send(lAnswer)
            Loop
        End While
    End Sub

    ' 02 '0' '0' b3 b4 '0' '0' b7 SUM 03, SUM the low byte of the sum of the first eight bytes.
    Private Function NoteFrame(ByVal b3 As Byte, ByVal b4 As Byte, ByVal b7 As Byte) As Byte()
        Dim lFrame() As Byte = {&H2, &H30, &H30, b3, b4, &H30, &H30, b7, 0, &H3}
        Dim liSum As Integer = 0
        For i As Integer = 0 To 7
            liSum += lFrame(i)
        Next
        lFrame(8) = CByte(liSum And &HFF)
        Return lFrame
    End Function

    ' COM5 note dispenser (100 notes), frames 02 '0' '0' CMD '0' '0' '0' ARG SUM 03. 'S' status
    ' answers byte 4 'r' (ready); 'B' with ARG '0' + count answers 06, then the count paid out as
    ' 02 '0' '0' 'b' '0' '0' '0' ('0' + count) SUM 03. A bad frame answers 0A.
    Private Sub NoteDispenser(ByVal psName As String, ByVal pSock As Socket)
        Dim lBuf As New List(Of Byte)
        While Receive(pSock, lBuf)
            Do
                While lBuf.Count > 0 AndAlso lBuf(0) <> &H2
                    lBuf.RemoveAt(0)
                End While
                If lBuf.Count < 10 Then Exit Do
                Dim lFrame() As Byte = lBuf.GetRange(0, 10).ToArray()
                lBuf.RemoveRange(0, 10)
                Dim liCount As Integer = lFrame(7) - &H30
                If lFrame(9) <> &H3 OrElse NoteFrame(lFrame(3), lFrame(4), lFrame(7))(8) <> lFrame(8) Then
                    pSock.Send(New Byte() {&HA})
                    Say(psName & " bad frame " & BitConverter.ToString(lFrame))
                ElseIf lFrame(3) = AscW("S"c) Then
                    pSock.Send(NoteFrame(AscW("S"c), AscW("r"c), &H30))
                    Say(psName & " status: ready")
                ElseIf lFrame(3) = AscW("B"c) AndAlso liCount > 0 Then
                    pSock.Send(New Byte() {&H6})
                    Say(psName & " paying out " & liCount & " x bill 100")
                    Thread.Sleep(200)
                    pSock.Send(NoteFrame(AscW("b"c), &H30, lFrame(7)))
                    Say(psName & " paid out " & liCount & " x bill 100 = " & liCount * 100)
                Else
                    pSock.Send(New Byte() {&HA})
                    Say(psName & " unknown command " & BitConverter.ToString(lFrame))
                End If
            Loop
        End While
    End Sub

    ' ESC/POS printer: DLE EOT n (10 04 n) answers 12 (online, paper present, no error); all else
    ' received is appended to <print folder>\<name>.txt.
    Private Sub Printer(ByVal psName As String, ByVal pSock As Socket)
        Dim lBuf As New List(Of Byte)
        Dim lsName As String = psName
        For Each c As Char In Path.GetInvalidFileNameChars()
            lsName = lsName.Replace(c, "_"c)
        Next
        Dim lsFile As String = Path.Combine(msPrnDir, lsName & ".txt")
        While Receive(pSock, lBuf)
            Dim lOut As New List(Of Byte)
            Dim i As Integer = 0
            While i < lBuf.Count
                If lBuf(i) = &H10 AndAlso (i + 1 >= lBuf.Count OrElse lBuf(i + 1) = &H4) Then
                    If i + 2 >= lBuf.Count Then Exit While  '等待其餘的位元組
                    pSock.Send(New Byte() {&H12})
                    Say(psName & " status request " & lBuf(i + 2) & ": paper present")
                    i += 3
                Else
                    lOut.Add(lBuf(i))
                    i += 1
                End If
            End While
            lBuf.RemoveRange(0, i)
            If lOut.Count > 0 Then
                Using lFile As New FileStream(lsFile, FileMode.Append)
                    lFile.Write(lOut.ToArray(), 0, lOut.Count)
                End Using
                Say(psName & " printed " & lOut.Count & " bytes to " & lsFile)
            End If
        End While
    End Sub

    ' LINE Pay gateway: one request line "PAY|<TKAPID>|<TxnAmt>|<TKNo>" (UTF-8, LF ended), one answer
    ' line "OK|<TKNo>" for a positive whole amount and a code, else "ERR|<reason>".
    Private Sub Gateway(ByVal psName As String, ByVal pSock As Socket)
        pSock.ReceiveTimeout = 10000
        Using lStream As New NetworkStream(pSock)
            Dim lReader As New StreamReader(lStream, New UTF8Encoding(False))
            Dim lsReq As String = lReader.ReadLine()
            If lsReq Is Nothing Then Exit Sub
            Dim lsF() As String = lsReq.Split("|"c)
            Dim liAmt As Integer
            Dim lsAns As String
            If lsF.Length <> 4 OrElse lsF(0) <> "PAY" OrElse Trim(lsF(1)) = "" Then
                lsAns = "ERR|bad request"
            ElseIf Not Integer.TryParse(lsF(2), liAmt) OrElse liAmt <= 0 Then
                lsAns = "ERR|amount not positive"
            ElseIf Trim(lsF(3)) = "" Then
                lsAns = "ERR|no payment code"
            Else
                lsAns = "OK|" & lsF(3)
            End If
            Dim lAns() As Byte = New UTF8Encoding(False).GetBytes(lsAns & vbLf)
            lStream.Write(lAns, 0, lAns.Length)
            Say(psName & " " & lsReq & " -> " & lsAns)
        End Using
    End Sub
End Module
