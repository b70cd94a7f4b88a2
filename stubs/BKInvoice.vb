' Stand-in for the POS's invoice module (BKInvoice), which the kiosk calls when it does not print
' the e-invoice itself. PrintInv takes the check CheckNo from the database whose connection string
' fmList leaves in the registry (ID_KIT\ADOCntStr\AP7), gives it the next number of BK3\IP
' (NextInvNo, up to MaxInvNo), records it in INVOICE and prints it on BK3\IP\InvPrintPort (ESC/POS,
' Big5). ErrorMsg tells why when it returns False.

Public Class BKInvoice
    Public Property CheckNo As String = ""
    Public Property BNo As String = ""
    Public Property CardNo As String = ""
    Public Property VIPNo As String = ""
    ''' <summary>A message printed below the invoice (the change message).</summary>
    Public Property ProcMsg As String = ""
    Public Property ErrorMsg As String = ""

    Public Function PrintInv() As Boolean
        ErrorMsg = ""
        Dim fc As FitsAPI.FitsConnection = Nothing
        Try
            Dim lvCnt As String = GetSetting("ID_KIT", "ADOCntStr", "AP7")
            If lvCnt = "" Then
                ErrorMsg = "沒有資料庫連線設定"
                Return False
            End If
            fc = New FitsAPI.FitsConnection(lvCnt)
            If Not fc.IsOpen() Then
                ErrorMsg = "資料庫無法連線"
                Return False
            End If
            Dim rsChk As FitsAPI.FitsRS = fc.Query("SELECT * FROM OCHECK WHERE CheckNo = ?", CheckNo)
            If rsChk.EOF Then
                ErrorMsg = "查無帳單:" & CheckNo
                Return False
            End If

            Dim lvNo As String = GetSetting("BK3", "IP", "NextInvNo")
            Dim lvMax As String = GetSetting("BK3", "IP", "MaxInvNo")
            If Len(lvNo) <> 10 Then
                ErrorMsg = "沒有下一張發票號碼"
                Return False
            End If
            If Len(lvMax) = 10 And (Left(lvNo, 2) <> Left(lvMax, 2) Or Val(Mid(lvNo, 3)) > Val(Mid(lvMax, 3))) Then
                ErrorMsg = "發票號碼超出區間:" & lvNo & " > " & lvMax
                Return False
            End If

            Dim lvDate As String = rsChk("CheckDate")
            Dim lvAmt As Decimal = Val(rsChk("CheckAmt"))
            Dim lvRandom As String = Format(New Random().Next(0, 10000), "0000")
            Dim inv As New FitsAPI.FitsData("INVOICE", fc)
            inv("InvNo") = lvNo
            inv("CheckNo") = CheckNo
            inv("InvDate") = lvDate
            inv("InvMonth") = Format(CDate(lvDate), "yyyyMM")
            inv("StoreID") = rsChk("StoreID")
            inv("UserID") = GetSetting("SYS", "ID", "UserID")
            inv("POSID") = rsChk("POSID")
            inv("BNo") = BNo
            inv("SCharge") = Val(rsChk("Service"))
            inv("InvAmt") = lvAmt
            inv("InvType") = "2"
            inv("Remark") = If(CardNo <> "", "C/N:" & CardNo, If(rsChk("PayType") = "", "現收", "PayType:" & rsChk("PayType")))
            inv("OPDate") = rsChk("OPDate")
            If Not inv.AddNew(fc) Then
                ErrorMsg = "發票檔無法存入, 發票號碼: " & lvNo
                Return False
            End If

            ' The number is used: the next one follows on the track, or the range is spent.
            SaveSetting("BK3", "IP", "LastInvNo", lvNo)
            If lvNo = lvMax Then
                SaveSetting("BK3", "IP", "NextInvNo", "")
                SaveSetting("BK3", "IP", "POS", "InvOut")
            Else
                SaveSetting("BK3", "IP", "NextInvNo", Left(lvNo, 2) & Format(CLng(Mid(lvNo, 3)) + 1, "00000000"))
            End If

            Dim sb As New System.Text.StringBuilder
            sb.Append(ChrW(27)).Append("@").Append(ChrW(29)).Append("!").Append(ChrW(17))
            sb.Append("電子發票證明聯").Append(vbLf)
            sb.Append(Left(lvNo, 2)).Append("-").Append(Mid(lvNo, 3)).Append(vbLf).Append(ChrW(29)).Append("!").Append(ChrW(0))
            sb.Append(lvDate).Append(" 隨機碼:").Append(lvRandom).Append(vbLf)
            sb.Append("單號:").Append(CheckNo).Append(vbLf)
            If BNo <> "" Then sb.Append("買方:").Append(BNo).Append(vbLf)
            Dim rsItem As FitsAPI.FitsRS = fc.Query("SELECT * FROM ORDERI WHERE RefCheckNo = ? ORDER BY OrderPID, OrderTime, ListNo", CheckNo)
            Do Until rsItem.EOF
                sb.Append(rsItem("ItemName")).Append(" x").Append(Val(rsItem("Qty"))).Append("  ").Append(Val(rsItem("Amt"))).Append(vbLf)
                rsItem.MoveNext()
            Loop
            sb.Append("總計:").Append(lvAmt).Append(vbLf)
            If ProcMsg <> "" Then sb.Append(ProcMsg).Append(vbLf)
            sb.Append(ChrW(27)).Append("d").Append(ChrW(4)).Append(ChrW(29)).Append("V").Append(ChrW(1))

            Dim lvPort As String = GetSetting("BK3", "IP", "InvPrintPort")
            Dim lvPtr As IntPtr
            If Not FitsVBUtility.bmBase.PortOpen(lvPort, lvPtr, 9600, 0, 1000, 8) Then
                ErrorMsg = "發票機無法連線:" & lvPort & " (發票號碼 " & lvNo & " 已開立)"
                Return False
            End If
            Dim lvOK As Boolean = FitsVBUtility.bmBase.PortPut(lvPtr, System.Text.Encoding.GetEncoding(950).GetBytes(sb.ToString))
            FitsVBUtility.bmBase.PortClose(lvPtr)
            If Not lvOK Then ErrorMsg = "發票機寫入錯誤:" & lvPort
            Return lvOK
        Catch ex As Exception
            ErrorMsg = ex.Message
            Return False
        Finally
            If fc IsNot Nothing AndAlso fc.IsOpen() Then CType(fc, ADODB.Connection).Close()
        End Try
    End Function
End Class

