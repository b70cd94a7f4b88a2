''' <summary>
''' Receipt, refund slip and kitchen/order/pack tickets on the ESC/POS printers. The receipt and the
''' tickets read the saved OCHECK/ORDERI rows; every print sends Big5 text to the named port through PortOpen/PortPut.
''' An empty printer name prints nothing.
''' </summary>
Public Class frmTM88
    Inherits System.Windows.Forms.Form

    ' Columns of a line: 80mm paper holds 42 half-width characters, 58mm paper 32. A CJK
    ' character is two bytes in Big5 and takes two columns, so widths are counted in bytes.
    Private Const WIDTH_80 As Integer = 42
    Private Const WIDTH_58 As Integer = 32
    Private Shared ReadOnly mEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding(950)

    Friend Const ESC_INIT As String = ChrW(27) & "@"
    Friend Const ESC_BIG As String = ChrW(29) & "!" & ChrW(17)
    Friend Const ESC_NORMAL As String = ChrW(29) & "!" & ChrW(0)
    Friend Const ESC_CUT As String = ChrW(27) & "d" & ChrW(4) & ChrW(29) & "V" & ChrW(1)

    ''' <summary>
    ''' The customer's receipt of a saved check on the 80mm printer: items, totals and the change
    ''' message. A failure is added to psErrMsg.
    ''' </summary>
    Public Sub AVM_PrintCheck(ByVal psCheckNo As String, ByVal psChangeMsg As String, ByVal psPort As String, ByRef psErrMsg As String)
        PrintReceipt(psCheckNo, psChangeMsg, psPort, WIDTH_80, psErrMsg)
    End Sub

    ''' <summary>
    ''' The same receipt on the WP-K650, whose paper is 58mm wide.
    ''' </summary>
    Public Sub PrintCheck_K650(ByVal psCheckNo As String, ByVal psChangeMsg As String, ByVal psPort As String, ByRef psErrMsg As String)
        PrintReceipt(psCheckNo, psChangeMsg, psPort, WIDTH_58, psErrMsg)
    End Sub

    ''' <summary>
    ''' The receipt on a 58mm bill printer. psTail, when given, is printed below it.
    ''' </summary>
    Public Sub PrintCheck58mm(ByVal psPrinter As String, ByVal psCheckNo As String, ByVal psHead As String, ByVal psTail As String)
        Dim lvErr As String = ""
        PrintReceipt(psCheckNo, psTail, psPrinter, WIDTH_58, lvErr)
        If lvErr <> "" Then WriteLog("PrintCheck58mm:" & lvErr)
    End Sub

    ''' <summary>
    ''' Refund slip: the amount owed to the customer and the message that explains it.
    ''' </summary>
    Public Sub AVM_RefundNote(ByVal piAmt As Integer, ByVal psMsg As String, ByVal psPort As String)
        Dim sb As New System.Text.StringBuilder
        sb.Append(ESC_BIG).Append("退款憑單").Append(vbLf).Append(ESC_NORMAL)
        sb.Append("日期: ").Append(Format(Now, "yyyy/MM/dd HH:mm:ss")).Append(vbLf)
        sb.Append(New String("-"c, WIDTH_80)).Append(vbLf)
        sb.Append(ESC_BIG).Append("退款金額: ").Append(piAmt).Append(vbLf).Append(ESC_NORMAL)
        sb.Append(Replace(Replace(psMsg, vbCrLf, vbLf), vbCr, vbLf)).Append(vbLf)
        Dim lvErr As String = ""
        If PortPrint(psPort, sb.ToString, lvErr) = False Then WriteLog("AVM_RefundNote:" & lvErr)
    End Sub

    ''' <summary>
    ''' Order slip of one batch (psOrderTime) of an order, with prices. The callers pass "" and
    ''' Nothing for the 4th and 6th arguments.
    ''' </summary>
    Public Sub PrintOrderS1(ByVal psOrderPID As String, ByVal psOrderTime As String, ByVal psPrinter As String, ByVal psTitle As String, ByVal psOPDate As String, ByVal poUnused As Object)
        If psTitle = "" Then psTitle = "點餐單"
        PrintTicket(psTitle, psOrderPID, psOrderTime, psOPDate, psPrinter, True)
    End Sub

    ''' <summary>
    ''' Kitchen list of one batch for the kitchen (OK) or the bar (OB) printer, without prices.
    ''' </summary>
    Public Sub Print_KList(ByVal psOrderPID As String, ByVal psOrderTime As String, ByVal psPrinter As String, ByVal pbOB As Boolean, ByVal psOPDate As String, ByVal poUnused As Object)
        PrintTicket(If(pbOB, "吧台單", "廚房單"), psOrderPID, psOrderTime, psOPDate, psPrinter, False)
    End Sub

    ''' <summary>
    ''' Pack ticket: the batch psOrderTime, or the whole order when it is "".
    ''' </summary>
    Public Sub PrintPack(ByVal psOrderPID As String, ByVal psOrderTime As String, ByVal psPrinter As String)
        PrintTicket("包裝單", psOrderPID, psOrderTime, gOPDate, psPrinter, False)
    End Sub

    Private Sub PrintReceipt(ByVal psCheckNo As String, ByVal psChangeMsg As String, ByVal psPort As String, ByVal piWidth As Integer, ByRef psErrMsg As String)
        On Error GoTo ErrorHandler
        Dim lvErr As String = ""
        If psPort = "" Then Exit Sub

        Dim rs As FitsRS = goFC.Query("SELECT * FROM OCHECK WHERE CheckNo = ?", psCheckNo)
        If rs.EOF Then
            lvErr = "查無帳單:" & psCheckNo
            GoTo ExitProc
        End If
        Dim oCheck As New OCHECK(rs)
        Dim sb As New System.Text.StringBuilder
        sb.Append(ESC_BIG).Append("交易明細").Append(vbLf).Append(ESC_NORMAL)
        sb.Append("單號: ").Append(oCheck.CheckNo).Append(vbLf)
        sb.Append("日期: ").Append(oCheck.GetCheckDate()).Append(" ").Append(oCheck.BillTime).Append(vbLf)
        sb.Append(New String("-"c, piWidth)).Append(vbLf)

        rs = goFC.Query("SELECT * FROM ORDERI WHERE RefCheckNo = ? ORDER BY OrderPID, OrderTime, ListNo", psCheckNo)
        Do Until rs.EOF
            Dim oItem As New ORDERI(rs)
            Dim lvName As String = oItem.ItemName
            If oItem.PriceCap <> "" Then lvName = lvName & "(" & oItem.PriceCap & ")"
            sb.Append(LineLR(lvName & " x" & CStr(oItem.Qty), CStr(oItem.Amt), piWidth)).Append(vbLf)
            If oItem.Remark <> "" Then sb.Append("  ").Append(oItem.Remark).Append(vbLf)
            rs.MoveNext()
        Loop

        sb.Append(New String("-"c, piWidth)).Append(vbLf)
        sb.Append(LineLR("小計", CStr(oCheck.OrderAmt), piWidth)).Append(vbLf)
        If oCheck.Discount <> 0 Then sb.Append(LineLR("折扣", CStr(-oCheck.Discount), piWidth)).Append(vbLf)
        sb.Append(ESC_BIG).Append("合計 ").Append(CStr(oCheck.CheckAmt)).Append(vbLf).Append(ESC_NORMAL)
        If psChangeMsg <> "" Then sb.Append(psChangeMsg).Append(vbLf)

        PortPrint(psPort, sb.ToString, lvErr)

