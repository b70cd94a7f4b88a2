''' <summary>
''' The e-invoice printer: setInvPrinter and fmList.ProcInvoice fill the properties, and the Print
''' methods send the invoice proof or the transaction detail to InvPrintPort as ESC/POS text.
''' Item lines are "name:qty:price:flag:amount", as saveInvE builds them.
''' </summary>
Public Class InvPrinter
    ' E-invoice paper is 57mm wide: 32 half-width columns.
    Private Const WIDTH As Integer = 32

    Public Property InvPrintType As String = ""
    Public Property InvPrintPort As String = ""
    Public Property Head0 As String = ""
    Public Property Head1 As String = ""
    Public Property Head2 As String = ""
    Public Property Head3 As String = ""
    Public Property InvType As String = ""
    Public Property piInvHeadSKip As Integer
    Public Property piInvTailJump As Integer
    Public Property InvNO As String = ""
    Public Property InvDate As String = ""
    Public Property StoreID As String = ""
    Public Property POSID As String = ""
    Public Property UserID As String = ""
    Public Property BNo As String = ""
    Public Property CheckNo As String = ""
    Public Property RandomCode As String = ""
    Public Property PayType As String = ""
    Public Property CarrierType As String = ""
    Public Property CarrierCode As String = ""
    Public Property LoveCode As String = ""
    Public Property Remark As String = ""
    Public Property BottomLine1 As String = ""
    Public Property BottomLine2 As String = ""
    Public Property InvE_UCardLine_1 As String = ""
    Public Property InvE_UCardLine_2 As String = ""
    Public Property InvE_UCardLine_3 As String = ""
    Public Property InvE_UCardLine_4 As String = ""
    Public Property InvE_UCardLine_5 As String = ""
    Public Property SCharge As Decimal
    Public Property InvAmt As Decimal
    Public Property InvPreTaxAmt As Decimal
    Public Property NTAmt As Decimal
    Public Property TblName As String = ""
    Public Property Discount As Decimal
    Public Property TaxAdd As Decimal
    Public Property OrderAmt As Decimal
    Public Property Cash As Decimal
    Public Property Change As Decimal
    Public Property VIPInfo As String = ""
    Public Property HGONo As String = ""
    ''' <summary>Pages of a paper invoice; ProcInvoice adds a number for each page past the first.</summary>
    Public Property PageCount As Integer

    ''' <summary>
    ''' The invoice proof on the T70E2.
    ''' </summary>
    Public Function PrintInv_T70E2(ByVal plsItems As List(Of String), ByVal pbReprint As Boolean) As Boolean
        Return PrintProof(plsItems)
    End Function

    ''' <summary>
    ''' The invoice proof on the WP-K650 (the same 57mm layout).
    ''' </summary>
    Public Function PrintInv_WPK650(ByVal plsItems As List(Of String), ByVal pbReprint As Boolean) As Boolean
        Return PrintProof(plsItems)
    End Function

    ''' <summary>
    ''' An invoice kept in a carrier or donated is not printed as a proof: this prints the
    ''' transaction detail with the carrier or love code instead.
    ''' </summary>
    Public Function PrintInvCarrier(ByVal plsItems As List(Of String)) As Boolean
        Dim sb As New System.Text.StringBuilder
        sb.Append(frmTM88.ESC_BIG).Append("電子發票").Append(vbLf).Append(frmTM88.ESC_NORMAL)
        AppendInvLines(sb)
        If CarrierCode <> "" Then sb.Append("載具:").Append(CarrierType).Append(" ").Append(CarrierCode).Append(vbLf)
        If LoveCode <> "" Then sb.Append("捐贈碼:").Append(LoveCode).Append(vbLf)
        AppendItems(sb, plsItems)
        Return Send(sb)
    End Function

    ''' <summary>
    ''' The transaction detail below the proof. With psCardLine "Y" the card line (Remark) is
    ''' printed too.
    ''' </summary>
    Public Function PrintInvEList2(ByVal plsItems As List(Of String), ByVal psCardLine As String) As Boolean
        Dim sb As New System.Text.StringBuilder
        sb.Append(frmTM88.ESC_BIG).Append("交易明細").Append(vbLf).Append(frmTM88.ESC_NORMAL)
        AppendInvLines(sb)
        AppendItems(sb, plsItems)
        If psCardLine = "Y" And Remark <> "" Then sb.Append(Remark).Append(vbLf)
        For Each lvLine As String In New String() {BottomLine1, BottomLine2, InvE_UCardLine_1, InvE_UCardLine_2, InvE_UCardLine_3, InvE_UCardLine_4, InvE_UCardLine_5}
            If lvLine <> "" Then sb.Append(lvLine).Append(vbLf)
        Next
        Return Send(sb)
    End Function

    Private Function PrintProof(ByVal plsItems As List(Of String)) As Boolean
        On Error GoTo ErrorHandler
        Dim sb As New System.Text.StringBuilder
        Dim lvDate As Date = CVDate(InvDate)
        ' The period is the pair of months in the ROC calendar, e.g. 115年11-12月; the barcode
        ' holds the period's even month, the number and the random code.
        Dim lvMon As Integer = lvDate.Month + lvDate.Month Mod 2
        Dim lvPeriod As String = Format(lvDate.Year - 1911, "000") & Format(lvMon, "00")

        If piInvHeadSKip > 0 Then sb.Append(ChrW(27)).Append("d").Append(ChrW(piInvHeadSKip))
        For Each lvHead As String In New String() {Head0, Head1, Head2, Head3}
            If lvHead <> "" Then sb.Append(lvHead).Append(vbLf)
        Next
        sb.Append(frmTM88.ESC_BIG).Append("電子發票證明聯").Append(vbLf)
        sb.Append(lvDate.Year - 1911).Append("年").Append(Format(lvMon - 1, "00")).Append("-").Append(Format(lvMon, "00")).Append("月").Append(vbLf)
        sb.Append(LeftFS(InvNO, 2)).Append("-").Append(Mid(InvNO, 3)).Append(vbLf).Append(frmTM88.ESC_NORMAL)
        sb.Append(Format(lvDate, "yyyy-MM-dd")).Append(" ").Append(Format(Now, "HH:mm:ss")).Append(vbLf)
        sb.Append(frmTM88.LineLR("隨機碼:" & RandomCode, "總計:" & CStr(InvAmt), WIDTH)).Append(vbLf)
        sb.Append("賣方:").Append(StoreID)
        If BNo <> "" Then sb.Append(" 買方:").Append(BNo)
        sb.Append(vbLf)
        Dim lvCode As String = lvPeriod & InvNO & RandomCode
        sb.Append(ChrW(29)).Append("k").Append(ChrW(69)).Append(ChrW(lvCode.Length)).Append(lvCode).Append(vbLf)
        ' A buyer's tax ID asks for the items and the tax on the proof.
        If BNo <> "" Then
            AppendItems(sb, plsItems)
            sb.Append(frmTM88.LineLR("銷售額:", CStr(InvPreTaxAmt), WIDTH)).Append(vbLf)
            sb.Append(frmTM88.LineLR("稅額:", CStr(InvAmt - InvPreTaxAmt - NTAmt), WIDTH)).Append(vbLf)
        End If
        If BottomLine1 <> "" Then sb.Append(BottomLine1).Append(vbLf)
        If BottomLine2 <> "" Then sb.Append(BottomLine2).Append(vbLf)
        If piInvTailJump > 0 Then sb.Append(ChrW(27)).Append("d").Append(ChrW(piInvTailJump))
        Return Send(sb)
