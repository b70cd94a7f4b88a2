''' <summary>
''' Drives the serial payment hardware of a cash kiosk. The devices are a coin module on COM6 that
''' exchanges framed packets (header &amp;H5A &amp;H80, a length byte, then a status byte), a bill
''' acceptor on COM1 that takes single-byte commands, a bill dispenser on COM5 that takes ten-byte
''' framed commands, and a receipt printer on a caller-chosen COM port. Each public routine opens
''' the ports it needs, writes commands, reads replies, and closes the ports in a shared exit block,
''' so no port handle outlives a call. AcceptPay polls the coin module and the bill acceptor
''' together until the due amount is collected. CashDP pays change by breaking an amount into
''' 100-unit bills and then 50, 10, 5 and 1 coins, pushing any undelivered value down to the next
''' smaller unit. The Check routines report device readiness: the Boolean forms return a pass or
''' fail, the ERR forms return an empty string on success and fault text otherwise, and QryAVMStatus
''' joins three of the ERR results.
''' </summary>
Module bmAVM03
    ''' <summary>
    ''' CRC16CCITT instance shared by CheckCoinERR, CashDP and PayCoin; each assigns a new
    ''' NonZero1-initialised instance before use, so no checksum state is carried from an earlier
    ''' call.
    ''' </summary>
    Private moCRC As HurcoCRC.CRC16CCITT
    Private Const Status_Enable As String = "啟動"
    Private Const Status_Disable As String = "未啟動"
    Private Const Status_Other As String = "其它狀態"
    Private Const Status_Low As String = "紙鈔存量低"
    Private Const Status_Busy As String = "忙錄"
    Private Const Status_Error As String = "錯誤"
    Private Const Status_Unknow As String = "未知錯誤"
    Private Const Status_Ready As String = "正常"
    ''' <summary>
    ''' Reply status codes for byte 3 of a coin-module reply. Of these, only SSP_RESPONSE_OK (tested
    ''' in the enable, disable, poll and error-check routines) and
    ''' SSP_RESPONSE_COMMAND_NOT_PROCESSED (tested after a pay-out command) are compared below.
    ''' </summary>
    Private Const SSP_RESPONSE_OK As Integer = &HF0
    Private Const SSP_RESPONSE_UNKNOWN_COMMAND As Integer = &HF2
    Private Const SSP_RESPONSE_INCORRECT_PARAMETERS As Integer = &HF3
    Private Const SSP_RESPONSE_INVALID_PARAMETER As Integer = &HF4
    Private Const SSP_RESPONSE_COMMAND_NOT_PROCESSED As Integer = &HF5
    Private Const SSP_RESPONSE_SOFTWARE_ERROR As Integer = &HF6
    Private Const SSP_RESPONSE_CHECKSUM_ERROR As Integer = &HF7
    Private Const SSP_RESPONSE_FAILURE As Integer = &HF8
    Private Const SSP_RESPONSE_HEADER_FAILURE As Integer = &HF9
    Private Const SSP_RESPONSE_KEY_NOT_SET As Integer = &HFA
    Private Const SSP_RESPONSE_TIMEOUT As Integer = &HFF
    ''' <summary>
    ''' Poll event codes. Only SSP_POLL_CREDIT is tested below, as byte 4 of a GetPay_COIN reply
    ''' that announces an accepted coin.
    ''' </summary>
    Private Const SSP_POLL_RESET As Integer = &HF1
    Private Const SSP_POLL_READ As Integer = &HEF
    Private Const SSP_POLL_CREDIT As Integer = &HEE
    Private Const SSP_POLL_REJECTING As Integer = &HED
    Private Const SSP_POLL_REJECTED As Integer = &HEC
    Private Const SSP_POLL_STACKING As Integer = &HCC
    Private Const SSP_POLL_STACKED As Integer = &HEB
    Private Const SSP_POLL_SAFE_JAM As Integer = &HEA
    Private Const SSP_POLL_UNSAFE_JAM As Integer = &HE9
    Private Const SSP_POLL_DISABLED As Integer = &HE8
    Private Const SSP_POLL_FRAUD_ATTEMPT As Integer = &HE6
    Private Const SSP_POLL_STACKER_FULL As Integer = &HE7
    Private Const SSP_POLL_CLEARED_FROM_FRONT As Integer = &HE1
    Private Const SSP_POLL_CLEARED_INTO_CASHBOX As Integer = &HE2
    Private Const SSP_POLL_BARCODE_VALIDATE As Integer = &HE5
    Private Const SSP_POLL_BARCODE_ACK As Integer = &HD1
    Private Const SSP_POLL_CASH_BOX_REMOVED As Integer = &HE3
    Private Const SSP_POLL_CASH_BOX_REPLACED As Integer = &HE4
    Private Const SSP_POLL_DISPENSING As Integer = &HDA
    Private Const SSP_POLL_DISPENSED As Integer = &HD2
    Private Const SSP_POLL_JAMMED As Integer = &HD5
    Private Const SSP_POLL_HALTED As Integer = &HD6
    Private Const SSP_POLL_FLOATING As Integer = &HD7
    Private Const SSP_POLL_FLOATED As Integer = &HD8
    Private Const SSP_POLL_TIMEOUT As Integer = &HD9
    Private Const SSP_POLL_INCOMPLETE_PAYOUT As Integer = &HDC
    Private Const SSP_POLL_INCOMPLETE_FLOAT As Integer = &HDD
    Private Const SSP_POLL_CASHBOX_PAID As Integer = &HDE
    Private Const SSP_POLL_COIN_CREDIT As Integer = &HDF
    Private Const SSP_POLL_EMPTYING As Integer = &HC2
    Private Const SSP_POLL_EMPTY As Integer = &HC3
    Private Const SSP_POLL_COINS_LOW As Integer = &HD3
    Private Const SSP_POLL_COINS_EMPTY As Integer = &HD4
    ''' <summary>
    ''' During pay-out, byte 4 of the coin query reply is compared with
    ''' EXPANSION_POLL_HOPPER_DISPENSING and EXPANSION_POLL_HOPPER_DISPENSED. The value of
    ''' EXPANSION_POLL_HOPPER_COIN_INSUFFICIENT (&amp;H81) is also the first-byte marker the L70
    ''' bill routines look for. CheckCoinERR matches the same hex values as text instead of through
    ''' these constants.
    ''' </summary>
    Private Const EXPANSION_POLL_HOPPER_COIN_INSUFFICIENT As Integer = &H81
    Private Const EXPANSION_POLL_HOPPER_JAM As Integer = &H82
    Private Const EXPANSION_POLL_HOPPER_DISPENSING As Integer = &H83
    Private Const EXPANSION_POLL_HOPPER_DISPENSED As Integer = &H84
    Private Const EXPANSION_POLL_HOPPER_ERROR As Integer = &HFD
    Private Const EXPANSION_POLL_UCAES_DISABLED As Integer = &H85
    Private Const EXPANSION_POLL_UCAES_SENSOR_PROBLEM As Integer = &H86
    Private Const EXPANSION_POLL_UCAES_FISHING As Integer = &H87
    Private Const EXPANSION_POLL_UCAES_ERROR As Integer = &HFC
    Private Const EXPANSION_POLL_NV11_ERROR As Integer = &HFB
    ''' <summary>
    ''' Wait limit in seconds. AcceptPay sets it back to 90 on every call, and L70Accept and
    ''' CheckNDE compare elapsed seconds against it, so a value changed elsewhere only lasts until
    ''' the next AcceptPay.
    ''' </summary>
    Public giPayTimeOut As Integer = 90     '逾時秒數
    ''' <summary>
    ''' Pays out coins of one type from the COM6 coin module and waits for the hopper to finish.
    ''' psCoinType must be "1", "5", "10" or "50". Any other value skips straight to closing the
    ''' port, with nothing sent. Operator-visible messages go through frmMsg only on port open or
    ''' close failure and on an F5 reply.
    ''' </summary>
    Sub DumpCoin(ByVal psCoinType As String)
        ' Errors jump to L1, where ErrorProc is called and Resume Next continues at the statement
        ' after the failing one. A runtime error therefore does not end the routine; execution
        ' carries on with whatever buffers and counts were already set. The other routines in this
        ' module use the same pattern.
        On Error GoTo L1
        Dim lTmpStr As String = ""
        Dim lPort As IntPtr
        Dim cmd1(0) As Byte
        Dim lReturnBuf(10) As Byte
        Dim lQuery(5) As Byte
        Dim lRetBuffer(10) As Byte
        Dim lRetDataBuffer(10) As Byte
        Dim lLen As Integer
        Dim lDataLen As Integer
        Dim lstartTime As Date
        Dim lRetCheckSum() As Byte      '傳回檢查碼
        Dim lTmpCmd As String = ""      '傳出指令
        Dim lOK As Boolean = False      '是否成功
        Dim lCRC As HurcoCRC.CRC16CCITT
        ' A failed open jumps to L2, the single exit block, which still runs PortClose under On
        ' Error Resume Next.
        If Not PortOpen("COM6", lPort, 115200, 0, 1000, 8) Then
            lTmpStr = _T("連接退幣機失敗", "") & "COM6"
            WriteLog(lTmpStr)
            frmMsg.ShowMsg(lTmpStr, "", False)
            GoTo L2
        Else
            lTmpStr = _T("連接退幣機:", "") & "COM6"
            WriteLog(lTmpStr)
        End If
        ' The checksum is computed over the packet without its leading &H5A byte; see the cmd1
        ' array below.
        lCRC = New HurcoCRC.CRC16CCITT(HurcoCRC.CRC16CCITT.InitialCRCValue.NonZero1)
        ' Each command is two hex digits parsed by Convert.ToByte with base 16, so "5" becomes
        ' "2a", which is &H2A. The high digit 1, 2, 3 or 4 picks the 1, 5, 10 or 50 coin, the same
        ' digit scheme PayCoin uses.
        Select Case psCoinType
            Case "1"
                lTmpCmd = "1a"
            Case "5"
                lTmpCmd = "2a"
            Case "10"
                lTmpCmd = "3a"
            Case "50"
                lTmpCmd = "4a"
            Case Else
                GoTo L2
        End Select
        Dim lCmd(-1) As Byte
        lLen = 0
        ReDim lReturnBuf(12)
        Dim lbCmd As Byte = Convert.ToByte(lTmpCmd, 16)
        ReDim cmd1(3)
        cmd1(0) = &H80
        cmd1(1) = &H2
        cmd1(2) = &H73
        cmd1(3) = lbCmd
        ' The CRC covers &H80 &H02 &H73 and the command byte. Its two result bytes are appended in
        ' that order after the command byte in the transmitted packet, behind the &H5A prefix.
        lRetCheckSum = lCRC.ComputeCheckSumBytes(cmd1)
        Dim cmd() As Byte = {&H5A, &H80, &H2, &H73, lbCmd, lRetCheckSum(0), lRetCheckSum(1)}
        PortPut(lPort, cmd)     '傳出退幣的指令
        lstartTime = Now()
        WriteLog("DumpCoin=>" & psCoinType)
        WriteLog("傳送指令:" + HexDumpA(cmd, 10, " "))

        Dim lByte(10) As Byte
        Dim LReadLen As Integer
        ' The first six bytes hold header, length and status. If fewer arrive, the routine gives
        ' up with nothing more sent.
        Call PortRead(lPort, lReturnBuf, 6, lLen)      '讀取六bytes
        If lLen < 6 Then                       '未收到六bytes
            WriteLog("DumpCoin_ERRMSG:" + HexDumpA(lReturnBuf, 10, " "))    '寫入訊息
            GoTo L2                            '結束
        End If
        If (lReturnBuf(0) = &H5A And lReturnBuf(1) = &H80) Then
            WriteLog("DumpCoin:" + HexDumpA(lReturnBuf, 10, " "))           '寫入接收到的bytes
            ' Byte 2 counts the status byte plus any data after it, so only byte2 − 1 further
            ' bytes remain. For example, a length byte of 3 reads two more bytes into lByte, while
            ' a length of 1 reads nothing. The extra bytes are only logged.
            LReadLen = lReturnBuf(2) - 1
            If LReadLen > 0 Then                    '還有未接收資料
                Call PortRead(lPort, lByte, LReadLen, lLen)  '讀取未收的bytes
                WriteLog("DumpCoin:" + "(" + CStr(LReadLen) + ")" + HexDumpA(lByte, 10, " "))
            End If

            ' F5 (command not processed) shows the operator a prompt to check that the cash box
            ' status light is green, and ends without polling.
            If lReturnBuf(3) = SSP_RESPONSE_COMMAND_NOT_PROCESSED Then

                lTmpStr = "PayCoin_ERROR(F5):請檢查錢箱狀態燈號是否為綠燈"
                WriteLog(lTmpStr)
                frmMsg.ShowMsg(lTmpStr, "", False)  '秀出訊息
                GoTo L2
            End If

            ' This is the same literal query packet that GetPay_COIN, CheckCoinERR and PayCoin
            ' send; no checksum is computed for it at run time.
            ReDim lQuery(5)
            lQuery(0) = &H5A
            lQuery(1) = &H80
            lQuery(2) = &H1
            lQuery(3) = &H7
            lQuery(4) = &H12
            lQuery(5) = &H2
            ' Every pass waits 0.5 s, re-sends the query, and clears both buffers so bytes from
            ' the previous reply cannot be mistaken for a new one. The loop has no timeout of its
            ' own. It repeats only while byte 4 reports EXPANSION_POLL_HOPPER_DISPENSING, and ends
            ' on the first reply that is short, badly headed, or reports anything else.
            Do
                Call Pause(0.5)
                WriteLog("DumpCoin_QueryCmd:" + HexDumpA(lQuery, 10, " "))
                Call PortPut(lPort, lQuery)     '傳出Query_coin的指令
                lLen = 0
                Call Array.Clear(lReturnBuf, 0, lReturnBuf.Length)
                Call Array.Clear(lRetDataBuffer, 0, lRetDataBuffer.Length)
                Call PortRead(lPort, lReturnBuf, 6, lLen)      '讀取六bytes
                If lLen < 6 Then                       '未收到六bytes
                    WriteLog("DumpCoin_ERRMSG:不足六碼-" + HexDumpA(lReturnBuf, 10, " "))    '寫入訊息
                    Exit Do          '本段結束
                End If

                If (lReturnBuf(0) = &H5A And lReturnBuf(1) = &H80) Then
                    WriteLog("DumpCoin_Query:" + HexDumpA(lReturnBuf, 10, " "))           '寫入接收到的bytes
                    LReadLen = lReturnBuf(2) - 1
                    If LReadLen > 0 Then                    '還有未接收資料
                        Call PortRead(lPort, lRetDataBuffer, LReadLen, lLen)  '讀取未收的bytes
                        WriteLog("DumpCoin_Query:" + "(" + CStr(LReadLen) + ")" + HexDumpA(lRetDataBuffer, 10, " "))
                    End If
                Else
                    WriteLog("DumpCoin_ERRMSG:Header不是5A 80 -" + HexDumpA(lReturnBuf, 10, " "))
                    Exit Do
                End If
                If lReturnBuf(4) = EXPANSION_POLL_HOPPER_DISPENSING Then
                    Continue Do
                End If
                ' Any status other than dispensing is logged as completion and ends the wait.
                WriteLog("退幣完成")
                Exit Do
            Loop
        Else
            WriteLog("DumpCoin_ERRMSG:" + HexDumpA(lReturnBuf, 10, " "))    '寫入訊息
        End If

' Shared exit reached from every path. A PortClose failure is shown to the operator and logged;
' otherwise the disconnection is only logged.
L2:
        On Error Resume Next
        If Not PortClose(lPort) Then
            lTmpStr = _T("中斷退幣機的連接失敗", "")
            WriteLog(lTmpStr)
            frmMsg.ShowMsg(lTmpStr, "", False)     '秀出訊息
            Exit Sub
        End If
        lTmpStr = _T("中斷退幣機的連接", "")
        WriteLog(lTmpStr)
        Exit Sub
L1:
        ErrorProc("DumpCoin")
        Resume Next
    End Sub
    ''' <summary>
    ''' Enables the bill acceptor with &amp;H3E, waits 1 s, sends the &amp;H0C status query, and
    ''' reads one byte. The result is True whenever PortRead succeeds; the status byte is only
    ''' logged, never compared. On a read failure psErrMsg is left untouched, and the handler sets
    ''' it only when a runtime error occurs.
    ''' </summary>
    Private Function Enable_L70(ByVal piPtr As IntPtr, ByRef psErrMsg As String) As Boolean
        On Error GoTo L1
        Dim lReturnBuf(10) As Byte
        Dim lCmd(0) As Byte
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0

        ReDim lReturnBuf(10)
        lLen = 0
        Call Array.Clear(lReturnBuf, 0, lReturnBuf.Length)
        lCmd(0) = &H3E
        Call PortPut(piPtr, lCmd)   '啟動紙鈔機
        Call Pause(1)
        lCmd(0) = &HC
        Call PortPut(piPtr, lCmd)   '查詢狀態
        ' DoEvents plus a 0.1 s pause lets the acceptor answer the status query before the
        ' single-byte read.
        DoEvents()
        Call Pause(0.1)
        If Not PortRead(piPtr, lReturnBuf, 1, lLen) Then
            lTmpStr = "資料讀取錯誤-Enable CheckStatus"
            WriteLog(lTmpStr)
        Else
            WriteLog("L70 Enabled status: " & HexDumpA(lReturnBuf, 10, " "))
            lOK = True
        End If
L2:
        On Error Resume Next
        Return lOK
L1:
        psErrMsg = lTmpStr
        ErrorSave("Enable_L70", "")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Sends &amp;H5E to disable the bill acceptor and reads no reply. Because the handler resumes
    ''' at the next statement, lOK = True still runs after an error in PortPut, so every path that
    ''' reaches Return yields True.
    ''' </summary>
    Private Function Disable_L70(ByVal piPtr As IntPtr) As Boolean
        On Error GoTo L1
        Dim lReturnBuf(10) As Byte
        Dim lCmd(0) As Byte
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0

        ReDim lReturnBuf(10)
        lLen = 0
        Call Array.Clear(lReturnBuf, 0, lReturnBuf.Length)
        lCmd(0) = &H5E
        Call PortPut(piPtr, lCmd)   '關閉紙鈔機

        lOK = True
L2:
        On Error Resume Next
        Return lOK
L1:
        ErrorSave("Disable_L70", "")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Takes one bill event from the acceptor. Result cases: no bytes means True with amount 0 and
    ''' psErrMsg "0". First byte &amp;H81 means True, with the second byte choosing the amount. Any
    ''' other first byte means False with an explanatory psErrMsg. Callers add piPaidAmt without
    ''' checking the Boolean, so it is reset to 0 first.
    ''' </summary>
    Private Function GetPay_L70(ByVal piPtr As IntPtr, ByRef piPaidAmt As Integer, ByRef psErrMsg As String) As Boolean
        On Error GoTo L1
        Dim lReturnBuf(10) As Byte
        Dim lCmd(0) As Byte
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0
        Const PRE_BAR_CODE As String = "NA"

        piPaidAmt = 0
        ReDim lReturnBuf(10)
        lLen = 0
        Call Array.Clear(lReturnBuf, 0, lReturnBuf.Length)
        ' Reads at most two queued bytes. If only one arrives, byte 1 is still 0 from Array.Clear
        ' and matches no denomination below.
        Call PortRead(piPtr, lReturnBuf, 2, lLen)
        If lLen = 0 Then
            psErrMsg = "0"
            lOK = True
            GoTo L2
        End If
        ' &H02 is written back as soon as any byte has been read, before the content is examined,
        ' so it is also sent for replies rejected below.
        lCmd(0) = &H2
        Call PortPut(piPtr, lCmd)   '傳出Cmd的指令
        WriteLog("L70 Get Pay Data  : " & HexDumpA(lReturnBuf, 10, " "))
        ' Second byte &H40, &H41, &H42 or &H43 maps to 100, 200, 500 or 1000; for example, a reply
        ' &H81 &H42 gives 500. Any other second byte still returns True, with amount 0.
        If lReturnBuf(0) = EXPANSION_POLL_HOPPER_COIN_INSUFFICIENT Then
            If lReturnBuf(1) = &H40 Then
                piPaidAmt = 100
            End If
            If lReturnBuf(1) = &H41 Then
                piPaidAmt = 200
            End If
            If lReturnBuf(1) = &H42 Then
                piPaidAmt = 500
            End If
            If lReturnBuf(1) = &H43 Then
                piPaidAmt = 1000
            End If
        Else
            ' not process
            lTmpStr = "L70未返回正確訊息"
            WriteLog(lTmpStr)
            WriteLog(HexDumpA(lReturnBuf, 10, " "))
            psErrMsg = lTmpStr
            GoTo L2
        End If
        lOK = True
L2:
        On Error Resume Next
        Return lOK
L1:
        psErrMsg = lTmpStr
        ErrorSave("GetPay_L70", "")
        Resume Next
        Return lOK
    End Function

    ''' <summary>
    ''' Sends the literal six-byte coin enable packet and reads up to 14 bytes. The result is True
    ''' only when byte 2 is 1 and byte 3 is SSP_RESPONSE_OK (&amp;HF0); the header bytes are not
    ''' checked here. psErrMsg is written only in the handler, where lTmpStr is still empty.
    ''' </summary>
    Function Enable_COIN(ByVal piPtr As IntPtr, ByRef psErrMsg As String) As Boolean
        On Error GoTo L1
        Dim lReturnBuf(10) As Byte
        Dim lCmd() As Byte
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0
        Const PRE_BAR_CODE As String = "NA"

        ReDim lCmd(5)
        lCmd(0) = &H5A
        lCmd(1) = &H80
        lCmd(2) = &H1
        lCmd(3) = &HA
        lCmd(4) = &H3F
        lCmd(5) = &H82
        PortPut(piPtr, lCmd)     '傳出Enable_COIN的指令
        ' ReDim to 14 gives indexes 0 to 14, so the 14-byte read fits.
        ReDim lReturnBuf(14)
        lLen = 0
        PortRead(piPtr, lReturnBuf, 14, lLen)      '讀取接收的指令
        WriteLog("Enable_GetBytes:" & CStr(lLen) & "=>" + HexDumpA(lReturnBuf, 10, " "))
        If lReturnBuf(2) = &H1 And lReturnBuf(3) = SSP_RESPONSE_OK Then lOK = True
L2:
        On Error Resume Next

        Return lOK
L1:
        psErrMsg = lTmpStr
        ErrorSave("Enable_COIN", "")
        Resume Next
        Return lOK
    End Function

    ''' <summary>
    ''' Sends the literal coin disable packet and reads up to ten bytes. The reply decides only
    ''' which log line is written: the result is True whether the module answered OK or not.
    ''' </summary>
    Private Function Disable_COIN(ByVal piPtr As IntPtr) As Boolean
        On Error GoTo L1
        Dim lReturnBuf(15) As Byte
        Dim lCmd() As Byte
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0
        Const PRE_BAR_CODE As String = "NA"
        ReDim lCmd(5)
        lCmd(0) = &H5A
        lCmd(1) = &H80
        lCmd(2) = &H1
        lCmd(3) = &H9
        lCmd(4) = &H35
        lCmd(5) = &H82
        PortPut(piPtr, lCmd)     '傳出Disable_COIN的指令
        ReDim lReturnBuf(10)
        lLen = 0
        PortRead(piPtr, lReturnBuf, 10, lLen)      '讀取接收的指令
        If lReturnBuf(2) = &H1 And lReturnBuf(3) = SSP_RESPONSE_OK Then
            WriteLog("Disable_COIN: OK")
        Else
            WriteLog("Disable_COIN: Get= " + CStr(lLen) + "Bytes, " + HexDumpA(lReturnBuf, 10, " "))
        End If
        lOK = True
L2:
        On Error Resume Next

        Return lOK
L1:
        ErrorSave("Disable_COIN", "")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Makes one coin-module poll with the query packet. Result cases: no bytes means True, amount
    ''' 0. A wrong header means False. A bare OK reply (length 1, status &amp;HF0) means True,
    ''' amount 0, with no event. A credit event means True with the coin value. Anything else means
    ''' False. Every non-coin outcome leaves piPaidAmt at 0, which is what ends the drain loops in
    ''' AcceptPay.
    ''' </summary>
    Private Function GetPay_COIN(ByVal piPtr As IntPtr, ByRef piPaidAmt As Integer, ByRef psErrMsg As String) As Boolean
        On Error GoTo L1
        Dim lReturnBuf(10) As Byte
        Dim lReadData(10) As Byte
        Dim lCmd(5) As Byte
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0
        Dim lRdLen As Integer = 0

        piPaidAmt = 0
        ReDim lReturnBuf(10)
        lLen = 0
        ReDim lCmd(5)
        lCmd(0) = &H5A
        lCmd(1) = &H80
        lCmd(2) = &H1
        lCmd(3) = &H7
        lCmd(4) = &H12
        lCmd(5) = &H2
        PortPut(piPtr, lCmd)   '傳出Cmd的指令
        lLen = 0
        ReDim lReadData(10)
        Call PortRead(piPtr, lReturnBuf, 6, lLen)
        ' Only a completely empty read takes this path. Between one and five bytes continue into
        ' the header check, with the missing bytes left at 0.
        If lLen = 0 Then
            WriteLog("GetPay_COIN:沒資料")
            psErrMsg = "沒收到資料"
            lOK = True
            GoTo L2
        End If
        If (lReturnBuf(0) <> &H5A Or lReturnBuf(1) <> &H80) Then       '格式不相符
            WriteLog("GetPay_COIN_ERRMSG:" + HexDumpA(lReturnBuf, 10, " "))    '寫入訊息
            GoTo L2
        End If
        If (lReturnBuf(2) = &H1 And lReturnBuf(3) = SSP_RESPONSE_OK) Then       '回應正常
            WriteLog("GetPay_COIN:回應正常:01 F0")
            lOK = True
            GoTo L2
        End If
        WriteLog("GetPay_COIN:" + HexDumpA(lReturnBuf, 10, " "))
        ' The length byte counts status plus data. For example, 3 reads two more bytes into
        ' lReadData. Those bytes are only logged, because the credit is decoded from bytes 4 and 5
        ' of the first six.
        lRdLen = lReturnBuf(2) - 1
        If lRdLen > 0 Then                    '還有未接收資料
            PortRead(piPtr, lReadData, lRdLen, lLen)  '讀取未收的bytes
            WriteLog("GetPay_COIN:" + "(" + CStr(lRdLen) + ")" + HexDumpA(lReadData, 10, " "))
        End If
        ' Worked example: the reply &H5A &H80 &H03 &HF0 &HEE &H30 passes the header test, skips
        ' the bare-OK test because byte 2 is 3, then matches SSP_POLL_CREDIT, and byte 5 &H30
        ' yields a 10 coin. Byte 5 values &H10, &H20 and &H40 give 1, 5 and 50.
        If lReturnBuf(4) = SSP_POLL_CREDIT Then
            If lReturnBuf(5) = &H10 Then
                piPaidAmt = 1
            ElseIf lReturnBuf(5) = &H20 Then
                piPaidAmt = 5
            ElseIf lReturnBuf(5) = &H30 Then
                piPaidAmt = 10
            ElseIf lReturnBuf(5) = &H40 Then
                piPaidAmt = 50
            Else
                lTmpStr = "解析資料不合規格"
                WriteLog("GetPay_COIN:" + lTmpStr)
                psErrMsg = lTmpStr
                GoTo L2
            End If
        Else
            lTmpStr = "錢幣機未返回正確訊息"
            WriteLog("GetPay_COIN:" + lTmpStr)
            psErrMsg = lTmpStr
            GoTo L2
        End If
        lOK = True
L2:
        On Error Resume Next
        Return lOK
L1:
        psErrMsg = lTmpStr
        ErrorSave("GetPay_COIN", "")
        Resume Next
        Return lOK
    End Function
    '收款
    Function AcceptPay(ByVal piCheckAmt As Integer, ByRef piPaidAmt As Integer, ByRef piC50 As Integer, ByRef piC10 As Integer, ByRef piC05 As Integer, ByRef piC01 As Integer, Optional ByRef poLabel As Control = Nothing) As Boolean
        On Error GoTo L2
        Dim lOK As Boolean = False
        Dim lCoinPtr As IntPtr
        Dim lNDEPtr As IntPtr
        Dim lStartTime As Date
        Dim lDone As Boolean
        Dim lTmpStr As String = ""
        Dim lUpdLBL As Boolean = False
        Dim lCoin_OK As Boolean
        Dim lL70_OK As Boolean
        Dim lPaidReady As Integer
        '
        If poLabel Is Nothing Then
            '
        Else
            lUpdLBL = True
        End If
        '
        If piCheckAmt = 0 Then                  '取款金額為零
            lOK = True
            GoTo L1
        End If
        '
        piPaidAmt = 0
        '
        If Not PortOpen("COM1", lNDEPtr, 9600, 2, 500, 8) Then         '鈔票機PORT1
            lTmpStr = _T("連接紙鈔機失敗", "") & "COM1"
            WriteLog(lTmpStr)
            GoTo L1
        End If
        If Not PortOpen("COM6", lCoinPtr, 115200, 0, 500, 8) Then       '錢幣機PORT6
            lTmpStr = _T("連接錢幣機失敗:", "") & "COM6"
            WriteLog(lTmpStr)
            GoTo L1
        End If

        WriteLog("AcceptPay_PortOpen.")
        ' These flags record which devices have been enabled, so the exit block disables only
        ' those. A failure to enable the bill acceptor still disables the coin module.
        lCoin_OK = False
        lL70_OK = False
        WriteLog("AcceptPay_Enable_COIN.")
        If Not Enable_COIN(lCoinPtr, lTmpStr) Then
            lTmpStr = _T("啟用收幣模組失敗:", "") & lTmpStr
            WriteLog(lTmpStr)
            GoTo L1
        End If
        lCoin_OK = True
        WriteLog("AcceptPay_Enable_L70.")
        If Not Enable_L70(lNDEPtr, lTmpStr) Then
            lTmpStr = _T("啟用收鈔機失敗:", "") & lTmpStr
            WriteLog(lTmpStr)
            GoTo L1
        End If
        lL70_OK = True
        lStartTime = Now

        Dim lPaidBuf As Integer = 0                                 '檢查收款的BUFFER
        ' The timeout is reset to 90 on each call, overriding any earlier value for this and later
        ' callers that read giPayTimeOut.
        giPayTimeOut = 90                                           '逾時設定
        Do
            Call Pause(0.1)             '接收完資料-等待
            DoEvents()
            '詢問紙鈔機/錢幣機
            If (Math.Abs(DateDiff(DateInterval.Second, lStartTime, Now))) > giPayTimeOut Then
                lTmpStr = "作業逾時,尚欠:" + CStr(piCheckAmt - piPaidAmt)
                WriteLog(lTmpStr)
                GoTo L1
            End If

            lPaidBuf = 0
            lTmpStr = ""
            ' A False result from GetPay_L70 leaves lPaidBuf at 0, so the running total is
            ' unchanged and polling simply continues.
            If GetPay_L70(lNDEPtr, lPaidBuf, lTmpStr) Then                  '取得L70金額
                WriteLog("AcceptPay_GetPay_L70: iPayBuf=" + CStr(lPaidBuf))
            Else
                WriteLog("AcceptPay_GetPay_L70:" + lTmpStr)
            End If
            piPaidAmt = piPaidAmt + lPaidBuf
            If lPaidBuf > 0 Then
                If lUpdLBL Then
                    poLabel.Text = "已收金額:" & CStr(piPaidAmt) & vbCrLf & "待收金額:" & CStr(piCheckAmt - piPaidAmt)
                    DoEvents()
                End If
            End If
            WriteLog("AcceptPay_GetPay_COIN: ...")
            '填寫緩收
            Do
                lTmpStr = ""
                lPaidBuf = 0
                If GetPay_COIN(lCoinPtr, lPaidBuf, lTmpStr) Then
                    WriteLog("AcceptPay_GetPay_COIN: iPayBuf=" + CStr(lPaidBuf))
                End If
                piPaidAmt = piPaidAmt + lPaidBuf
                If lPaidBuf > 0 Then
                    If lUpdLBL Then
                        poLabel.Text = "已收金額:" & CStr(piPaidAmt) & vbCrLf & "待收金額:" & CStr(piCheckAmt - piPaidAmt)
                        DoEvents()
                    End If
                    ' Counts are kept per coin value. Values other than 50, 10, 5 and 1 cannot
                    ' arrive from GetPay_COIN.
                    Select Case lPaidBuf
                        Case 50
                            piC50 = piC50 + 1
                        Case 10
                            piC10 = piC10 + 1
                        Case 5
                            piC05 = piC05 + 1
                        Case 1
                            piC01 = piC01 + 1
                    End Select
                    WriteLog("AcceptPay_GetPay_COIN: REPOLL.")
                Else
                    Exit Do
                End If

            Loop

            ' Overpayment is not rejected. For example, 120 due, paid with a 100 bill and then a
            ' 50 coin, ends with piPaidAmt 150, and the excess stays in piPaidAmt. The bill
            ' acceptor is not polled again once this point is reached.
            If piPaidAmt >= piCheckAmt Then                 '收足金額
                WriteLog("AcceptPay_PayAmt_OK.")
' Target of the jump below: coins that arrive after disabling send control back here to drain
' again and disable again.
L3:
                '再POLL一輪
                Do
                    lPaidBuf = 0
                    If GetPay_COIN(lCoinPtr, lPaidBuf, lTmpStr) Then
                        WriteLog("AcceptPay_GetPay_COIN_D: iPayBuf=" + CStr(lPaidBuf))
                    End If
                    piPaidAmt = piPaidAmt + lPaidBuf
                    If lPaidBuf > 0 Then
                        If lUpdLBL Then
                            poLabel.Text = "已收金額:" & CStr(piPaidAmt) & vbCrLf & "待收金額:" & CStr(piCheckAmt - piPaidAmt)
                            DoEvents()
                        End If
                        Select Case lPaidBuf
                            Case 50
                                piC50 = piC50 + 1
                            Case 10
                                piC10 = piC10 + 1
                            Case 5
                                piC05 = piC05 + 1
                            Case 1
                                piC01 = piC01 + 1
                        End Select
                        WriteLog("AcceptPay_GetPay_COIN: REPOLL_D.")
                    Else
                        Exit Do
                    End If

                Loop

                ' The flag is cleared so the exit block does not send a second disable. A jump
                ' back to L3 still sends one.
                Disable_COIN(lCoinPtr)                  '停止投幣
                lCoin_OK = False
                ' Three extra polls after disabling catch coins that were already in transit. Any
                ' credit jumps back to L3, so the collection only finishes after a drain followed
                ' by three consecutive empty polls.
                For i = 1 To 3
                    lPaidBuf = 0
                    If GetPay_COIN(lCoinPtr, lPaidBuf, lTmpStr) Then
                        WriteLog("AcceptPay_GetPay_COIN_LASt: iPayBuf=" + CStr(lPaidBuf))
                    End If
                    piPaidAmt = piPaidAmt + lPaidBuf
                    If lPaidBuf > 0 Then
                        If lUpdLBL Then
                            poLabel.Text = "已收金額:" & CStr(piPaidAmt) & vbCrLf & "待收金額:" & CStr(piCheckAmt - piPaidAmt)
                            DoEvents()
                        End If
                        Select Case lPaidBuf                    '收到幣別
                            Case 50
                                piC50 = piC50 + 1
                            Case 10
                                piC10 = piC10 + 1
                            Case 5
                                piC05 = piC05 + 1
                            Case 1
                                piC01 = piC01 + 1
                        End Select
                        WriteLog("AcceptPay_GetPay_COIN: After_Disable.")
                        GoTo L3             ' 再試一次
                    End If
                Next
                Exit Do
            End If

        Loop
        lOK = True
' Exit block for success, failure and zero-amount paths. On failure the label shows the last
' message, for example the timeout text. Devices that are still flagged are disabled, and both
' ports are closed with errors ignored.
L1:
        On Error Resume Next
        If lUpdLBL And (Not lOK) Then
            poLabel.Text = lTmpStr
        End If
        If lCoin_OK Then
            Disable_COIN(lCoinPtr)
        End If
        If lL70_OK Then
            Disable_L70(lNDEPtr)
        End If
        '
        PortClose(lCoinPtr)
        PortClose(lNDEPtr)

        Return lOK

L2:

        ErrorProc("AcceptPay")
        Resume Next
        Return lOK
    End Function

    ''' <summary>
    ''' Checks the receipt printer on psPRN_PORT. It sends the initialise bytes, waits 0.1 s, sends
    ''' the three-byte status request 16 4 1, and reads up to three bytes. The result is True when
    ''' at least one byte arrived and GetBit reports bit 3 of the first byte as not 1.
    ''' </summary>
    Function CheckEpson(Optional ByVal psPRN_PORT As String = "COM2") As Boolean   '檢查出單機
        On Error GoTo L1
        Dim lByte() As Byte
        Dim lOK As Boolean = False                      '檢查OK
        Dim lTmpStr As String = ""
        Dim lPort As IntPtr
        Dim lRcvDataBuf As Integer
        Dim lDataBuf(9) As Byte

        If Not PortOpen(psPRN_PORT, lPort, 9600, 0, 1000, 8) Then          'PORT參數寫死
            lTmpStr = _T("無法連接: " & psPRN_PORT, "")
            WriteLog(lTmpStr)
            GoTo L2
        End If
        ReDim lByte(1)
        lByte(0) = &H1B
        lByte(1) = &H40
        PortPut(lPort, lByte)           '初始化印表機
        Call Pause(0.1)

        ReDim lByte(2)
        lByte(0) = 16
        lByte(1) = 4
        lByte(2) = 1
        PortPut(lPort, lByte)           '查詢狀態
        PortRead(lPort, lDataBuf, 3, lRcvDataBuf)
        ' Or evaluates both sides. With nothing received, lDataBuf(0) is still 0, so the
        ' byte-count test alone decides the failure.
        If lRcvDataBuf < 1 Or GetBit(lDataBuf(0), 3) = 1 Then              'Bit 3
            lTmpStr = _T("印表機狀態錯誤", "")
            WriteLog(lTmpStr)
            GoTo L2
        End If

        lOK = True
L2:
        On Error Resume Next
        PortClose(lPort)

        Return lOK
L1:
        ErrorProc("CheckEpson")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Collects bills only, on COM1, with no coin module and no label. It enables the acceptor,
    ''' confirms one status byte can be read, then every 0.1 s adds 100, 200, 500 or 1000 for each
    ''' &amp;H81-prefixed bill until piPaidAmt reaches piPayAmt or giPayTimeOut seconds pass. Unlike
    ''' AcceptPay, a zero piPayAmt returns False without opening the port. The result is True only
    ''' when the amount is met.
    ''' </summary>
    Function L70Accept(ByRef piPayAmt As Integer, ByRef piPaidAmt As Integer) As Boolean
        On Error GoTo L1
        piPaidAmt = 0
        Dim lReturnBuf(10) As Byte
        Dim lCmd(0) As Byte
        Dim lStartTime As Date
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0
        Dim lRdLen As Integer = 0
        Const PRE_BAR_CODE As String = "NA"
        Dim lPort As IntPtr

        If piPayAmt = 0 Then
            GoTo L2
        End If

        If Not PortOpen("COM1", lPort, 9600, 2, 1000, 8) Then          'PORT參數寫死
            lTmpStr = _T("連接紙鈔機失敗", "") & "COM1"
            WriteLog(lTmpStr)
            GoTo L2
        End If

        ReDim lReturnBuf(10)
        lLen = 0
        Call Array.Clear(lReturnBuf, 0, lReturnBuf.Length)
        lCmd(0) = &H3E

        PortPut(lPort, lCmd)   '開紙鈔機入鈔
        Call Pause(1)
        lCmd(0) = &HC
        PortPut(lPort, lCmd)   '查詢狀態
        DoEvents()
        Call Pause(0.1)
        ' If the status read fails, control jumps to L2, past the disable command, so the acceptor
        ' is left as enabled by &H3E.
        If Not PortRead(lPort, lReturnBuf, 1, lLen) Then
            lTmpStr = "資料讀取錯誤-Enable CheckStatus"
            WriteLog(lTmpStr)
            GoTo L2
        Else
            WriteLog("L70 Enabled status: " & HexDumpA(lReturnBuf, 10, " "))
        End If
        lStartTime = Now()
        Do
            Call Pause(0.1)                               '接收完資料-等待
            DoEvents()
            '詢問紙鈔機
            If (Math.Abs(DateDiff(DateInterval.Second, lStartTime, Now()))) > giPayTimeOut Then
                lTmpStr = "作業逾時,尚欠:" + CStr(piPayAmt - piPaidAmt)
                WriteLog(lTmpStr)
                Exit Do
            End If
            ' Unlike GetPay_L70, an unrecognised first byte is ignored and polling continues. &H02
            ' is sent after every non-empty read, whatever it contained.
            PortRead(lPort, lReturnBuf, 2, lLen)
            If lLen = 0 Then
                Continue Do
            End If
            lCmd(0) = &H2
            PortPut(lPort, lCmd)   '傳出Cmd的指令

            WriteLog("L70 Get Amt  : " & HexDumpA(lReturnBuf, 10, " "))

            ' Amounts accumulate here instead of being returned per bill; for example, &H81 &H41
            ' followed by &H81 &H43 gives 1200.
            If lReturnBuf(0) = EXPANSION_POLL_HOPPER_COIN_INSUFFICIENT Then
                If lReturnBuf(1) = &H40 Then
                    piPaidAmt = piPaidAmt + 100
                End If
                If lReturnBuf(1) = &H41 Then
                    piPaidAmt = piPaidAmt + 200
                End If
                If lReturnBuf(1) = &H42 Then
                    piPaidAmt = piPaidAmt + 500
                End If
                If lReturnBuf(1) = &H43 Then
                    piPaidAmt = piPaidAmt + 1000
                End If
            Else
                ' not process
            End If
            If piPaidAmt >= piPayAmt Then
                lOK = True
                Exit Do
            End If
        Loop

        ' Reached after both a timeout and a full payment, so the acceptor is disabled with &H5E
        ' in either case before the port closes.
        lLen = 0
        Call Array.Clear(lReturnBuf, 0, lReturnBuf.Length)
        lCmd(0) = &H5E
        PortPut(lPort, lCmd)   '關閉紙鈔機入鈔
L2:
        On Error Resume Next
        PortClose(lPort)

        Return lOK
L1:
        ErrorProc("L70Accept")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Reports the coin module's state as text. It returns an empty string when the query reply's
    ''' status byte is &amp;HF0. Other outcomes: "01" plus a message if COM6 will not open, a
    ''' header-error message, or the status and byte 4 in hex followed by a description. When fewer
    ''' than six bytes arrive, the initial value "XX" is returned.
    ''' </summary>
    Function CheckCoinERR() As String
        On Error GoTo L1

        Dim lP As IntPtr
        Dim lTmpStr As String = "XX"
        Dim lStr1 As String, lStr2 As String
        Dim lRetMsg As String = ""
        Dim lCmdHD(0) As Byte
        Dim lRetCheckSum() As Byte
        Dim lOK As Boolean = False
        Dim lTmpCmd As String = ""
        Dim lByte(10) As Byte
        Dim lLen As Integer = 0
        Dim lRdLen As Integer = 0
        If Not PortOpen("COM6", lP, 115200, 0, 500, 8) Then
            lRetMsg = _T("連接硬幣機失敗:", "") & "COM6"
            lTmpStr = "01" & lRetMsg
            WriteLog(lTmpStr)
            GoTo L2
        End If

        ReDim lCmdHD(2)
        lCmdHD(0) = &H80
        lCmdHD(1) = &H1
        lCmdHD(2) = &H7
        moCRC = New HurcoCRC.CRC16CCITT(HurcoCRC.CRC16CCITT.InitialCRCValue.NonZero1)
        lRetCheckSum = moCRC.ComputeCheckSumBytes(lCmdHD)
        Dim lCmd() As Byte = {&H5A, &H80, &H1, &H7, &H12, &H2}    'Request ID
        ReDim lByte(10)
        PortPut(lP, lCmd)     '傳出 ID指令
        lLen = 0
        Dim lLDB As Date = Now()      '保留送出時間
        Call PortRead(lP, lByte, 6, lLen)      '讀取接收的指令
        If lLen < 6 Then                       '未收到六bytes
            WriteLog("CheckCoinERR_ERRMSG:不足六碼-" + HexDumpA(lByte, 10, " "))    '寫入訊息
            GoTo L2
        End If
        If (lByte(0) = &H5A And lByte(1) = &H80) Then
        Else
            WriteLog("CheckCoinERR_ERRMSG:Header不是5A 80 -" + HexDumpA(lByte, 10, " "))
            lRetMsg = _T("硬幣機回應訊息Header錯誤", "")
            lTmpStr = lRetMsg
            GoTo L2
        End If

        Dim lDataBuf() As Byte
        ReDim lDataBuf(10)
        ' The remaining byte count comes from the length byte as in the other coin replies. For
        ' example, 1 reads nothing more. Extra bytes are only logged.
        lRdLen = lByte(2) - 1
        WriteLog("CheckCoinERR:" + HexDumpA(lByte, 10, " ")) '寫入訊息

        If lRdLen > 0 Then                    '還有未接收資料
            Call PortRead(lP, lDataBuf, lRdLen, lLen)  '讀取未收的bytes
            WriteLog("CheckCoinERR:" + "(" + CStr(lRdLen) + ")" + HexDumpA(lDataBuf, 10, " "))
        End If

        ' Hex gives uppercase digits without a leading zero. Status &HF1 with byte 4 &H81
        ' therefore yields "F181:缺幣請補幣", while a byte 4 below &H10, such as 7, yields the single
        ' character "7" and lands in Case Else.
        lStr1 = Hex(lByte(3))
        If lByte(3) = SSP_RESPONSE_OK Then
            lTmpStr = ""
            GoTo L2
        End If
        lStr2 = Hex(lByte(4))

        lTmpStr = lStr1 & lStr2

        ' The cases are the text forms of EXPANSION_POLL_HOPPER_ERROR, _DISPENSING,
        ' _COIN_INSUFFICIENT and _JAM; any other byte 4 is reported as a general status error.
        Select Case lStr2
            Case "FD"
                lTmpStr &= ":Hopper錯誤"
            Case "83"
                lTmpStr &= ":退幣中..."
            Case "81"
                lTmpStr &= ":缺幣請補幣"
            Case "82"
                lTmpStr &= ":卡幣請檢查"
            Case Else
                lTmpStr &= ":狀態錯誤"
        End Select
L2:
        On Error Resume Next

        CheckCoinERR = lTmpStr
        PortClose(lP)

        Exit Function

L1:

        ErrorSave("CheckCoinERR", "")
        Resume Next
        Return CheckCoinERR
    End Function
    ''' <summary>
    ''' Reports the bill dispenser's state as text. It sends the ten-byte status query on COM5,
    ''' waits 0.1 s, and requires a full ten-byte reply. Byte 4 then selects the message. A ready
    ''' byte returns an empty string; the others return the hex code followed by text.
    ''' </summary>
    Function CheckNDEERR() As String
        On Error GoTo L1
        Dim lP As IntPtr
        Dim lByte() As Byte
        Dim lReturnBuf() As Byte
        Dim lTmpStr As String
        Dim lLen As Integer
        Dim lRetMsg As String = ""
        Dim lP1 As String, lDataStr As String
        Dim lTmpByes As String = "XX"
        Dim lSTX As Byte                '起始碼7F
        Dim lADR As String              '站台編碼 00~99
        Dim lCMD As String              'Dispens or Query
        Dim lQMD As String              '(Query)銷售數-SSS Hex-FFFFFF
        Dim lETX As Byte                '結束碼75
        '
        If Not PortOpen("COM5", lP, 9600, 0, 1000, 8) Then '退鈔機PORT5
            lRetMsg = _T("連接退鈔機失敗:", "") & "COM5"
            lTmpByes = "01" & lRetMsg
            WriteLog(lTmpByes)
            GoTo L2
        End If
        '
        ReDim lByte(9)
        lByte(0) = &H2
        lByte(1) = &H30
        lByte(2) = &H30
        lByte(3) = &H53
        lByte(4) = &H30
        lByte(5) = &H30
        lByte(6) = &H30
        lByte(7) = &H30
        lByte(8) = &H75
        lByte(9) = &H3
        '
        ReDim lReturnBuf(10)
        PortPut(lP, lByte)     '傳出查詢狀態的指令
        lLen = 0
        Call Pause(0.1)
        DoEvents()
        PortRead(lP, lReturnBuf, 10, lLen)      '讀取接收的指令
        ' A short reply gives "02" plus a communication-error text, while a port failure above
        ' gives "01", so callers can tell the two apart by prefix.
        If lLen < 10 Then                       '未收到十bytes
            lRetMsg = _T("退鈔機通訊錯誤", "")
            lTmpByes = "02" & lRetMsg
            WriteLog(lTmpByes)
            GoTo L2
        End If
        ' Worked example: byte 4 &H65 with byte 5 &H48 gives "65H" plus the low-bills text. Byte 4
        ' &H65 with byte 5 &H33 gives "6533" plus the check-dispenser text. Byte 4 &H72 returns ""
        ' straight away without logging.
        lDataStr = Hex(lReturnBuf(4))
        Select Case lDataStr
            Case "72"           'READY
                lTmpByes = ""
                GoTo L2
            Case "57"           'BUSY
                lTmpByes = lDataStr & _T("Busy狀態", "")
            Case "65"           '錯誤狀態
                If lReturnBuf(5) = &H48 Then
                    lTmpByes = lDataStr & "H" & _T("紙鈔不足,需補鈔", "")
                Else
                    lTmpByes = lDataStr & Hex(lReturnBuf(5)) & _T("錯誤請檢查退鈔機", "")
                End If
            Case "74"
                lTmpByes = lDataStr & _T("TEST模式", "")
            Case Else
                lTmpByes = lDataStr & _T("未知狀態", "")
        End Select
        WriteLog(lTmpByes)
        WriteLog(HexDumpA(lReturnBuf, 10, " "))
L2:
        On Error Resume Next
        CheckNDEERR = lTmpByes

        PortClose(lP)
        Exit Function
L1:
        ErrorSave("CheckNDEERR", "")
        Resume Next
        Return CheckNDEERR
    End Function

    ''' <summary>
    ''' Boolean readiness check for the bill dispenser. It sends the status query, then repeats
    ''' PortRead with no pause until some bytes arrive or giPayTimeOut seconds pass. The result is
    ''' True only if byte 4, formatted by BitConverter.ToString as two uppercase hex digits, equals
    ''' "72". With no reply, byte 4 stays 0, reads "00", and the check fails.
    ''' </summary>
    Function CheckNDE() As Boolean
        On Error GoTo L1
        Dim lP As IntPtr
        Dim lByte() As Byte
        Dim lReturnBuf() As Byte
        Dim lOK As Boolean = False
        Dim lTmpStr As String
        Dim lLen As Integer
        Dim lTmpByes As String
        Dim lRetMsg As String = ""
        Dim lP1 As String, lP2 As String
        '
        If Not PortOpen("COM5", lP, 9600, 0, 1000, 8) Then         '退鈔機PORT5
            lRetMsg = _T("連接退鈔機失敗:", "") & "COM5"
            WriteLog(lRetMsg)
            GoTo L2
        End If

        ReDim lByte(9)
        lByte(0) = &H2
        lByte(1) = &H30
        lByte(2) = &H30
        lByte(3) = &H53
        lByte(4) = &H30
        lByte(5) = &H30
        lByte(6) = &H30
        lByte(7) = &H30
        lByte(8) = &H75
        lByte(9) = &H3
        ReDim lReturnBuf(10)
        PortPut(lP, lByte)     '傳出查詢狀態的指令
        lLen = 0
        Dim lStartTime As Date = Now()
        Do
            PortRead(lP, lReturnBuf, 10, lLen)      '讀取接收的指令
            DoEvents()
        Loop Until lLen > 0 Or Math.Abs(DateDiff(DateInterval.Second, lStartTime, Now())) > giPayTimeOut
        lP1 = System.BitConverter.ToString(lReturnBuf, 4, 1)
        If lP1 <> "72" Then         'READY(r)
            GoTo L2
        End If
        lOK = True
L2:
        On Error Resume Next
        PortClose(lP)

        Return lOK
L1:
        ErrorProc("CheckNDE")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Returns True only when a full ten-byte status reply arrives and byte 4 is &amp;H6C. It uses
    ''' the same query as CheckNDE, but with a single 0.1 s wait and no retry loop. A short reply or
    ''' any other byte 4 returns False.
    ''' </summary>
    Function CheckNDELow() As Boolean
        On Error GoTo L1
        Dim lP As IntPtr
        Dim lByte() As Byte
        Dim lReturnBuf() As Byte
        Dim lOK As Boolean = False
        Dim lLen As Integer
        Dim lRetMsg As String = ""
        Dim lP1 As String
        '
        If Not PortOpen("COM5", lP, 9600, 0, 1000, 8) Then         '退鈔機PORT5
            lRetMsg = _T("連接退鈔機失敗:", "") & "COM5"
            WriteLog(lRetMsg)
            GoTo L2
        End If

        ReDim lByte(9)
        lByte(0) = &H2
        lByte(1) = &H30
        lByte(2) = &H30
        lByte(3) = &H53
        lByte(4) = &H30
        lByte(5) = &H30
        lByte(6) = &H30
        lByte(7) = &H30
        lByte(8) = &H75
        lByte(9) = &H3
        ReDim lReturnBuf(10)
        PortPut(lP, lByte)     '傳出查詢狀態的指令
        lLen = 0
        Call Pause(0.1)
        DoEvents()
        PortRead(lP, lReturnBuf, 10, lLen)      '讀取接收的指令
        If lLen < 10 Then                       '未收到十bytes
            GoTo L2
        End If
        lP1 = System.BitConverter.ToString(lReturnBuf, 4, 1)
        If lReturnBuf(4) <> &H6C Then
            GoTo L2
        End If
        lRetMsg = _T("退鈔機中紙鈔存量過低", "")
        lOK = True
L2:
        On Error Resume Next
        PortClose(lP)

        Return lOK
L1:
        ErrorSave("CheckNDELow", "")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Confirms the bill acceptor answers the &amp;H0C status query. A first reply byte of &amp;H3E
    ''' or &amp;H5E gives True, and anything else gives False. When the reply is &amp;H3E, &amp;H5E
    ''' is sent afterwards, so a successful check leaves the acceptor disabled.
    ''' </summary>
    Function CheckL70() As Boolean
        On Error GoTo L1
        Dim lP As IntPtr
        Dim lByte() As Byte
        Dim lReturnBuf() As Byte
        Dim lLen As Integer = 0
        Dim lCheckOK As Boolean = False '是否檢查好紙鈔機
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        '
        If Not PortOpen("COM1", lP, 9600, 2, 1000, 8) Then         '鈔票機PORT1
            lTmpStr = _T("連接收鈔機失敗:", "") & "COM1"
            WriteLog(lTmpStr)
            GoTo L2
        End If

        ReDim lReturnBuf(10)
        ReDim lByte(0)
        lByte(0) = &HC
        If Not PortPut(lP, lByte) Then
            lTmpStr = _T("查詢收鈔機失敗:", "") & HexDumpA(lByte, 10, " ")
            WriteLog(lTmpStr)
            GoTo L2
        End If
        lLen = 0
        Call Pause(0.1)
        DoEvents()
        If Not PortRead(lP, lReturnBuf, 2, lLen) Then
            lTmpStr = "資料讀取錯誤-Connect CheckStatus"
            WriteLog(lTmpStr)
            GoTo L2
        End If
        ' PortRead can succeed with nothing received, so the byte count is tested separately.
        If lLen < 1 Then
            lTmpStr = "資料讀取錯誤"
            WriteLog(lTmpStr)
            GoTo L2
        End If

        lCheckOK = False
        If lReturnBuf(0) = &H3E Then          ''字元> e
            lCheckOK = True
        ElseIf lReturnBuf(0) = &H5E Then       '字元^ E
            lCheckOK = False
        Else
            GoTo L2
        End If

        If lCheckOK Then
            ReDim lByte(0)
            lByte(0) = &H5E
            PortPut(lP, lByte)
        End If
        lOK = True
L2:
        On Error Resume Next

        PortClose(lP)

        Return lOK
L1:
        ErrorSave("CheckL70", "")
        Resume Next
        Return lOK
    End Function

    ''' <summary>
    ''' Text form of CheckL70 with the same exchange. It returns "" when the acceptor answers
    ''' &amp;H3E or &amp;H5E, and also disables it after &amp;H3E. A port failure is prefixed "01"
    ''' and a write failure "02", while read failures and an unexpected status byte return plain
    ''' text without a prefix.
    ''' </summary>
    Function CheckL70ERR() As String
        On Error GoTo L1

        Dim lP As IntPtr
        Dim lByte() As Byte
        Dim lReturnBuf() As Byte
        Dim lLen As Integer = 0
        Dim lCheckOK As Boolean = False '是否檢查好紙鈔機
        Dim lTmpStr As String = ""
        Dim lRetMsg As String = ""
        Dim lDataStr As String

        Dim lTmpByes As String = "XX"
        '
        If Not PortOpen("COM1", lP, 9600, 2, 1000, 8) Then         '鈔票機PORT1
            lRetMsg = _T("連接收鈔機失敗:", "") & "COM1"
            lTmpByes = "01" & lRetMsg
            WriteLog(lTmpByes)
            GoTo L2
        End If

        ReDim lReturnBuf(10)
        ReDim lByte(0)
        lByte(0) = &HC
        If Not PortPut(lP, lByte) Then
            lTmpStr = _T("查詢收鈔機失敗:", "") & HexDumpA(lByte, 10, " ")
            lTmpByes = "02" & lTmpStr
            WriteLog(lTmpByes)
            GoTo L2
        End If
        lLen = 0
        Call Pause(0.1)
        DoEvents()
        If Not PortRead(lP, lReturnBuf, 2, lLen) Then
            lTmpStr = "資料讀取錯誤-Connect CheckStatus"
            lTmpByes = lTmpStr
            WriteLog(lTmpByes)
            GoTo L2
        End If
        If lLen < 1 Then
            lTmpStr = "資料讀取錯誤"
            lTmpByes = lTmpStr
            WriteLog(lTmpByes)
            GoTo L2
        End If

        lCheckOK = False
        If lReturnBuf(0) = &H3E Then          ''字元> e
            lCheckOK = True
        ElseIf lReturnBuf(0) = &H5E Then       '字元^ E
            lCheckOK = False
        Else
            lTmpStr = _T("紙鈔機狀態錯誤", "") & Hex(lReturnBuf(0))
            lTmpByes = lTmpStr
            WriteLog(lTmpByes)
            GoTo L2
        End If

        If lCheckOK Then
            ReDim lByte(0)
            lByte(0) = &H5E
            PortPut(lP, lByte)
        End If
        lTmpByes = ""   '表示OK
L2:
        On Error Resume Next
        PortClose(lP)
        CheckL70ERR = lTmpByes
        Exit Function
L1:
        ErrorSave("CheckL70ERR", "")
        Resume Next
        Return CheckL70ERR
    End Function

    ''' <summary>
    ''' Runs the bill acceptor, bill dispenser and coin module checks in that order; each opens and
    ''' closes its own port. Non-empty results are joined with CRLF into psErrMsg. For example, ""
    ''' then "57Busy狀態" then "" leaves psErrMsg "57Busy狀態" and returns False. The result is True
    ''' only when all three return "". The receipt printer is not checked here.
    ''' </summary>
    Function QryAVMStatus(ByRef psErrMsg As String) As Boolean
        On Error GoTo L1
        Dim lP As IntPtr
        Dim lCheck As Boolean = False
        Dim lRetVal As Boolean = True
        Dim lRet As String    '模組檢查結果變數
        psErrMsg = ""
        Dim lTmpStr As String    ' 模組檢查結果變數
        lTmpStr = ""
        '
        lRetVal = True
        lRet = CheckL70ERR()            '收鈔機
        If lRet <> "" Then
            If psErrMsg <> "" Then
                psErrMsg = psErrMsg & vbCrLf
            End If
            psErrMsg = psErrMsg & lRet
            lRet = ""
            lRetVal = False
        End If
        lRet = CheckNDEERR()            '退鈔機
        If lRet <> "" Then
            If psErrMsg <> "" Then
                psErrMsg = psErrMsg & vbCrLf
            End If
            psErrMsg = psErrMsg & lRet
            lRet = ""
            lRetVal = False
        End If
        lRet = CheckCoinERR()            '退幣機
        If lRet <> "" Then
            If psErrMsg <> "" Then
                psErrMsg = psErrMsg & vbCrLf
            End If
            psErrMsg = psErrMsg & lRet
            lRet = ""
            lRetVal = False
        End If
        lCheck = lRetVal        '比對結果
L2:
        On Error Resume Next
        PortClose(lP)
        Return lCheck
L1:
        ErrorProc("QryAVMStatus")
        Resume Next
        Return lCheck

    End Function
    ''' <summary>
    ''' Text form of CheckEpson with the same two writes and read. It returns "" when a status byte
    ''' arrived with GetBit reporting bit 3 as not 1. Otherwise it returns the printer-status text
    ''' followed by the first byte in hex, or "01" plus a message when the port will not open.
    ''' </summary>
    Function CheckEpsonERR(Optional ByVal psPRN_PORT As String = "COM2") As String   '檢查出單機
        On Error GoTo L1
        Dim lByte() As Byte
        Dim lRetMsg As String = ""
        Dim lP1 As String
        Dim lOK As Boolean = False                      '檢查OK
        Dim lPort As IntPtr
        Dim lRcvDataBuf As Integer
        Dim lDataBuf(9) As Byte
        Dim lTmpByes As String = "XX"
        Dim lTmpStr As String = ""
        '
        If Not PortOpen(psPRN_PORT, lPort, 9600, 0, 1000, 8) Then          'PORT參數寫死
            lRetMsg = _T("連接出單機失敗:" & psPRN_PORT, "")
            lTmpByes = "01" & lRetMsg
            WriteLog(lTmpByes)
            GoTo L2
        End If

        ReDim lByte(1)
        lByte(0) = &H1B
        lByte(1) = &H40
        PortPut(lPort, lByte)           '初始化印表機
        Call Pause(0.1)

        ReDim lByte(2)
        lByte(0) = 16
        lByte(1) = 4
        lByte(2) = 1
        PortPut(lPort, lByte)           '查詢狀態
        PortRead(lPort, lDataBuf, 3, lRcvDataBuf)
        If lRcvDataBuf < 1 Or GetBit(lDataBuf(0), 3) = 1 Then              'Bit 3
            lTmpStr = _T("印表機狀態錯誤", "") & Hex(lDataBuf(0))
            lTmpByes = lTmpStr
            WriteLog(lTmpByes)
            GoTo L2
        Else
            lTmpByes = ""
        End If
L2:
        On Error Resume Next
        PortClose(lPort)
        CheckEpsonERR = lTmpByes
        Exit Function
L1:
        ErrorProc("CheckEpsonERR")
        Resume Next
        Return CheckEpsonERR

    End Function

    '退幣機回INITIAL狀態
    Sub ResetCoin()
        On Error GoTo L1

        Dim lP As IntPtr
        Dim lByte(0) As Byte
        Dim lReturnBuf(10) As Byte
        Dim lDataBuf(10) As Byte
        Dim lRetMsg As String = ""
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0
        Dim lDataLen As Integer = 0
        If Not PortOpen("COM6", lP, 115200, 0, 500, 8) Then
            lRetMsg = _T("連接退幣機失敗:", "") & "COM6"
            WriteLog(lRetMsg)
            GoTo L2
        Else
            lRetMsg = "連接退幣機OKCOM6"
            WriteLog(lRetMsg)
        End If

        ReDim lByte(5)
        lByte(0) = &H5A
        lByte(1) = &H80
        lByte(2) = &H1
        lByte(3) = &H1
        lByte(4) = &H6
        lByte(5) = &H2
        PortPut(lP, lByte)     '重置的指令
        Call Pause(0.2)
        DoEvents()
        ReDim lReturnBuf(10)
        lLen = 0
        Call PortRead(lP, lReturnBuf, 6, lLen)      '讀取六Bytes
        If lLen < 6 Then
            WriteLog("ResetCoin_ERRMSG:不足六碼-" + HexDumpA(lReturnBuf, 10, " "))
            GoTo L2
        End If
        If (lReturnBuf(0) = &H5A And lReturnBuf(1) = &H80) Then
            ' 正確: PASS
        Else
            WriteLog("ResetCoin_ERRMSG:Header不是5A 80 -" + HexDumpA(lReturnBuf, 10, " "))
            GoTo L2
        End If
        WriteLog("ResetCoin:" + HexDumpA(lReturnBuf, 10, " "))
        ReDim lDataBuf(10)
        ' Same length-byte rule as the other coin replies: byte 2 minus one further bytes are read
        ' and only logged.
        lDataLen = lReturnBuf(2) - 1
        If lDataLen > 0 Then                    '還有未接收資料
            Call PortRead(lP, lDataBuf, lDataLen, lLen)  '讀取未收的bytes
            WriteLog("ResetCoin:" + "(" + CStr(lDataLen) + ")" + HexDumpA(lDataBuf, 10, " "))
        End If
        lRetMsg = "重置退幣機OK"
        WriteLog(lRetMsg)
L2:
        On Error Resume Next
        PortClose(lP)
        Exit Sub
L1:
        ErrorSave("ResetCoin", "")
        Resume Next

    End Sub
    ''' <summary>
    ''' Pays piAmt as change. 100-unit bills go through Pay100 on COM5, then 50, 10, 5 and 1 coins
    ''' go through PayCoin on COM6, each stage taking as many as fit. Whatever a stage fails to
    ''' deliver is turned back into value and offered to the next smaller unit. On return,
    ''' piPay_Bill and piPay_Coin hold the amounts actually paid and piC50 to piC01 the coins
    ''' actually dispensed. piRefundAmt is written only when something is left unpaid.
    ''' </summary>
    Function CashDP(ByVal piAmt As Integer, ByRef piRefundAmt As Integer, _
                    ByRef piPay_Bill As Integer, ByRef piPay_Coin As Integer, _
                    ByRef piC50 As Integer, ByRef piC10 As Integer, ByRef piC05 As Integer, ByRef piC01 As Integer) As Boolean
        On Error GoTo L1    '錯誤處理
        Dim lOK As Boolean = False
        Dim lPrevLines As Integer = 0
        Dim lPort As IntPtr
        Dim lReturnBuf(10) As Byte
        Dim lQuery(5) As Byte
        Dim lRetBuffer(10) As Byte
        Dim lTmpStr As String
        Dim lLen As Integer
        Dim l100 As Integer = 0
        Dim l50 As Integer = 0
        Dim l10 As Integer = 0
        Dim l5 As Integer = 0
        Dim l1 As Integer = 0
        Dim lCount As Integer = 0
        Dim lAmount As Integer = piAmt
        Dim lrefund As Integer = 0

        moCRC = New HurcoCRC.CRC16CCITT(HurcoCRC.CRC16CCITT.InitialCRCValue.NonZero1)

        ' "/" is floating division and Int floors it, which for non-negative amounts equals whole
        ' division. Worked example: 287 gives l100 = 2 and a remainder of 87.
        l100 = Int(lAmount / 100)     '計算100元張數
        lAmount = lAmount Mod 100       '剩餘金額
        lrefund = 0
        If l100 > 0 Then
            Pay100(l100, lrefund)      '退百元鈔
        End If
        ' Continuing the example: if Pay100 delivers only one bill, lrefund is 1, lAmount becomes
        ' 187 and piPay_Bill is 100, so the next stage computes three 50 coins with 37 left over.
        If lrefund > 0 Then       '退鈔中發生異常
            lAmount = lAmount + (lrefund * 100)   '轉成小幣
        End If
        piPay_Bill = (l100 - lrefund) * 100
        '
        WriteLog("100.Pay100=" & CStr(l100) & ",UnPayAmt=" & CStr(lAmount) & ",iUnPay=" & CStr(lrefund))

        '50
        l50 = Int(lAmount / 50)     '計算50元枚數
        lAmount = lAmount Mod 50       '剩餘金額
        ' If COM6 cannot be opened, everything left after the bills becomes piRefundAmt and the
        ' result is False, with piPay_Coin and the coin counts left as the caller passed them.
        If Not PortOpen("COM6", lPort, 115200, 0, 500, 8) Then         '錢幣機PORT6
            lTmpStr = _T("連接退幣機失敗", "") & "COM6"
            WriteLog(lTmpStr)
            piRefundAmt = l50 * 50 + lAmount
            GoTo L2
        End If
        lrefund = 0
        piPay_Coin = 0
        ' PayCoin is called even for a count of 0; it then sets lrefund to 0 and returns without
        ' sending anything.
        PayCoin(lPort, "50", l50, lrefund)      '退50元
        If lrefund > 0 Then       '退幣中發生異常
            lAmount = lAmount + (lrefund * 50)   '轉成小幣
        End If
        piPay_Coin = piPay_Coin + (l50 - lrefund) * 50
        piC50 = l50 - lrefund                                 ' 記錄幣種數量
        '
        WriteLog("50:UnPayAmt=" & CStr(lAmount) & ",iUnPay=" & CStr(lrefund))

        '10
        l10 = Int(lAmount / 10)     '計算10元枚數
        lAmount = lAmount Mod 10       '剩餘金額
        lrefund = 0
        PayCoin(lPort, "10", l10, lrefund)      '退10元
        If lrefund > 0 Then       '退幣中發生異常
            lAmount = lAmount + (lrefund * 10)   '轉成小幣
        End If
        piPay_Coin = piPay_Coin + (l10 - lrefund) * 10
        piC10 = l10 - lrefund                     ' 記錄幣種數量
        '
        WriteLog("10:UnPayAmt=" & CStr(lAmount) & ",iUnPay=" & CStr(lrefund))

        '5
        l5 = Int(lAmount / 5)     '計算5元枚數
        lAmount = lAmount Mod 5       '剩餘金額
        lrefund = 0
        PayCoin(lPort, "5", l5, lrefund)      '退5元
        If lrefund > 0 Then       '退幣中發生異常
            lAmount = lAmount + (lrefund * 5)   '轉成小幣
        End If
        piPay_Coin = piPay_Coin + (l5 - lrefund) * 5
        piC05 = l5 - lrefund                      ' 記錄幣種數量
        '
        WriteLog("5:UnPayAmt=" & CStr(lAmount) & ",iUnPay=" & CStr(lrefund))

        piC01 = 0           ' 記錄幣種數量

        ' Every unit still owed is paid as 1 coins, so l1 can exceed 4 when earlier stages fell
        ' short. For example, 3 left after the 5 stage plus two undelivered 5 coins gives 13,
        ' which PayCoin sends as a batch of 10 and then a batch of 3.
        l1 = lAmount
        lAmount = 0
        lrefund = 0
        PayCoin(lPort, "1", l1, lrefund)      '退1元
        If lrefund > 0 Then       '退幣中發生異常
            lAmount = lAmount + (lrefund)       '計算小幣
        End If
        piPay_Coin = piPay_Coin + (l1 - lrefund)
        piC01 = l1 - lrefund                      ' 記錄幣種數量
        '
        WriteLog("1:Pay_Coin=" & CStr(piPay_Coin) & ",UnPayAmt=" & CStr(lAmount) & ",iUnPay=" & CStr(lrefund))
        '
        If lAmount > 0 Then             '退幣中發生異常
            piRefundAmt = lAmount                   '未完全退幣:表示硬幣不足
        Else
            lOK = True
        End If
L2:
        On Error Resume Next
        PortClose(lPort)
        Return lOK
L1:
        ErrorProc("CashDP")
        Resume Next
        Return lOK
    End Function

    ''' <summary>
    ''' Pays piPayCount coins of psPayType through a port the caller has already opened, and leaves
    ''' the undelivered count in piUnPay. piUnPay starts at the full count and drops only by the
    ''' amounts the module reports as dispensed. A count of zero or less returns at once. An unknown
    ''' type, a short or badly headed reply, an F5 status or a non-dispensed result stops with the
    ''' rest still counted as unpaid.
    ''' </summary>
    Sub PayCoin(ByVal piPtr As IntPtr, ByVal psPayType As String, ByVal piPayCount As Integer, ByRef piUnPay As Integer)
        On Error GoTo L4
        piUnPay = piPayCount
        If piPayCount <= 0 Then Exit Sub
        '
        moCRC = New HurcoCRC.CRC16CCITT(HurcoCRC.CRC16CCITT.InitialCRCValue.NonZero1)
        '
        Dim lTmpCmd As String = ""
        Dim lCmd1(0) As Byte
        '
        Dim lByte(12) As Byte
        Dim lQuery(5) As Byte
        Dim lRetBuffer(10) As Byte
        Dim lStartTime As Date
        Dim lRetCheckSum() As Byte
        Dim lLen As Integer
        Dim lDataLen As Integer
        Dim lCount As Integer = 0

        Dim iCount As Integer = 0
        Dim lRepayQty As Integer
        Do
            ' At most ten coins are requested per command. For example, 23 coins go as batches of
            ' 10, 10 and 3, provided each batch reports fully dispensed.
            If piUnPay > 10 Then   '單次最大兌付枚數10枚
                lCount = 10
            Else
                lCount = piUnPay
            End If
            ' The command is two hex digits: the high digit picks the coin type and the low digit
            ' is the count minus one. Three 10 coins give "32", which is &H32; ten 50 coins give
            ' "49", which is &H49; one 1 coin gives "10".
            Select Case psPayType
                Case "1"
                    lTmpCmd = "1" & (lCount - 1)
                Case "5"
                    lTmpCmd = "2" & (lCount - 1)
                Case "10"
                    lTmpCmd = "3" & (lCount - 1)
                Case "50"
                    lTmpCmd = "4" & (lCount - 1)
                Case Else
                    Exit Sub
            End Select
            Dim lCmd(-1) As Byte
            Dim lLen1 As Integer = 0
            ReDim lByte(12)
            Dim lbCmd As Byte = Convert.ToByte(lTmpCmd, 16)
            ReDim lCmd1(3)
            lCmd1(0) = &H80
            lCmd1(1) = &H2
            lCmd1(2) = &H73
            lCmd1(3) = lbCmd
            ' The checksum covers &H80 &H02 &H73 and the command byte, and its two bytes follow
            ' the command byte in liCmd, as in DumpCoin.
            lRetCheckSum = moCRC.ComputeCheckSumBytes(lCmd1)
            Dim liCmd() As Byte = {&H5A, &H80, &H2, &H73, lbCmd, lRetCheckSum(0), lRetCheckSum(1)}
            PortPut(piPtr, liCmd)     '傳出退幣的指令
            lStartTime = Now()
            WriteLog("PayCoin_CMD73:" + HexDumpA(liCmd, 10, " "))

            Dim lByte1(10) As Byte
            Dim LReadLen As Integer
            Call PortRead(piPtr, lByte, 6, lLen1)      '讀取六bytes
            If lLen1 < 6 Then                       '未收到六bytes
                WriteLog("PayCoin_ERRMSG:" + HexDumpA(lByte, 10, " "))    '寫入訊息
                GoTo L3                            '結束
            End If
            If (lByte(0) = &H5A And lByte(1) = &H80) Then
            Else
                WriteLog("PayCoin_ERRMSG:" + HexDumpA(lByte, 10, " "))    '寫入訊息
                GoTo L3                            '結束
            End If
            WriteLog("PayCoin:" + HexDumpA(lByte, 10, " "))           '寫入接收到的bytes
            LReadLen = lByte(2) - 1
            If LReadLen > 0 Then                    '還有未接收資料
                Call PortRead(piPtr, lByte1, LReadLen, lLen1)  '讀取未收的bytes
                WriteLog("PayCoin:" + "(" + CStr(LReadLen) + ")" + HexDumpA(lByte1, 10, " "))
            End If

            If lByte(3) = SSP_RESPONSE_COMMAND_NOT_PROCESSED Then
                WriteLog("PayCoin_ERROR(F5):請檢查錢箱狀態燈號是否為綠燈")
                GoTo L3
            End If

            ReDim lQuery(5)
            lQuery(0) = &H5A
            lQuery(1) = &H80
            lQuery(2) = &H1
            lQuery(3) = &H7
            lQuery(4) = &H12
            lQuery(5) = &H2
            ' Every 0.5 s the query is re-sent with both buffers cleared. The loop repeats only
            ' while byte 4 reports EXPANSION_POLL_HOPPER_DISPENSING, with no time limit of its
            ' own.
            Do
                Call Pause(0.5)
                PortPut(piPtr, lQuery)     '傳出Query_coin的指令
                lLen1 = 0
                Call Array.Clear(lByte, 0, lByte.Length)
                Call Array.Clear(lByte1, 0, lByte1.Length)
                Call PortRead(piPtr, lByte, 6, lLen1)      '讀取六bytes
                If lLen1 < 6 Then                       '未收到六bytes
                    WriteLog("PayCoin_ERRMSG:不足六碼-" + HexDumpA(lByte, 10, " "))
                    GoTo L3                            '結束
                End If

                If (lByte(0) = &H5A And lByte(1) = &H80) Then
                Else
                    WriteLog("PayCoin_ERRMSG:Header不是5A 80 -" + HexDumpA(lByte, 10, " "))
                    GoTo L3                            '結束
                End If
                WriteLog("PayCoin_Query:" + HexDumpA(lByte, 10, " "))           '寫入接收到的bytes
                LReadLen = lByte(2) - 1
                If LReadLen > 0 Then                    '還有未接收資料
                    Call PortRead(piPtr, lByte1, LReadLen, lLen1)  '讀取未收的bytes
                    WriteLog("PayCoin_Query:" + "(" + CStr(LReadLen) + ")" + HexDumpA(lByte1, 10, " "))
                End If
                If lByte(4) = EXPANSION_POLL_HOPPER_DISPENSING Then
                    Continue Do
                End If
                lRepayQty = 0
                ' The module's dispensed count is taken from byte 5: its hex text passes through
                ' RightFS and Val, and one is added, matching the count-minus-one encoding of the
                ' request. The result is subtracted from piUnPay, so a partial batch leaves the
                ' difference still to be paid.
                If lByte(4) = EXPANSION_POLL_HOPPER_DISPENSED Then
                    Dim ltmp As String
                    ltmp = System.BitConverter.ToString(lByte, 5, 1)
                    lRepayQty = Val(RightFS(ltmp, 1)) + 1
                    piUnPay = piUnPay - lRepayQty
                    If piUnPay > 0 Then
                        WriteLog("...Repay process...piUnPay:" & CStr(piUnPay))
                    End If
                Else
                    ' Any other final status leaves piUnPay unchanged for this batch, so the
                    ' caller treats the whole batch as undelivered.
                    WriteLog("退幣錯誤!")
                End If
                Exit Do
            Loop
            ' Another batch is sent only when the last batch was reported dispensed and coins
            ' remain; every other outcome ends the routine.
            If lByte(4) = EXPANSION_POLL_HOPPER_DISPENSED And piUnPay > 0 Then
                Continue Do
            End If
            Exit Do
        Loop
L3:
        On Error Resume Next
        Exit Sub
L4:
        ErrorSave("PayCoin", "")
        Resume Next
    End Sub
    ''' <summary>
    ''' Pays piPayCount 100-unit bills from the COM5 dispenser. It sends the status query (only
    ''' PortRead's success is checked), then the dispense command, then waits up to 30 s for a
    ''' reply. piUnPay starts at the full count and is lowered only when the final reply's byte 3 is
    ''' &amp;H62 or &amp;H45. The result is True only for &amp;H62.
    ''' </summary>
    Private Function Pay100(ByVal piPayCount As Integer, ByRef piUnPay As Integer) As Boolean
        On Error GoTo L1
        Dim lP As IntPtr
        Dim lByte() As Byte
        Dim lReturnBuf(10) As Byte
        Dim lStartTime As Date
        Dim lOK As Boolean = False
        Dim lTmpStr As String = ""
        Dim lLen As Integer = 0
        Dim lRdLen As Integer = 0
        Dim lCHare As Byte()
        Dim lHex_ As Byte()
        Dim lAnswer As Byte
        Dim ltotal As Integer = 0
        Dim lSendPayCount As Integer = 0
        piUnPay = piPayCount
        '
        If Not PortOpen("COM5", lP, 9600, 0, 1000, 8) Then         '退鈔機PORT5
            lTmpStr = _T("連接退鈔機失敗", "") & "COM5"
            WriteLog(lTmpStr)
            GoTo L2
        Else
            lTmpStr = _T("連接退鈔機:", "") & "COM5"
        End If
        ReDim lReturnBuf(20)
        ReDim lByte(9)
        lByte(0) = &H2
        lByte(1) = &H30
        lByte(2) = &H30
        lByte(3) = &H53
        lByte(4) = &H30
        lByte(5) = &H30
        lByte(6) = &H30
        lByte(7) = &H30
        lByte(8) = &H75
        lByte(9) = &H3
        PortPut(lP, lByte)     '取狀態的指令
        lLen = 0
        Call Pause(0.1)
        DoEvents()
        If Not PortRead(lP, lReturnBuf, 10, lLen) Then
            lTmpStr = _T("Pay100:退鈔機無回應(1)", "")
            WriteLog(lTmpStr)
            GoTo L2
        End If
        ' The count travels as a single byte, piPayCount + &H30; for example, 3 gives &H33. Byte 8
        ' is CalcCRC of the eight bytes before it, and &H03 closes the packet.
        lCHare = System.BitConverter.GetBytes(piPayCount + &H30)
        Dim lNdeCmd() As Byte = {&H2, &H30, &H30, &H42, &H30, &H30, &H30, lCHare(0)}
        ReDim lByte(9)
        lByte(0) = &H2
        lByte(1) = &H30
        lByte(2) = &H30
        lByte(3) = &H42
        lByte(4) = &H30
        lByte(5) = &H30
        lByte(6) = &H30
        lByte(7) = lCHare(0)
        lByte(8) = CalcCRC(lNdeCmd)
        lByte(9) = &H3
        PortPut(lP, lByte)     '使用Add指令
        If Not PortRead(lP, lReturnBuf, 1, lLen) Then
            lTmpStr = _T("Pay100:退鈔機無回應(2)", "")
            WriteLog(lTmpStr)
            GoTo L2
        End If
        ' A one-byte answer of &HA stops before any wait, leaving piUnPay at the full count.
        If lReturnBuf(0) = &HA Then
            lTmpStr = "退鈔機回應錯誤"
            WriteLog(lTmpStr)
            GoTo L2
        End If
        lStartTime = Now()
        lLen = 0
        ltotal = 0
        ' The reply is polled every 0.1 s. After 30 s the loop exits with whatever the buffer
        ' already holds, and the test below examines it.
        Do
            Call Pause(0.1)
            DoEvents()

            If (Math.Abs(DateDiff(DateInterval.Second, lStartTime, Now()))) > 30 Then
                WriteLog("退鈔機作業逾時  ")
                Exit Do
            End If
            PortRead(lP, lReturnBuf, 10, lLen)      '讀取接收的指令
        Loop Until lLen > 0
        If (lReturnBuf(3) <> &H45) And (lReturnBuf(3) <> &H62) Then
            piUnPay = piPayCount
            WriteLog("退鈔機有錯誤發生:" + HexDumpA(lReturnBuf, 10, " "))
        Else
            ' Byte 7 holds the delivered count in the same digit form. For example, &H32 gives 2,
            ' and with three requested piUnPay becomes 1. For &H45 the partial count is logged and
            ' the result stays False.
            ltotal = lReturnBuf(7) - &H30
            piUnPay = piPayCount - ltotal
            If (lReturnBuf(3) = &H45) Then
                WriteLog("退鈔機有錯誤發生,已退張數:" + CStr(ltotal) + "/" + HexDumpA(lReturnBuf, 10, " "))
            Else
                lOK = True
            End If
        End If
L2:
        On Error Resume Next
        PortClose(lP)

        Return lOK
L1:
        ErrorSave("Pay100", "")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Sums every byte and keeps the total modulo 256. The example bytes &amp;H02 &amp;H30 &amp;H30
    ''' &amp;H42 &amp;H30 &amp;H30 &amp;H30 &amp;H33 add to 359, giving 103 (&amp;H67). On a
    ''' little-endian machine, element 0 of GetBytes is that low byte.
    ''' </summary>
    Function CalcCRC(ByVal pArray As Byte()) As Byte
        Dim array1() As Byte
        Dim tmpSum As Integer = 0
        Dim i As Integer
        For i = 0 To pArray.Count - 1
            tmpSum = tmpSum + pArray(i)
        Next
        array1 = System.BitConverter.GetBytes(tmpSum Mod 256)
        Return array1(0)
    End Function
    ''' <summary>
    ''' Returns True only when all of the following hold: pvInvPrintPort begins with "COM"
    ''' (case-insensitive), the port opens, pvInvPrintType is one of the five listed names, at least
    ''' one byte answers the 16 4 4 status request, and the first byte has neither bits 2 and 3 both
    ''' set nor bits 5 and 6 both set, as reported by GetBit. The type check runs only after the
    ''' port is open, and the exit block closes it on every path.
    ''' </summary>
    Public Function CheckPrinterStatus(ByVal pvInvPrintType As String, _
                                         ByVal pvInvPrintPort As String) As Boolean
        On Error GoTo L1

        Dim lOK As Boolean = False
        If Not (UCase(Mid(pvInvPrintPort, 1, 3)) = "COM") Then
            GoTo L2
        End If

        Dim liF As IntPtr
        Dim lsPRN_STRING As String = ""

        If UCase(Mid(pvInvPrintPort, 1, 3)) <> "COM" Then
            If UCase(Mid(pvInvPrintPort, 1, 3)) <> "LPT" Then
                lsPRN_STRING = _T("只支援 COM/LPT 連接埠:", "") & pvInvPrintPort
                WriteLog("CheckPrinterStatus:" & lsPRN_STRING)
                GoTo L2
            End If
        End If

        If Not PortOpen(pvInvPrintPort, liF, 9600, 0, 1000, 8) Then          'PORT參數寫死
            lsPRN_STRING = _T("無法開啟連接埠:", "") & pvInvPrintPort
            WriteLog("CheckPrinterStatus:" & lsPRN_STRING)
            GoTo L2
        End If

        Call DoEvents()
        Dim lQStatus As String
        Dim lStatus() As Byte   '狀態暫存
        Dim lLen As Integer     '接收長度

        Select Case pvInvPrintType
            Case "RP420", "DAYEH", "FE", "CF", "T70E2"
                '支援

            Case Else   '不支援
                lsPRN_STRING = _T("不支援此型別" & pvInvPrintType, "")
                WriteLog("CheckPrinterStatus:" & lsPRN_STRING)
                GoTo L2
        End Select

        ' The status request is passed to PortPut as a three-character string rather than a byte
        ' array.
        lQStatus = Chr(16) & Chr(4) & Chr(4)
        PortPut(liF, lQStatus)   '送出查狀態要求
        Call Pause(0.1)     '等待

        ReDim lStatus(3)    '初始化暫存器
        lLen = 0            '初始化讀取長度
        If Not PortRead(liF, lStatus, 3, lLen) Then
            lsPRN_STRING = _T("連接埠無法讀取:", "") & pvInvPrintPort
            WriteLog("CheckPrinterStatus:" & lsPRN_STRING)
            GoTo L2
        End If

        If lLen < 1 Then
            lsPRN_STRING = _T("連接埠無回應", "")
            WriteLog("CheckPrinterStatus:" & lsPRN_STRING)
            GoTo L2
        End If

        ' Both bits of a pair must be 1 to fail, so one set bit alone passes. The message appends
        ' the status byte in hex; for example, &H0C (bits 2 and 3) reports paper nearly out.
        If GetBit(lStatus(0), 2) = 1 And GetBit(lStatus(0), 3) = 1 Then
            lsPRN_STRING = _T("紙張即將用完", "") & Hex(lStatus(0))
            WriteLog("CheckPrinterStatus:" & lsPRN_STRING)
            GoTo L2
        End If
        If GetBit(lStatus(0), 5) = 1 And GetBit(lStatus(0), 6) = 1 Then
            lsPRN_STRING = _T("缺紙", "") & Hex(lStatus(0))
            WriteLog("CheckPrinterStatus:" & lsPRN_STRING)
            GoTo L2
        End If

        lOK = True
L2:
        On Error Resume Next

        PortClose(liF)
        Return lOK

L1:
        ErrorSave("CheckPrinterStatus", "")
        Resume Next
        Return lOK
    End Function
    ''' <summary>
    ''' Groups per-denomination coin counts in the same four units as the piC50, piC10, piC05 and
    ''' piC01 parameters of AcceptPay and CashDP.
    ''' </summary>
    Public Structure COIN_BOX
        Dim C50 As Integer
        Dim C10 As Integer
        Dim C05 As Integer
        Dim C01 As Integer
    End Structure

End Module