ExitProc:
        On Error Resume Next
        If lvErr <> "" Then
            WriteLog("PrintReceipt:" & lvErr)
            psErrMsg = If(psErrMsg = "", lvErr, psErrMsg & vbCrLf & lvErr)
        End If
        Exit Sub
ErrorHandler:
        lvErr = "收據列印錯誤:" & Err.Description
        Resume ExitProc
    End Sub

    Private Sub PrintTicket(ByVal psTitle As String, ByVal psOrderPID As String, ByVal psOrderTime As String, ByVal psOPDate As String, ByVal psPrinter As String, ByVal pbAmt As Boolean)
        On Error GoTo ErrorHandler
        Dim lvErr As String = ""
        If psPrinter = "" Then Exit Sub

        Dim rs As FitsRS
        Dim lvSQL As String = "SELECT * FROM ORDERI WHERE OrderPID = ? AND OrderDate = ?"
        If psOrderTime = "" Then
            rs = goFC.Query(lvSQL & " ORDER BY OrderTime, ListNo", psOrderPID, psOPDate)
        Else
            rs = goFC.Query(lvSQL & " AND OrderTime = ? ORDER BY ListNo", psOrderPID, psOPDate, psOrderTime)
        End If
        If rs.EOF Then Exit Sub

        Dim sb As New System.Text.StringBuilder
        Dim lvTotal As Decimal = 0
        Dim oItem As New ORDERI(rs)
        sb.Append(ESC_BIG).Append(psTitle).Append(vbLf)
        sb.Append(oItem.TblName).Append(" #").Append(oItem.TblSeq).Append(vbLf).Append(ESC_NORMAL)
        sb.Append("單號: ").Append(psOrderPID).Append("  ").Append(oItem.OrderTime).Append(vbLf)
        sb.Append(New String("-"c, WIDTH_80)).Append(vbLf)
        Do Until rs.EOF
            oItem = New ORDERI(rs)
            Dim lvName As String = oItem.ItemName
            If oItem.PriceCap <> "" Then lvName = lvName & "(" & oItem.PriceCap & ")"
            If oItem.ServType <> "" Then lvName = lvName & "[" & oItem.ServType & "]"
            If pbAmt Then
                sb.Append(LineLR(lvName & " x" & CStr(oItem.Qty), CStr(oItem.Amt), WIDTH_80)).Append(vbLf)
                lvTotal = lvTotal + oItem.Amt
            Else
                sb.Append(ESC_BIG).Append(lvName).Append(" x").Append(CStr(oItem.Qty)).Append(vbLf).Append(ESC_NORMAL)
            End If
            If oItem.Remark <> "" Then sb.Append("  ").Append(oItem.Remark).Append(vbLf)
            rs.MoveNext()
        Loop
        If pbAmt Then sb.Append(New String("-"c, WIDTH_80)).Append(vbLf).Append(LineLR("合計", CStr(lvTotal), WIDTH_80)).Append(vbLf)

        PortPrint(psPrinter, sb.ToString, lvErr)