ErrorHandler:
        ErrorSave("PrintProof", "")
        Return False
    End Function

    Private Sub AppendInvLines(ByVal sb As System.Text.StringBuilder)
        sb.Append("發票號碼:").Append(InvNO).Append(vbLf)
        sb.Append("日期:").Append(InvDate).Append(" 隨機碼:").Append(RandomCode).Append(vbLf)
        If CheckNo <> "" Then sb.Append("單號:").Append(CheckNo).Append(vbLf)
        If BNo <> "" Then sb.Append("買方:").Append(BNo).Append(vbLf)
    End Sub

    Private Sub AppendItems(ByVal sb As System.Text.StringBuilder, ByVal plsItems As List(Of String))
        sb.Append(New String("-"c, WIDTH)).Append(vbLf)
        For Each lvItem As String In plsItems
            Dim f() As String = Split(lvItem, ":")
            If UBound(f) < 4 Then Continue For
            sb.Append(f(0)).Append(vbLf)
            sb.Append(frmTM88.LineLR("  " & f(1) & " x " & f(2), f(4) & If(f(3) = "NT", "NT", ""), WIDTH)).Append(vbLf)
        Next
        sb.Append(New String("-"c, WIDTH)).Append(vbLf)
        sb.Append(frmTM88.LineLR("總計:", CStr(InvAmt), WIDTH)).Append(vbLf)
    End Sub

    Private Function Send(ByVal sb As System.Text.StringBuilder) As Boolean
        Dim lvErr As String = ""
        If frmTM88.PortPrint(InvPrintPort, sb.ToString, lvErr) Then Return True
        WriteLog("InvPrinter:" & lvErr)
        Return False
    End Function
End Class