ExitProc:
        On Error Resume Next
        If lvErr <> "" Then WriteLog(psTitle & ":" & lvErr)
        Exit Sub
ErrorHandler:
        lvErr = Err.Description
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Text left and right on one line of piWidth columns.
    ''' </summary>
    Friend Shared Function LineLR(ByVal psLeft As String, ByVal psRight As String, ByVal piWidth As Integer) As String
        Dim lvGap As Integer = piWidth - mEnc.GetByteCount(psLeft) - mEnc.GetByteCount(psRight)
        If lvGap < 1 Then lvGap = 1
        Return psLeft & Space(lvGap) & psRight
    End Function

    ''' <summary>
    ''' Sends one print job (initialise, text, feed and cut) to the port in Big5. Returns False
    ''' with the reason in psErr when the port can't be opened or written; an empty port name
    ''' prints nothing.
    ''' </summary>
    Friend Shared Function PortPrint(ByVal psPort As String, ByVal psText As String, ByRef psErr As String) As Boolean
        Dim lvPort As IntPtr
        If psPort = "" Then Return False
        If Not PortOpen(psPort, lvPort, 9600, 0, 1000, 8) Then
            psErr = "無法連接印表機:" & psPort
            Return False
        End If
        Dim lvOK As Boolean = PortPut(lvPort, mEnc.GetBytes(ESC_INIT & psText & ESC_CUT))
        PortClose(lvPort)
        If Not lvOK Then psErr = "印表機寫入錯誤:" & psPort
        Return lvOK
    End Function
End Class
