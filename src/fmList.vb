''' <summary>
''' Runs a self-service ordering and checkout screen. Menu picks and imported MPO orders become rows
''' of the fgTmp grid, and CalcTotal sums their Amt column into lblSubTotal.Tag, the figure every
''' later step charges. When the customer pays, cmdPayCheck_Click collects payment and invoice
''' details from fmPayMent into the ms fields. SaveOrderCheck then writes the order lines in one
''' transaction, adds the check, issues the invoice through ProcInvoice or a BKInvoice object, and
''' prints the bill and kitchen slips. initForm runs from the constructor, lays out the grid and
''' calls initInvSetting, whose printer and number-range checks set gbPrintInv and so decide whether
''' any invoice is issued.
''' </summary>
Public Class fmList
    ''' <summary>
    ''' Invoice printer object, created in initInvSetting only when AP7 mode is on and the printer
    ''' type is accepted. ProcInvoice fills its fields and calls its print methods, and ProcInvoice
    ''' is only called in AP7 mode.
    ''' </summary>
    Dim moInvPrn As InvPrinter
    ''' <summary>
    ''' True when the AP7 setting is Y and the printer type is accepted. SaveOrderCheck then issues
    ''' invoices through ProcInvoice; when False it uses the BKInvoice component instead.
    ''' </summary>
    Dim mbInvE_AP7 As Boolean
    ''' <summary>
    ''' Set to N when ChangeNextInvNo reports failure after an invoice number range has run out.
    ''' </summary>
    Dim mvPrintInvoice As String
    ''' <summary>
    ''' E-invoice data folder from the InvE_Dir setting. initInvSetting refuses invoicing when it is
    ''' empty or missing, and ProcInvoice writes the invLast backup file and the
    ''' ADD\&lt;InvNo&gt;.txt record under it.
    ''' </summary>
    Dim mvInvE_Dir As String
    ''' <summary>
    ''' Pay type that other code can set. A value of 2, like msPayType 2, makes SaveOrderCheck book
    ''' the order amount under PayAmt2 with zero cash. ClearWorkData empties it.
    ''' </summary>
    Public PAY_TYPE As String = ""
    ''' <summary>
    ''' Pay type returned by fmPayMent.ShowPay, cleared before each payment.
    ''' </summary>
    Dim msPayType As String = ""
    ''' <summary>
    ''' This field and the ms fields below it are cleared in cmdPayCheck_Click and filled by
    ''' fmPayMent.ShowPay. SaveOrderCheck and ProcInvoice read them for the change message, buyer
    ''' number, card number, carrier and donation code, so values never carry over from an earlier
    ''' sale.
    ''' </summary>
    Dim msChangeMsg As String = ""
    Dim msLogRNo As String = ""
    Dim msInvBNo As String = ""
    Dim msEDC_CardNo As String = ""
    Dim msCarrierType As String = ""
    Dim msCarrierCode As String = ""
    Dim msLoveCode As String = ""
    ''' <summary>
    ''' Set only after the payment dialog is accepted. ShowCheck clears it before showing the form
    ''' and returns it once the dialog ends.
    ''' </summary>
    Dim mbPayOK As Boolean

    ''' <summary>
    ''' Cash counters for the current sale. SaveOrderCheck copies ACCEPT_BILL to PrePayAmt,
    ''' ACCEPT_COIN to DOAmt, PAY_BILL to RoomAmt and PAY_COIN to MiscAmt on the check;
    ''' ClearWorkData sets them all to 0.
    ''' </summary>
    Public ACCEPT_BILL As Integer
    Public ACCEPT_COIN As Integer        '零錢
    ''' <summary>
    ''' Stored on the order header by SaveNewOrder and emptied by ClearWorkData.
    ''' </summary>
    Public ORDERH_REMARK As String
    Public PAY_BILL As Integer
    Public PAY_COIN As Integer
    ''' <summary>
    ''' Coin counts by denomination. IN_01, IN_05, IN_10 and IN_50 go to the order header's
    ''' CustCount01 to 04, while OUT_01, OUT_05, OUT_10 and OUT_50 go to the check's CustCount01 to
    ''' 04.
    ''' </summary>
    Public IN_50 As Integer
    Public IN_10 As Integer
    Public IN_05 As Integer
    Public IN_01 As Integer
    Public OUT_50 As Integer
    Public OUT_10 As Integer
    Public OUT_05 As Integer
    Public OUT_01 As Integer
    ''' <summary>
    ''' Check discount that SaveOrderCheck subtracts from OrderAmt. AddAutoDiscount sets it;
    ''' ClearWorkData does not reset it.
    ''' </summary>
    Public CHK_DISCOUNT As Integer

    ''' <summary>
    ''' Offset from the AVM_NoBase ini entry, added to each check sequence when positive. For
    ''' example, a base of 5000 and sequence 7 put 5007 into the check number.
    ''' </summary>
    Dim miCheckNoBase As Integer
    ''' <summary>
    ''' Percentage from the AVM_Discount parameter. A value of 0 makes AddAutoDiscount use 95.
    ''' </summary>
    Dim miAVM_Discount As Integer

    ''' <summary>
    ''' Column indexes of fgTmp, 0 to 23. AddFgTmp builds each row as a tab-separated string in
    ''' exactly this order, and initForm sets the grid to 24 columns. Adding or moving a column
    ''' means changing the constants, the string in AddFgTmp and the column count together.
    ''' </summary>
    Public Const FGTMP_ListNo As Integer = 0
    Public Const FGTMP_ItemName As Integer = 1
    Public Const FGTMP_PriceCap As Integer = 2
    Public Const FGTMP_Qty As Integer = 3
    Public Const FGTMP_Amt As Integer = 4
    Public Const FGTMP_Price As Integer = 5
    Public Const FGTMP_PriceType As Integer = 6
    Public Const FGTMP_ItemType As Integer = 7
    Public Const FGTMP_TypeNo As Integer = 8
    Public Const FGTMP_KPType As Integer = 9
    Public Const FGTMP_ItemNote As Integer = 10
    Public Const FGTMP_DelMark As Integer = 11
    Public Const FGTMP_MenuRemark As Integer = 12
    Public Const FGTMP_AvailQty As Integer = 13
    Public Const Fgtmp_ItemCode As Integer = 14
    Public Const Fgtmp_CtrlFlag As Integer = 15
    Public Const FGTMP_Price1 As Integer = 16
    Public Const FGTMP_Price2 As Integer = 17
    Public Const FGTMP_Price3 As Integer = 18
    Public Const FGTMP_Price1Cap As Integer = 19
    Public Const FGTMP_Price2Cap As Integer = 20
    Public Const FGTMP_Price3Cap As Integer = 21
    Public Const FGTMP_ServType As Integer = 22
    Public Const FGTMP_RNo As Integer = 23

    ''' <summary>
    ''' One menu line as handed to AddFgTmp; its fields mirror the FGTMP columns. A Price1 to Price3
    ''' of 0.01 marks that price level as not offered. An RNo above 0 keeps the line's own ListNo,
    ''' greys the row and makes SaveNewOrder skip it.
    ''' </summary>
    Public Structure OrderItem
        Public ListNo As Integer
        Public ItemName As String
        Public PriceCap As String
        Public Qty As Decimal
        Public Amt As Decimal
        Public Price As Decimal
        Public PriceType As String
        Public ItemType As String
        Public TypeNo As Integer
        Public KPType As String
        Public ItemNote As String
        Public DelMark As String
        Public Remark As String
        Public AvailQty As Integer
        Public ItemCode As String
        Public CtrlFlag As String
        Public ServType As String
        Public Price1 As Decimal
        Public Price2 As Decimal
        Public Price3 As Decimal
        Public Price1Cap As String
        Public Price2Cap As String
        Public Price3Cap As String
        Public RNo As Long
        Public RowData As String
    End Structure

    ''' <summary>
    ''' Issues the invoice for a saved check. It reserves the number in NextInvNo and works out the
    ''' amount: the check amount, less parts paid by exempt pay types, plus IA lines. It then
    ''' inserts an INVOICE row and fills moInvPrn. After that it either writes, prints and advances
    ''' an e-invoice, or for paper invoices adds one row per extra page. Each failure exits with the
    ''' function value still False after a message or log entry.
    ''' </summary>
    Private Function ProcInvoice(ByVal puOCheck As OCHECK, ByVal pvChangeMsg As String, _
                                     ByVal pvCustBNo As String, ByVal pvCardNo As String, _
                                     Optional ByVal pvCardType As String = "", _
                                     Optional ByVal pvTotalDscp As String = "", _
                                     Optional ByVal pvBuyer As String = "", _
                                     Optional ByVal pvHGONo As String = "") As Boolean
        On Error GoTo ErrorHandler

        Dim lvPayMsg As String
        Dim lvPayType As String
        Dim lvBottomLine1 As String
        Dim lvBottomLine2 As String
        Dim lvInvDate As Object
        Dim lvLastInvNo As String
        Dim lvDscp As String
        Dim lvVNoInvAmt As Decimal
        Dim lvTaxAmt As Decimal     '本次要計算的稅金
        Dim lvPreTaxInvAmt As Decimal '本發票金額的前稅金額
        Dim lvNoInvPayType As String
        Dim lvQty As Integer
        Dim lvNextQty As Long
        Dim lvCDC_Date As Date
        Dim lvItems As List(Of String)
        Dim beContinue1 As Boolean
        Dim beContinue2 As Boolean
        Dim oFitsRS As FitsRS
        Dim lvMsg As String
        Dim lvDebug As String = ""
        ProcInvoice = False
        Dim lvInvNo As String
        Dim lvMaxInvNo As String
        Dim uINVOICE As New INVOICE
        Dim lvSumAmtI As Decimal      'IA
        Dim lvSumAmtINS As Decimal     'IN 不含消費券 不含服務費的消費項目
        Dim lvSumAmt As Decimal
        Dim lvFirstNextNo As String = ""
        beContinue1 = False : beContinue2 = False

        vSQL = ""
        Dim lvInvoiceNo As String
        Dim lvInvData As String
        Dim lvInvE_PrintBuyer As String
        Dim lvRNo As Long
        Dim lvRows As Integer
        Dim lvInvNo_Loop As String
        Dim lvOrderSQL As String
        Dim i As Integer
        Dim lvInvSCharge As Object
        Dim lvSumSCharge As Decimal
        Dim lvSalesType As String
        Dim lvPrintDetail As String

        ' An empty NextInvNo means the e-invoice range is used up, or no paper number was set.
        ' Either way nothing is written.
        lvFirstNextNo = GetSetting("BK3", "IP", "NextInvNo")
        If lvFirstNextNo = "" Then
            If gvInvE = "Y" Then
                lvMsg = "發票號碼已用完, 需取下一批號碼使用!!"
                frmMsg.ShowMsg(lvMsg, "", False)
            Else
                lvMsg = "沒有設定下一張發票號碼!!"
                frmMsg.ShowMsg(lvMsg, "", False)
            End If
            Exit Function
        End If

        lvDebug = "gvInvE=" & gvInvE
        If gvInvE = "Y" Then
            ' An e-invoice number must not already exist. CheckNextNoDup also returns the earlier
            ' issue date through lvInvDate for the message.
            If CheckNextNoDup(lvFirstNextNo, lvInvDate) = True Then
                lvMsg = "下一張發票號碼重覆!! 無法開立發票!!"
                lvMsg = lvMsg & vbCrLf & "號碼:" & lvFirstNextNo & ", 開立日期:" & lvInvDate
                frmMsg.ShowMsg(lvMsg, "", False)
                WriteLog("ChecknextNoDup:" & lvFirstNextNo)
                Exit Function
            End If
        End If
        ' The business date gOPDate supplies InvDate and the YYYYMM InvMonth.
        lvCDC_Date = CVDate(gOPDate)
        lvDebug = "dOPDate=" & lvCDC_Date

        '依發票類型取值
        Select Case moInvPrn.InvType
            ' Type 3 treats the check amount as tax-inclusive: pre-tax = round(CheckAmt / 1.05)
            ' and tax is the remainder, e.g. 105 gives 100 and 5, 210 gives 200 and 10. Every
            ' other type takes the tax already on the check and no service charge.
            Case "3"
                lvPreTaxInvAmt = Math.Round(puOCheck.CheckAmt / 1.05, 0)
                lvTaxAmt = puOCheck.CheckAmt - lvPreTaxInvAmt
                lvInvSCharge = puOCheck.Service
            Case Else
                lvInvSCharge = 0
                lvTaxAmt = puOCheck.Tax
        End Select

        'No invoice when all pay by LINE/PX/PAYCO/EASYCARD
        lvNoInvPayType = ""
        ' NoInvPayType lists pay-type codes whose amounts stay off the invoice. A failed lookup
        ' means none are exempt.
        If GetParamValue("NoInvPayType", lvNoInvPayType, Nothing) = False Then lvNoInvPayType = ""

        lvVNoInvAmt = 0
        If lvNoInvPayType <> "" Then
            ' If the check's single pay type appears in the list, the whole check amount is
            ' exempt. Otherwise each positive PayAmt1 to 4 whose digit appears is added. For
            ' example, list "2" with PayAmt1 200 and PayAmt2 300 exempts 300.
            If puOCheck.PayType <> "" And InStr(1, lvNoInvPayType, puOCheck.PayType) > 0 Then
                lvVNoInvAmt = puOCheck.CheckAmt
            Else
                If puOCheck.PayAmt1 > 0 Then
                    If InStr(1, lvNoInvPayType, "1") > 0 Then lvVNoInvAmt = lvVNoInvAmt + puOCheck.PayAmt1
                End If
                If puOCheck.PayAmt2 > 0 Then
                    If InStr(1, lvNoInvPayType, "2") > 0 Then lvVNoInvAmt = lvVNoInvAmt + puOCheck.PayAmt2
                End If
                If puOCheck.PayAmt3 > 0 Then
                    If InStr(1, lvNoInvPayType, "3") > 0 Then lvVNoInvAmt = lvVNoInvAmt + puOCheck.PayAmt3
                End If
                If puOCheck.PayAmt4 > 0 Then
                    If InStr(1, lvNoInvPayType, "4") > 0 Then lvVNoInvAmt = lvVNoInvAmt + puOCheck.PayAmt4
                End If
            End If
        End If
        lvDebug = "vNoInvAmt=" & lvVNoInvAmt
        lvMsg = "AP03.ProcInvoice:" & lvFirstNextNo
        WriteLog(lvMsg)

        ' The invoice row takes the reserved number, check number and business date; UserID gets
        ' an N: prefix so these rows can be told apart.
        uINVOICE.InvNo = lvFirstNextNo
        uINVOICE.CheckNo = puOCheck.CheckNo
        uINVOICE.InvDate = gOPDate
        uINVOICE.InvMonth = FormatFS(lvCDC_Date, "YYYYMM")
        uINVOICE.StoreID = gStoreID
        uINVOICE.UserID = "N:" & gUserID
        uINVOICE.POSID = gPOSID
        uINVOICE.BNo = msInvBNo

        ' The service charge is always copied. The invoice amount then starts as the check amount
        ' less the exempt part.
        uINVOICE.SCharge = puOCheck.Service
        '發票金額
        uINVOICE.InvAmt = puOCheck.CheckAmt - lvVNoInvAmt
        uINVOICE.InvType = moInvPrn.InvType

        lvSumAmtI = 0 : lvSumAmtINS = 0

        ' Sums the IA lines of this check that are not yet closed (OPDate NULL). The sum is
        ' negated before it is added, so a sum of -100 raises the invoice amount by 100.
        vSQL = "SELECT Sum(Amt) as SumAmt "
        vSQL = vSQL & " From ORDERI"
        vSQL = vSQL & " WHERE RefCheckNo =  " & QuotStr(uINVOICE.CheckNo, False)
        vSQL = vSQL & "   AND OPDate is NULL "
        vSQL = vSQL & "   AND ( ItemType = 'IA' ) "
        oFitsRS = goFC.Execute(vSQL, 0)
        If ValFS(oFitsRS.Item("SumAmt") & "") <> 0 Then
            lvSumAmtI = ValFS(oFitsRS.Item("SumAmt") & "") * -1

            uINVOICE.InvAmt = uINVOICE.InvAmt + lvSumAmtI

            ' The same sum without lines whose name contains the voucher text. Total IA less this
            ' figure is the voucher part later shown on the bottom line.
            vSQL = "SELECT Sum(Amt) as SumAmt "
            vSQL = vSQL & " From ORDERI"
            vSQL = vSQL & " WHERE RefCheckNo =  " & QuotStr(uINVOICE.CheckNo, False)
            vSQL = vSQL & "   AND OPDate is NULL "
            vSQL = vSQL & "   AND ( ItemType = 'IA' ) "
            vSQL = vSQL & "   AND itemname not like '%消費券%' "
            oFitsRS = goFC.Execute(vSQL, 0)
            If ValFS(oFitsRS.Item("SumAmt") & "") <> 0 Then
                lvSumAmtINS = ValFS(oFitsRS.Item("SumAmt") & "") * -1
            Else
                lvSumAmtINS = 0
            End If
            ' With chkIA_AdjustTax set, the tax comes off the invoice amount when the non-voucher
            ' IA total covers it. For example, INS 60 with tax 50 removes 50, while INS 40 leaves
            ' the amount unchanged.
            If GetSetting("BK3", "IP", "chkIA_AdjustTax", "") = "Y" Then
                If lvSumAmtINS >= ValFS(lvTaxAmt) Then
                    uINVOICE.InvAmt = uINVOICE.InvAmt - ValFS(lvTaxAmt)
                End If
            End If
        Else
            lvSumAmtI = 0
            uINVOICE.InvAmt = uINVOICE.InvAmt
        End If
        ' A negative amount is logged with its value and printed as 0.
        If uINVOICE.InvAmt < 0 Then
            lvMsg = "強制修改發票金額為0:" & uINVOICE.InvAmt
            WriteLog(lvMsg)
            uINVOICE.InvAmt = 0
        End If

        ' Chooses remark and description by pay type. Empty means cash, X means mixed payment, and
        ' any other code takes its text from the PayType code table, counting as mixed when cash
        ' was also paid. lvPayType Y selects the itemised bottom line below.
        Select Case puOCheck.PayType
            Case ""
                uINVOICE.Remark = "現收"
                lvDscp = "現金"
            Case "X"
                uINVOICE.Remark = "複式付款"
                lvPayType = "Y"
            Case Else
                goFC.GetCodeDscp("PayType", puOCheck.PayType, lvDscp)
                If ValFS(puOCheck.CashAmt) > 0 Then
                    uINVOICE.Remark = "複式付款"
                    lvPayType = "Y"
                Else
                    uINVOICE.Remark = lvDscp
                End If
        End Select

        uINVOICE.CardType = pvCardType
        ' A card number replaces the remark with C/N: plus the number. The card type is derived
        ' from the number when the caller passed none.
        If pvCardNo <> "" Then
            uINVOICE.Remark = "C/N:" & pvCardNo
            If pvCardType = "" Then
                uINVOICE.CardType = GetCreditCardType(pvCardNo)
            End If
        End If

        ' The invoice row is saved before anything prints. If this insert fails, nothing is
        ' printed and the number is not advanced.
        If Not uINVOICE.AddNew(goFC) Then
            lvMsg = "發票檔無法存入, 發票號碼: " & uINVOICE.InvNo
            frmMsg.ShowMsg(lvMsg, "", False)
            Exit Function
        End If
        lvDebug = "uINVOICE.AddNew OK"
        beContinue1 = True

        ' Paper invoices advance the number here. The two-character prefix stays and the numeric
        ' rest plus one is padded to eight digits, e.g. XY00000099 becomes XY00000100. E-invoices
        ' advance only after their files are written.
        If gvInvE = "" Then
            lvFirstNextNo = Mid(uINVOICE.InvNo, 3)
            lvFirstNextNo = CStr(CLng(lvFirstNextNo) + 1)
            lvFirstNextNo = LeftFS(uINVOICE.InvNo, 2) & FixLenRightWith0(lvFirstNextNo, 8)
            '可能要確實 save, 才不會重號
            SaveSetting("BK3", "IP", "NextInvNo", lvFirstNextNo)
        End If

        lvMsg = "發票檔存入,列印發票中..."
        DisplblMsg(lblMsg, lvMsg, 0)

        ' Mixed payment lists cash and each positive PayAmt1 to 4 with its code description, or a
        ' numbered fallback label when the code is missing. The voucher part, total IA less
        ' non-voucher IA, comes last.
        If lvPayType = "Y" Then
            If ValFS(puOCheck.CashAmt) > 0 Then
                lvBottomLine1 = "現金" & puOCheck.CashAmt & " "
            End If
            If ValFS(puOCheck.PayAmt1) > 0 Then
                If goFC.GetCodeDscp("PayType", "1", lvDscp) = False Then
                    lvDscp = "付款1"
                End If
                lvBottomLine1 = lvBottomLine1 & lvDscp & puOCheck.PayAmt1 & " "
            End If
            If ValFS(puOCheck.PayAmt2) > 0 Then
                If goFC.GetCodeDscp("PayType", "2", lvDscp) = False Then
                    lvDscp = "付款2"
                End If
                lvBottomLine1 = lvBottomLine1 & lvDscp & puOCheck.PayAmt2 & " "
            End If
            If ValFS(puOCheck.PayAmt3) > 0 Then
                If goFC.GetCodeDscp("PayType", "3", lvDscp) = False Then
                    lvDscp = "付款3"
                End If
                lvBottomLine1 = lvBottomLine1 & lvDscp & puOCheck.PayAmt3 & " "
            End If
            If ValFS(puOCheck.PayAmt4) > 0 Then
                If goFC.GetCodeDscp("PayType", "4", lvDscp) = False Then
                    lvDscp = "付款4"
                End If
                lvBottomLine1 = lvBottomLine1 & lvDscp & puOCheck.PayAmt4 & " "
            End If
            '20190107 加入消費券處理 
            If (lvSumAmtI - lvSumAmtINS) > 0 Then
                lvBottomLine1 = lvBottomLine1 & "消費券" & (lvSumAmtI - lvSumAmtINS) & ""
            End If
        Else
            ' Single payment shows the description and check amount, or nothing for a zero check,
            ' then the voucher part.
            If ValFS(puOCheck.CheckAmt) <> 0 Then
                lvBottomLine1 = lvDscp & "" & puOCheck.CheckAmt
            Else
                lvBottomLine1 = ""
            End If
            '20190107 加入消費券處理 
            If (lvSumAmtI - lvSumAmtINS) > 0 Then
                lvBottomLine1 = lvBottomLine1 & " 消費券" & (lvSumAmtI - lvSumAmtINS) & ""
            End If
        End If
        lvDebug = "vBottomLine1=" & lvBottomLine1

        If gvCustCheckType = "6" And puOCheck.VIPNO <> "" Then
            If lvSumAmtI <> 0 Then
                lvBottomLine1 = "消費券" & lvSumAmtI & " 會員:" & puOCheck.VIPNO
            Else
                lvBottomLine1 = "會員:" & puOCheck.VIPNO
            End If
        Else
            lvBottomLine2 = pvChangeMsg
        End If

        ' Without a member number lvPayMsg stays unset, so VIPInfo is emptied for this invoice.
        If puOCheck.VIPNO <> "" Then
            lvPayMsg = "VIP:" & puOCheck.VIPNO
        End If
        moInvPrn.VIPInfo = lvPayMsg

        moInvPrn.HGONo = pvHGONo

        ' Copies the saved invoice values into the printer object. Cash and Change are always 0 on
        ' this path.
        moInvPrn.InvNO = uINVOICE.InvNo
        lvDebug = "moInvPrn.InvNo=" & moInvPrn.InvNO

        moInvPrn.InvDate = gOPDate

        moInvPrn.StoreID = uINVOICE.StoreID
        moInvPrn.UserID = uINVOICE.UserID
        moInvPrn.POSID = uINVOICE.POSID
        moInvPrn.BNo = uINVOICE.BNo
        moInvPrn.CheckNo = uINVOICE.CheckNo
        moInvPrn.TblName = msTblName         '要包含 入/費 文字, 算出價格才正確
        moInvPrn.SCharge = uINVOICE.SCharge
        moInvPrn.InvAmt = uINVOICE.InvAmt
        moInvPrn.Discount = puOCheck.Discount
        moInvPrn.TaxAdd = lvTaxAmt

        moInvPrn.OrderAmt = puOCheck.OrderAmt

        moInvPrn.Cash = 0
        moInvPrn.Change = 0

        moInvPrn.BottomLine1 = lvBottomLine1
        moInvPrn.BottomLine2 = lvBottomLine2

        '若付款資料包括信用卡, 則記錄卡號末四碼
        If LeftFS(uINVOICE.Remark, 4) = "C/N:" Then
            ' Longer card remarks print as a fixed mask plus the last four characters. For
            ' example, C/N: with a 16-digit number is 20 characters, so only its last four show.
            ' Short card remarks print unchanged, and non-card remarks print nothing.
            If Len(uINVOICE.Remark) > 16 Then
                moInvPrn.Remark = "C/N:XXXX-XXXXXXXX-" & RightFS(uINVOICE.Remark, 4)
            Else
                moInvPrn.Remark = uINVOICE.Remark
            End If
        Else
            moInvPrn.Remark = ""
        End If
        lvDebug = "moInvPrn.Remark=" & moInvPrn.Remark

        ' The five card lines start blank for each invoice.
        moInvPrn.InvE_UCardLine_1 = ""
        moInvPrn.InvE_UCardLine_2 = ""
        moInvPrn.InvE_UCardLine_3 = ""
        moInvPrn.InvE_UCardLine_4 = ""
        moInvPrn.InvE_UCardLine_5 = ""

        ' Only a table name ending in one of these three characters is passed on as the buyer
        ' field of the e-invoice record.
        Select Case RightFS(msTblName, 1)
            Case "入", "費", "收"      '有入費收的才計算總額
                lvInvE_PrintBuyer = msTblName
            Case Else
                lvInvE_PrintBuyer = ""

        End Select

        ' PrintDetail Y makes the e-invoice path print the item list after every paper invoice.
        lvPrintDetail = GetSetting("BK3", "IP", "PrintDetail")

        '**電子發票***********************************************************
        If gvInvE <> "" Then
            ' Carrier and donation codes come from the payment dialog. A carrier type without a
            ' code is dropped so it never reaches the record.
            moInvPrn.CarrierCode = msCarrierCode
            moInvPrn.CarrierType = msCarrierType
            moInvPrn.LoveCode = msLoveCode
            If moInvPrn.CarrierCode = "" Then
                moInvPrn.CarrierType = ""
            End If

        End If

        ' Bottom lines are read back so the paper branch can set them on the printer again.
        lvBottomLine1 = moInvPrn.BottomLine1
        lvBottomLine2 = moInvPrn.BottomLine2
        lvItems = New List(Of String)

        '** 查詢資料表  **********************************
        If gvPrintCheckSort = "Y" Then   '併分類
            ' With category grouping, identical lines of the same order are merged with Qty and
            ' Amt summed. Otherwise every unclosed line is listed by order time and ListNo. With
            ' gvInvNoPrintS2 set, zero-priced lines of any type other than empty, S1 or SN are
            ' left out.
            vSQL = "SELECT i.OrderPID, i.TblName, i.TblSeq, i.TypeNo "
            vSQL = vSQL & "   , i.ItemName, i.RefKPType "
            vSQL = vSQL & "   , i.ItemType, i.PriceType, i.PriceCap, i.ServType, i.Price "
            vSQL = vSQL & "   , Sum(i.Qty) as Qty, Sum(i.Amt) as Amt "
            vSQL = vSQL & " FROM ORDERI i "
            vSQL = vSQL & " WHERE i.RefCheckNo = " & QuotStr(uINVOICE.CheckNo, False)
            vSQL = vSQL & "   AND i.OPDate is NULL "
            If gvInvNoPrintS2 = "Y" Then   '不印S2, SX
                vSQL = vSQL & "   AND ( i.Price <> 0 or i.ItemType = '' or i.ItemType = 'S1' or i.ItemType = 'SN' ) "
            End If
            vSQL = vSQL & " GROUP BY i.OrderPID, i.TblName, i.TblSeq "
            vSQL = vSQL & "   , i.TypeNo, i.ItemName, i.RefKPType"
            vSQL = vSQL & "   , i.ItemType, i.PriceType, i.PriceCap, i.ServType, i.Price "
            vSQL = vSQL & " ORDER BY i.OrderPID, i.TblName, i.TblSeq, i.TypeNo, i.ItemName, i.ItemType  "
        Else
            vSQL = "SELECT * "
            vSQL = vSQL & " From ORDERI i "
            vSQL = vSQL & " WHERE RefCheckNo =  " & QuotStr(uINVOICE.CheckNo, False)
            vSQL = vSQL & "   AND OPDate is NULL "
            If gvInvNoPrintS2 = "Y" Then   '不印S2, SX
                vSQL = vSQL & "   AND ( i.Price <> 0 or i.ItemType = '' or i.ItemType = 'S1' or i.ItemType = 'SN' ) "
            End If
            vSQL = vSQL & " order by OrderPID, OrderTime, ListNo"
        End If

        ' The e-invoice branch passes this recordset to saveInvE, which fills lvItems; the paper
        ' branch only keeps the SQL text.
        oFitsRS = goFC.Execute(vSQL, 0)
        lvDebug = "vSQL=" & vSQL
        '電子發票
        If gvInvE = "Y" Then
            ' Outside the development environment, the invLast backup must hold the same next
            ' number as the settings. On a mismatch the invoice row just inserted is deleted, so
            ' the number stays free.
            If CheckIDE() = True Then
            Else
                If GetInvLast(AddBackslash(mvInvE_Dir, "\") & "invLast.txt") <> moInvPrn.InvNO Then
                    lvMsg = "InvLast備份檔下一張發票號碼與設定不符,本交易無法開立發票"
                    frmMsg.ShowMsg(lvMsg, "", False)
                    WriteLog("ProcInvoice:" & lvMsg)
                    vSQL = "delete from invoice where invno = " & QuotStr(moInvPrn.InvNO, False)
                    goFC.Execute(vSQL, 0)
                    Exit Function
                End If
            End If

            '儲存台灣 e 發票
            If saveInvE(moInvPrn, puOCheck, oFitsRS, lvItems, 0) = False Then
                ' saveInvE failed, so the invoice row and any e-invoice row are removed.
                ' lvFirstNextNo still equals the invoice number here, because only the paper
                ' branch advanced it.
                lvMsg = "電子發票寫入資料庫有問題,本交易無法開立發票"
                frmMsg.ShowMsg(lvMsg, "", False)
                WriteLog("ProcInvoice:" & lvMsg)
                vSQL = "delete from invoice where invno = " & QuotStr(lvFirstNextNo, False)
                goFC.Execute(vSQL, 0)
                vSQL = "delete from inve where invno = " & QuotStr(lvFirstNextNo, False)
                goFC.Execute(vSQL, 0)
                Exit Function
            End If

            ' In the development environment the built item lines are echoed to the console.
            If CheckIDE() = True Then
                Dim rowItem As String
                For Each rowItem In lvItems
                    Console.WriteLine("Items:" & rowItem)
                Next
            End If

            ' The pre-tax amount may not exceed the invoice amount.
            If moInvPrn.InvPreTaxAmt > ValFS(uINVOICE.InvAmt) Then
                moInvPrn.InvPreTaxAmt = uINVOICE.InvAmt
            End If

            '發票資料
            lvInvData = ""
            ' Builds the comma-separated e-invoice record. The fields are date, time, check, buyer
            ' number, carrier code, donation code, random code, pre-tax, tax, total, pay type,
            ' carrier type, buyer name and non-taxed amount, plus the card's last four digits when
            ' a card was used. Fields are read by position, so keep their order.
            lvInvData = uINVOICE.InvDate
            lvInvData = lvInvData & "," & FormatFS(Now, "HH:mm:SS")
            lvInvData = lvInvData & "," & uINVOICE.CheckNo
            lvInvData = lvInvData & "," & uINVOICE.BNo
            lvInvData = lvInvData & "," & moInvPrn.CarrierCode
            lvInvData = lvInvData & "," & moInvPrn.LoveCode
            lvInvData = lvInvData & "," & moInvPrn.RandomCode
            lvInvData = lvInvData & "," & moInvPrn.InvPreTaxAmt
            ' Tax field. When the non-taxed amount equals the whole invoice it is total less
            ' pre-tax. Otherwise the non-taxed amount is removed as well, e.g. total 1050, pre-tax
            ' 900 and non-taxed 100 give 50.
            If moInvPrn.NTAmt = uINVOICE.InvAmt Then
                lvInvData = lvInvData & "," & (uINVOICE.InvAmt - moInvPrn.InvPreTaxAmt)
            Else
                lvInvData = lvInvData & "," & (uINVOICE.InvAmt - moInvPrn.InvPreTaxAmt - moInvPrn.NTAmt)
            End If
            lvInvData = lvInvData & "," & uINVOICE.InvAmt
            lvInvData = lvInvData & "," & moInvPrn.PayType
            lvInvData = lvInvData & "," & moInvPrn.CarrierType                 '手機條碼類型
            lvInvData = lvInvData & "," & lvInvE_PrintBuyer
            lvInvData = lvInvData & "," & moInvPrn.NTAmt
            ' The last four digits come from the card-number argument, not from the remark.
            If LeftFS(uINVOICE.Remark, 4) = "C/N:" And (Len(uINVOICE.Remark) > 4) Then
                lvInvData = lvInvData & ",卡號末四碼:" & RightFS(pvCardNo, 4)
            End If

            '寫入發票檔
            If WriteInvE(lvInvData, lvItems, AddBackslash(mvInvE_Dir, "\") & "ADD\" & moInvPrn.InvNO & ".txt") = False Then
                ' A file write error is only reported. The number still advances below, because
                ' the invoice row already exists.
                lvMsg = "發票文字檔寫入錯誤"
                frmMsg.ShowMsg(lvMsg, "", False)
            End If
            lvDebug = "WriteInvE.OK"

            ' LastInvNo records the number just used. If it equals MaxInvNo the range is spent:
            ' POS is set to InvOut, NextInvNo is emptied and lvInvNo_Loop stays empty, which
            ' starts fetching a new range below. Otherwise the next number is the numeric part
            ' plus one with the same prefix.
            lvLastInvNo = moInvPrn.InvNO
            SaveSetting("BK3", "IP", "LastInvNo", lvLastInvNo)

            lvMaxInvNo = GetSetting("BK3", "IP", "MaxInvNo")
            If lvLastInvNo = lvMaxInvNo Then
                SaveSetting("BK3", "IP", "POS", "InvOut")
                lvInvNo_Loop = ""
                SaveSetting("BK3", "IP", "NextInvNo", "")
            Else
                lvMaxInvNo = Mid(uINVOICE.InvNo, 3)
                lvNextQty = CLng(lvMaxInvNo) + 1
                lvInvNo_Loop = LeftFS(uINVOICE.InvNo, 2) & FixLenRightWith0(lvNextQty, 8)
                SaveSetting("BK3", "IP", "NextInvNo", lvInvNo_Loop)
            End If

            ' From here the number counts as used. The invLast backup is rewritten with the next
            ' and last numbers, so the backup check at the top of this branch matches on the next
            ' sale.
            beContinue2 = True
            Call WriteInvLast(lvInvNo_Loop, lvLastInvNo, _
                                AddBackslash(mvInvE_Dir, "\") & "invLast.txt", "")
            lvDebug = "WriteInvLast OK"

            '列印載具明細
            If moInvPrn.CarrierCode <> "" Or moInvPrn.LoveCode <> "" Then
                ' With a carrier or donation code no paper invoice prints. The customer is only
                ' asked whether to print the carrier item list.
                lvMsg = "是否要印載具交易明細?"
                If frmSure.ShowMsg(lvMsg, "", True) = True Then
                    moInvPrn.PrintInvCarrier(lvItems)
                End If
            Else
                ' Otherwise the invoice prints on the model chosen by the printer setting. An item
                ' list follows when PrintDetail is Y, when paid by card unless gvCustApp is MVP,
                ' or when the remark equals the pay-type text compared below.
                If GetSetting("BK3", "IP", "WP-K650") = "Y" Then
                    moInvPrn.PrintInv_WPK650(lvItems, False)
                Else
                    moInvPrn.PrintInv_T70E2(lvItems, False)
                End If

                '若付款資料包括信用卡, 則發票下方需印卡號末四碼
                If lvPrintDetail = "Y" Then
                    moInvPrn.PrintInvEList2(lvItems, "")
                ElseIf LeftFS(moInvPrn.Remark, 3) = "C/N" Then
                    Select Case gvCustApp
                        Case "MVP"
                        Case Else
                            moInvPrn.PrintInvEList2(lvItems, "Y")             '列印卡號末四碼
                    End Select

                Else
                    If UCase(uINVOICE.Remark) = "LINEPAY" Then
                        moInvPrn.PrintInvEList2(lvItems, "Y")              '列印明細
                    End If
                End If

            End If

            lvDebug = "After PrintInv"

            '******************************************
            If lvInvNo_Loop = "" Then  '號碼已用完
                ' The range is spent, so the next range is requested and the posting program
                ' started. The user is asked to wait before the next sale.
                lvDebug = "ChangeNextInvNo.."
                If ChangeNextInvNo() = False Then
                    mvPrintInvoice = "N"
                End If
                StartProg("InvPost.exe", "", 0)
                lvMsg = "發票號碼用完了, 系統取號中, 請等待20秒後再進行作業"
                frmMsg.ShowMsg(lvMsg, 20, True)
            Else
                lvDebug = "CheckInvNOBENext.."
                ' Numbers remain; the posting program starts only when CheckInvNOBENext asks for
                ' it.
                If CheckInvNOBENext() = True Then
                    StartProg("InvPost.exe", "", 0)
                End If
            End If
        Else                    '一般狀況

            ' Paper invoice branch: bottom lines are restored on the printer before the page count
            ' is read.
            lvOrderSQL = vSQL

            moInvPrn.BottomLine1 = lvBottomLine1
            moInvPrn.BottomLine2 = lvBottomLine2

            ' A paper invoice that spans pages uses one number per page. The first row is already
            ' saved; pages 2 to N each take the next number from NextInvNo.
            lvRows = moInvPrn.PageCount
            If lvRows > 1 Then    '續頁...
                lvRNo = uINVOICE.RNo
                ' The first row's RNo is needed for the final update, so without it continuation
                ' is abandoned.
                If lvRNo < 1 Then
                    lvMsg = "發票資料錯誤:(RNo)無法作續頁處理"
                    WriteAPLog(App.EXEName, "ProcInvoice", lvMsg, Nothing)
                    Exit Function
                End If
                lvInvoiceNo = uINVOICE.InvNo
                lvSumSCharge = uINVOICE.SCharge
                lvSumAmt = uINVOICE.InvAmt
                lvSalesType = uINVOICE.Remark

                For i = 2 To lvRows
                    lvFirstNextNo = GetSetting("BK3", "IP", "NextInvNo", "")
                    ' At numbers ending 000, 250, 500 or 750, a pending UpdInvNo of exactly ten
                    ' characters becomes the next number. UpdInvNo is emptied either way, so a
                    ' shorter value is discarded.
                    Select Case RightFS(lvFirstNextNo, 3)
                        Case "000", "250", "500", "750"
                            lvInvNo = GetSetting("BK3", "IP", "UpdInvNo", "")
                            SaveSetting("BK3", "IP", "UpdInvNo", "")
                            If lvInvNo.Length = 10 Then
                                lvFirstNextNo = lvInvNo
                                SaveSetting("BK3", "IP", "NextInvNo", lvFirstNextNo)
                            End If
                        Case Else
                    End Select
                    uINVOICE.InvNo = lvFirstNextNo
                    uINVOICE.SCharge = 0
                    ' Only the last page carries the service charge, full amount and pay remark.
                    ' Earlier pages get zero amounts and a continued-page remark with their page
                    ' number.
                    If i = lvRows Then
                        uINVOICE.SCharge = lvSumSCharge
                        uINVOICE.InvAmt = lvSumAmt
                        uINVOICE.Remark = lvSalesType
                    Else
                        uINVOICE.SCharge = 0
                        uINVOICE.InvAmt = 0
                        uINVOICE.Remark = "過次頁:" & i
                    End If

                    If uINVOICE.AddNew(goFC) = False Then
                        lvMsg = "續頁發票檔無法存入" & uINVOICE.InvNo & uINVOICE.Remark
                        WriteAPLog(App.EXEName, "ProcInvoice", lvMsg, Nothing)
                        Exit Function
                    End If

                    ' NextInvNo advances after each page row by the same prefix-plus-one rule; an
                    ' eight-digit number fits CInt.
                    lvInvNo = Mid(uINVOICE.InvNo, 3)
                    lvQty = CInt(lvInvNo) + 1
                    lvFirstNextNo = LeftFS(uINVOICE.InvNo, 2) & Format(lvQty, "00000000")
                    SaveSetting("BK3", "IP", "NextInvNo", lvFirstNextNo)
                Next i

                ' Finally the first page's row is zeroed and marked as continued. For three pages,
                ' pages 1 and 2 hold 0 and page 3 holds the total.
                vSQL = "Update Invoice Set SCharge = 0, InvAmt = 0 , Remark = '過次頁' "
                vSQL = vSQL & " Where RNo = " & lvRNo
                vSQL = vSQL & "   And InvNo = " & QuotStr(lvInvoiceNo, False)
                goFC.Execute(vSQL, 0)
            End If
            ProcInvoice = True    '其餘非電子發票狀況
        End If

ExitProc:
        On Error Resume Next
        Exit Function

ErrorHandler:
        ' lvDebug holds the last step reached, so the logged error shows where invoicing stopped.
        ErrorProc("ProcInvoice:" & lvDebug)
        Resume ExitProc
    End Function


    ''' <summary>
    ''' Shows a message in lblMsg; a failure is logged rather than raised.
    ''' </summary>
    Sub ShowMsg(ByVal psMsg As String)
        On Error GoTo ErrorHandler
        DisplblMsg(lblMsg, psMsg, 0)
ExitErrorHandler:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("fmList_ShowMsg")
        Resume ExitErrorHandler
    End Sub

    ''' <summary>
    ''' Runs the form modally for one sale and reports whether payment was accepted. mbPayOK is
    ''' cleared first and set in cmdPayCheck_Click. cmdExit_Click and cmdPayCheck_Click both hide
    ''' the form, which ends ShowDialog.
    ''' </summary>
    Public Function ShowCheck() As Boolean
        On Error GoTo ErrorHandler
        Dim lvRet As Boolean
        mbPayOK = False
        lvRet = False

        ' The form is hidden first because WinForms refuses ShowDialog on a form that is already
        ' visible.
        Me.Hide()

        Me.ShowDialog()

        If mbPayOK = False Then
            GoTo ExitProc
        End If
        lvRet = True

ExitProc:
        On Error Resume Next
        ShowCheck = lvRet
        Exit Function

ErrorHandler:
        ErrorProc("ShowCheck")
        Resume ExitProc
    End Function

    ''' <summary>
    ''' Shows the form modelessly with the table caption. In test mode it notes that the payment
    ''' module is not connected, and with psMPO Y it asks for an MPO order to load.
    ''' </summary>
    Public Sub ShowForm(Optional ByVal psMPO As String = "")
        On Error GoTo ErrorHandler
        Dim lvMsg As String
        If gsAVMTEST = "Y" Then
            lvMsg = "測試模式"
            lvMsg = lvMsg & Chr(13) & Chr(10) & "(不連接收款模組)"
            Call ShowMsg(lvMsg)
        End If
        lblTbl.Text = "[" & msTblName & "] 小計:"
        Me.Show()
        If psMPO = "Y" Then
            Call AddOrderMPO()
        End If

ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("fmList_ShowForm")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Builds the screen once, from the constructor. It starts the clock, sets column widths and
    ''' grid layout, clears work data, then loads invoice settings. The sizer and wait cursor
    ''' bracket the layout work.
    ''' </summary>
    Private Sub initForm()
        On Error GoTo ErrorHandler

        C1SizerLight1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None

        bmBase.DoEvents()

        Dim lvTokens() As String
        Dim lvToolTip As New System.Windows.Forms.ToolTip

        ' Timer1 ticks each second to refresh the clock label.
        picTop.Load(FSPath(App.Path & "\WelcomeTop.jpg"))
        Timer1.Interval = 1000
        Timer1.Enabled = True

        '帳單內容顯示
        Dim lvMsg As String = ""
        Dim lvTmp As String = ""
        initCaption(Me)
        ' Default widths for the six visible columns; AVM_TmpFmt can override any of them.
        Dim lvWidth0 As Integer = 24
        Dim lvWidth1 As Integer = 180
        Dim lvWidth2 As Integer = 45
        Dim lvWidth3 As Integer = 30
        Dim lvWidth4 As Integer = 60
        Dim lvWidth5 As Integer = 150

        ' A missing or non-numeric AVM_NoBase gives 0, meaning no offset.
        lvTmp = getIni("PARAM", "AVM_NoBase")
        miCheckNoBase = CInt(ValFS(lvTmp))
        WriteLog("AVM_NoBase=" & miCheckNoBase)

        Dim lvAVM_Discount As String = ""
        If goFC.GetParamValue("AVM_Discount", lvAVM_Discount) = False Then
            lvAVM_Discount = ""
        End If
        miAVM_Discount = CInt(ValFS(lvAVM_Discount))

        Dim lvMsgFmt As String = ""
        ' AVM_TmpFmt must hold exactly six slash-separated values, otherwise all defaults stay.
        ' Each positive value replaces its default, while 0 or text keeps it, e.g.
        ' 30/200/0/30/60/150 keeps 45 for the price-level column.
        lvMsgFmt = getIni("PARAM", "AVM_TmpFmt")
        lvTokens = Split(lvMsgFmt, "/")

        If UBound(lvTokens) = 5 Then
            If ValFS(lvTokens(0)) > 0 Then
                lvWidth0 = CInt(ValFS(lvTokens(0)))
            End If
            If ValFS(lvTokens(1)) > 0 Then
                lvWidth1 = CInt(ValFS(lvTokens(1)))
            End If
            If ValFS(lvTokens(2)) > 0 Then
                lvWidth2 = CInt(ValFS(lvTokens(2)))
            End If
            If ValFS(lvTokens(3)) > 0 Then
                lvWidth3 = CInt(ValFS(lvTokens(3)))
            End If
            If ValFS(lvTokens(4)) > 0 Then
                lvWidth4 = CInt(ValFS(lvTokens(4)))
            End If
            If ValFS(lvTokens(5)) > 0 Then
                lvWidth5 = CInt(ValFS(lvTokens(5)))
            End If
        End If

        ' 24 columns match the FGTMP constants. Only list number, name, price level, quantity,
        ' amount and note stay visible.
        With fgTmp
            .Cols = 24
            .Rows = 1
            .FontSize = 13

            .Item(0, FGTMP_ItemName) = _T("品名", "")
            .Item(0, FGTMP_PriceCap) = _T("價別", "")
            .Item(0, FGTMP_Qty) = _T("數", "")
            .Item(0, FGTMP_Amt) = _T("金額", "")
            .Item(0, FGTMP_ItemNote) = _T("口味", "")

            .ColHidden(FGTMP_TypeNo) = True
            .ColHidden(FGTMP_Price) = True
            .ColHidden(FGTMP_PriceType) = True
            .ColHidden(FGTMP_ItemType) = True
            .ColHidden(FGTMP_KPType) = True
            .ColHidden(FGTMP_DelMark) = True
            .ColHidden(FGTMP_MenuRemark) = True
            .ColHidden(FGTMP_AvailQty) = True
            .ColHidden(Fgtmp_ItemCode) = True
            .ColHidden(Fgtmp_CtrlFlag) = True
            .ColHidden(FGTMP_Price1) = True
            .ColHidden(FGTMP_Price2) = True
            .ColHidden(FGTMP_Price3) = True
            .ColHidden(FGTMP_Price1Cap) = True
            .ColHidden(FGTMP_Price2Cap) = True
            .ColHidden(FGTMP_Price3Cap) = True
            .ColHidden(FGTMP_ServType) = True
            .ColHidden(FGTMP_RNo) = True
            .ColWidth(FGTMP_ListNo) = lvWidth0
            .ColWidth(FGTMP_ItemName) = lvWidth1
            .ColWidth(FGTMP_PriceCap) = lvWidth2
            .ColWidth(FGTMP_Qty) = lvWidth3
            .ColWidth(FGTMP_Amt) = lvWidth4
            .ColWidth(FGTMP_ItemNote) = lvWidth5

            .ExtendLastCol = True
        End With

        ' Customer S11 also hides the list number column.
        If gsAVM_CUST = "S11" Then
            fgTmp.ColHidden(FGTMP_ListNo) = True
        End If
        ' ClearWorkData also hides this form and shows the welcome form, so the screen starts
        ' idle.
        Call ClearWorkData(fmAVM03.fgTmp)
        ' Loaded last; if any check fails inside, gbPrintInv stays False.
        Call initInvSetting()

        Me.Cursor = Cursors.Default
        bmBase.DoEvents()
        C1SizerLight1.Enabled = True

ExitProc:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("initForm")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Decides whether invoices can be issued. gbPrintInv is set False on entry and True only at
    ''' the very end, so every early exit leaves invoicing off until this runs again.
    ''' </summary>
    Private Sub initInvSetting()
        On Error GoTo ErrorHandler
        Dim lvMsg As String = ""
        Dim lvTmp As String = ""
        ' Cleared first so a failed check below leaves invoicing disabled.
        gbPrintInv = False

        lvTmp = GetSetting("AP7", "IP", "InvE_AP7")
        If lvTmp = "Y" Then
            mbInvE_AP7 = True
        Else
            mbInvE_AP7 = False
        End If

        'AP7 用
        Dim lvInvPrntType As String
        Dim lvPort As String
        lvInvPrntType = GetSetting("BK3", "IP", "InvPrintType")
        lvPort = GetSetting("BK3", "IP", "InvPrintPort")

        ' Without both printer type and port, no invoice is issued.
        If lvInvPrntType = "" Or lvPort = "" Then Exit Sub

        Dim lvNextNo As String
        Dim lvMaxInvNo As String
        Dim lvOPBDate As Date
        Dim oFitsRS As FitsRS
        Dim lvNextNoMonth As String
        Dim lvLastMonth As String
        Dim lvDailyCheck As String
        Dim lvInvDate As Object

        ' AP7 mode creates moInvPrn. Any printer type other than the one accepted below switches
        ' AP7 off, so SaveOrderCheck falls back to the BKInvoice component.
        If mbInvE_AP7 = True Then
            moInvPrn = New InvPrinter

            'AP7用
            Select Case lvInvPrntType
                Case "T70E2"
                    Call setInvPrinter(lvInvPrntType, lvPort, moInvPrn)
                Case Else
                    lvMsg = "AP7模式不支援此型別:" & lvInvPrntType & vbCrLf & "改用BKInvoice模組處理"
                    frmMsg.ShowMsg(lvMsg, "", False)
                    mbInvE_AP7 = False
            End Select
        End If

        lvNextNo = GetSetting("BK3", "IP", "NextInvNo")


        ' A printer status failure only warns and logs; setup continues.
        If CheckPrinterStatus(lvInvPrntType, lvPort) = False Then
            lvMsg = "發票機無法連線" & vbCrLf
            lvMsg = lvMsg & "紙卷位置不正常或其它狀態錯誤"
            lvMsg = lvMsg & "請把發票機關機重開"
            frmMsg.ShowMsg(lvMsg, "", False)
            lvMsg = "發票機無法連線" & lvPort
            WriteLog(lvMsg)
        End If
        lvMsg = "發票機型別:" & lvInvPrntType
        WriteLog(lvMsg)
        lvMsg = "發票機Port:" & lvPort
        WriteLog(lvMsg)

        ' E-invoice checks run in order: data folder set and present, term switch, backup data, a
        ' ten-character MaxInvNo, matching prefixes, NextInvNo not past MaxInvNo, and no
        ' duplicate. Any failure exits with invoicing off.
        If gvInvE = "Y" Then
            Call Create_InvE()

            mvInvE_Dir = GetSetting("BK3", "IP", "InvE_Dir")

            If mvInvE_Dir = "" Then
                lvMsg = _T("未設定發票資料路徑,無法開立發票", "")
                frmMsg.ShowMsg(lvMsg, "", False)
                WriteLog("initInvSetting:" & lvMsg)
                Exit Sub
            End If
            If DirExists(mvInvE_Dir) = False Then
                lvMsg = _T("發票資料路徑不存在,無法開立發票", "")
                frmMsg.ShowMsg(lvMsg, "", False)
                WriteLog("initInvSetting:" & lvMsg)
                Exit Sub
            End If
            If CheckINVTerm(mvInvE_Dir) = False Then
                lvMsg = _T("發票期別切換作業錯誤,無法開立發票", "")
                frmMsg.ShowMsg(lvMsg, "", False)
                WriteLog("CheckINVTerm:" & lvMsg)
                Exit Sub
            End If

            lvMaxInvNo = GetSetting("BK3", "IP", "MaxInvNo")
            lvNextNo = GetSetting("BK3", "IP", "NextInvNo")

            If CheckInvBackupData(mvInvE_Dir) = False Then
                WriteLog("CheckInvBackupData Fail")
                Exit Sub
            End If

            ' A MaxInvNo of any length other than ten means no range has been received yet.
            If Len(lvMaxInvNo) <> 10 Then
                lvMsg = "尚未取得發票區間號碼"
                WriteLog("initInvSetting:" & lvMsg)
                frmMsg.ShowMsg(lvMsg, "", False)
                Exit Sub
            End If
            ' The two-character prefixes of the next and maximum numbers must match.
            If LeftFS(lvNextNo, 2) <> LeftFS(lvMaxInvNo, 2) Then
                lvMsg = "發票字軌不合:本機(" & LeftFS(lvNextNo, 2) & ")，reg(" & LeftFS(lvMaxInvNo, 2) & ")"
                WriteLog("initInvSetting:" & lvMsg)
                frmMsg.ShowMsg(lvMsg, "", False)
                Exit Sub
            End If
            ' The numeric parts are compared, so a next number ending 0101 against a maximum
            ' ending 0100 stops here.
            If ValFS(Mid(lvNextNo, 3)) > ValFS(Mid(lvMaxInvNo, 3)) Then
                lvMsg = "下一張發票號碼:" & lvNextNo & vbCrLf & "超出取號最大號:" & lvMaxInvNo
                WriteLog("initInvSetting:" & lvMsg)
                frmMsg.ShowMsg(lvMsg, "", False)
                Exit Sub
            End If

            If CheckNextNoDup(lvNextNo, lvInvDate) = True Then
                lvMsg = "下一張發票號碼重覆!! 無法開立發票!!"
                WriteLog("initInvSetting:" & lvMsg & "號碼:" & lvNextNo & ", 開立日期:" & lvInvDate)

                lvMsg = lvMsg & vbCrLf & "號碼:" & lvNextNo & ", 開立日期:" & lvInvDate
                frmMsg.ShowMsg(lvMsg, "", False)
                Exit Sub
            End If

            ' Handles the next-number state, resends files left in ADD and ERR, and starts the
            ' posting program to upload at once.
            CheckInvE_Next()
            CheckUnSendInv(mvInvE_Dir & "\ADD")
            CheckSendInvERR(mvInvE_Dir & "\ERR")
            StartProg("InvPost.exe", "DU", 0)               '收到資料馬上往上傳, 以免 InvE Server 沒有資料. 造成中獎檔為 0
        End If
        lvMsg = _T("下一張發票號:", "") & lvNextNo
        WriteLog(lvMsg)

        '月初 要檢查發票字軌是否有修改, 以免使用舊號碼.
        If DateAndTime.Day(gOPDate) = 1 Then
            '單月
            If Month(gOPDate) Mod 2 = 1 Then
                ' Compares the prefix of NextInvNo with that of the highest invoice dated from the
                ' previous day on. A match only warns and logs; invoicing stays allowed.
                lvMsg = _T("月初檢查發票字軌是否有修改.", "")
                WriteLog(lvMsg)
                lvOPBDate = DateAdd(DateInterval.Day, -1, CVDate(gOPDate))
                lvNextNoMonth = LeftFS(lvNextNo, 2)
                lvLastMonth = ""
                vSQL = "Select max(invno) as MaxNo "
                vSQL = vSQL & " from invoice"
                vSQL = vSQL & " Where OPDate >= " & goFC.QuotDate(lvOPBDate)
                oFitsRS = goFC.Execute(vSQL, 0)
                If oFitsRS.EOF = False Then
                    lvLastMonth = LeftFS(oFitsRS.Item("MaxNo") & "", 2)
                End If

                If lvNextNoMonth = lvLastMonth Then
                    lvMsg = _T("發票字軌檢查..", "") & vbCrLf
                    lvMsg = lvMsg & _T("請用[系統維護/發票印表設定]作業", "") & vbCrLf
                    lvMsg = lvMsg & _T("確定本月份新的發票號碼已設定!", "")
                    frmMsg.ShowMsg(lvMsg, "", False)
                    lvMsg = _T("發票字軌檢查錯誤..", "")
                    WriteLog(lvMsg)
                End If
            End If
        End If

        '電子發票每日檢查
        If gvInvE = "Y" Then
            ' Runs once per business date. The date is saved and, unless no date was stored yet,
            ' the posting program starts.
            lvDailyCheck = GetSetting("BK3", "IP", "DailyCheck_InvE")
            If lvDailyCheck <> gOPDate Then
                If lvDailyCheck <> "" Then
                    StartProg("InvPost.exe", "DU", 0)
                End If
                SaveSetting("BK3", "IP", "DailyCheck_InvE", gOPDate)
            End If
        End If
        gbPrintInv = True

ExitProc:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("initInvSetting")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Shows the current time, refreshed every second by the interval set in initForm.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim lvTime As String
        lvTime = Format(Now(), "HH:mm:ss")
        lblMode.Text = lvTime
    End Sub

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' initForm runs after InitializeComponent because it uses the controls; it also loads the
    ''' invoice settings.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '此為 Windows Form 設計工具所需的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定。
        initForm()

    End Sub

#End Region

    ''' <summary>
    ''' Scans every grid row and returns its sums through the ByRef arguments. pvAmt_NP totals NP/ND
    ''' amounts, pvNoServiceAmt the service-exempt amounts, pvAmtIA the negated IA amounts, and
    ''' pvPayAdjustAmt the negated amounts of negative-price lines. It also totals IC top-ups and
    ''' deductions, and returns False at the first line over its sellable quantity.
    ''' </summary>
    Public Function CheckOrderData _
        (ByRef pvPayAdjustAmt As Decimal, _
         ByRef pvAmtIA As Decimal, _
         ByRef pvNoServiceAmt As Decimal, _
         ByRef pvAmt_NP As Decimal) As Object
        On Error GoTo ErrorHandler
        Dim lvRet As Object = False

        ' Outputs are reset first, so a False result leaves sums from the rows before the failing
        ' one.
        pvPayAdjustAmt = 0
        pvAmtIA = 0
        pvNoServiceAmt = 0
        pvAmt_NP = 0
        Dim lvRow As Integer
        Dim lvRemark As String
        Dim lvItemName As String
        Dim lvKPType As String
        Dim lvItemType As String
        Dim lvPrice As Decimal
        Dim lvQty As Decimal
        Dim lvAmt As Decimal
        Dim lvTotalAmt As Object = 0
        Dim lvTempAmtPP As Object = 0
        Dim lvTempPriceType As Object = 0
        Dim lvTempAmtDO As Object = 0
        Dim lvPriceType As String
        Dim lvICFlag As Object = False
        Dim lvDiscount As Object = 0
        Dim lvAvailQty As Integer
        Dim lvItemDscp As String
        Dim lvTypeNo As Object
        Dim lvICAmt As Decimal

        Dim lvPayAmt_IC As Object = 0
        mvIC_ADDAMT = 0
        mvIC_DEDUCT = 0
        ' Row 0 is the header, so data rows run from 1 to Rows - 1.
        For lvRow = 1 To fgTmp.Rows - 1
            lvItemName = fgTmp.Item(lvRow, FGTMP_ItemName)
            lvItemType = fgTmp.Item(lvRow, FGTMP_ItemType)
            lvPriceType = fgTmp.Item(lvRow, FGTMP_PriceType)
            lvPrice = ValFS(fgTmp.Item(lvRow, FGTMP_Price))
            lvAmt = ValFS(fgTmp.Item(lvRow, FGTMP_Amt))
            lvQty = ValFS(fgTmp.Item(lvRow, FGTMP_Qty))
            lvAvailQty = CInt(ValFS(fgTmp.Item(lvRow, FGTMP_AvailQty)))
            lvRemark = fgTmp.Item(lvRow, FGTMP_DelMark)
            lvKPType = fgTmp.Item(lvRow, FGTMP_KPType)

            '套餐有時會出現 S1, S2, SN, SX 各一筆
            '   若有出現 S1, SN, 不用管 S2, SX
            Select Case lvItemType
                Case "S1", "SN"
                Case "S2", "SX"
                    lvTempAmtPP = lvTempAmtPP + lvPrice
                Case "DO"
                    lvTempAmtDO = lvTempAmtDO + lvPrice
                Case "NP", "ND"

                    ' NP/ND amounts are added as they stand, so a negative amount lowers the
                    ' total.
                    pvAmt_NP = pvAmt_NP + (lvAmt)

                    '未收到: 金額

                Case Else
            End Select


            Select Case fgTmp.Item(lvRow, FGTMP_PriceCap)
                Case "S2", "SX"
                    lvICFlag = True
                    lvTempAmtPP = (lvTempAmtPP) + (lvPrice)
                Case Else
            End Select

            ' Only items with a positive sellable quantity are checked against the day's unclosed
            ' orders.
            If lvAvailQty > 0 Then
                lvTypeNo = fgTmp.Item(lvRow, FGTMP_TypeNo)
                If CheckAvailQty(lvTypeNo, lvItemName, lvAvailQty, lvQty) = False Then
                    GoTo ExitProc
                End If
            End If

            ' A note containing the takeout text marks the line as takeout for the service rule
            ' below.
            lvItemDscp = ""
            If InStr(fgTmp.Item(lvRow, FGTMP_ItemNote), _T("外帶", "")) > 0 Then
                lvItemDscp = _T("外帶", "")
            End If

            Select Case lvItemType
                ' These types never carry service charge. IA lines also count here, and their
                ' amount is negated into pvAmtIA, e.g. -100 adds 100.
                Case "NS", "NI", "SN", "SX", "EV"
                    pvNoServiceAmt = pvNoServiceAmt + (lvAmt)
                Case "IA"
                    pvNoServiceAmt = pvNoServiceAmt + (lvAmt)
                    pvAmtIA = pvAmtIA - (lvAmt)

                Case Else
                    ' With mvTakeOutNS Y, every other line counts as exempt in area 90 or above or
                    ' at table 0; elsewhere only lines noted as takeout count.
                    If mvTakeOutNS = "Y" Then
                        If ValFS(msAreaNo) >= 90 Or ValFS(msTblNo) = 0 Then
                            pvNoServiceAmt = pvNoServiceAmt + (lvAmt)
                        ElseIf lvItemDscp = _T("外帶", "") Then
                            pvNoServiceAmt = pvNoServiceAmt + (lvAmt)
                        Else
                        End If
                    End If
            End Select

            '**不算錢的項目**************************
            If lvPrice < 0 Then
                ' A line with price -50 and amount -50 adds 50 here.
                pvPayAdjustAmt = pvPayAdjustAmt - (lvAmt)
            End If

            ' With an IC type set, a top-up line adds its amount when PriceType is N. Otherwise it
            ' adds the number read from the name's sixth character on times the quantity, e.g. 500
            ' there with Qty 2 adds 1000. Deduction lines add their amount.
            If gvICType <> "" Then
                If LeftFS(lvItemName, 4) = _T("IC加值", "") Then
                    If lvPriceType = "N" Then
                        mvIC_ADDAMT = mvIC_ADDAMT + lvAmt
                    Else
                        lvICAmt = ValFS(Mid(lvItemName, 6))
                        lvICAmt = lvICAmt * lvQty
                        mvIC_ADDAMT = mvIC_ADDAMT + lvICAmt
                    End If
                End If
                If LeftFS(lvItemName, 4) = _T("IC抵扣", "") Then
                    mvIC_DEDUCT = mvIC_DEDUCT + lvAmt
                End If
            End If
            '***************************************

        Next lvRow

        lvRet = True
        bmBase.DoEvents()

ExitProc:
        On Error Resume Next
        CheckOrderData = lvRet
        Exit Function

ErrorHandler:
        ErrorProc("fmAP03_CheckOrderData")
        Resume ExitProc

    End Function

    ''' <summary>
    ''' Returns False, after a message, when this quantity plus the quantity on all unclosed OrderI
    ''' lines of the same name would exceed the sellable quantity. For example, with 10 sellable and
    ''' 8 already ordered, 3 fails and 2 passes. Lines are matched by item name across all checks.
    ''' </summary>
    Function CheckAvailQty(ByVal pvTypeNo As String, _
                                   ByVal pvItemName As String, _
                                   ByVal pvAvailQty As Decimal, _
                                   ByVal pvQty As Decimal) As Boolean
        On Error GoTo ErrorHandler
        Dim lvRet As Boolean = False

        Dim oFitsRS As FitsRS
        Dim lvMsg As String
        Dim lvSQL As String
        Dim lvSumDrinkMe As Decimal

        lvSumDrinkMe = 0
        lvSQL = "Select Sum(Qty) as SumQty "
        lvSQL = lvSQL & " From OrderI"
        lvSQL = lvSQL & " Where Opdate is NULL"
        lvSQL = lvSQL & "  and ItemName = " & QuotStr(pvItemName, False)
        oFitsRS = goFC.Execute(lvSQL, 0)
        ' No rows or a NULL sum count as 0 already ordered.
        If oFitsRS.EOF = False Then
            lvSumDrinkMe = ValFS(oFitsRS.Item("SumQTy") & "")
        End If
        If (pvQty + lvSumDrinkMe) > pvAvailQty Then
            lvMsg = "" & pvItemName & _T(" 可售數量(", "") & pvAvailQty & ")" & vbCrLf
            lvMsg = lvMsg & _T("當日已點:", "") & lvSumDrinkMe & vbCrLf
            lvMsg = lvMsg & _T("本次要點:", "") & pvQty & vbCrLf
            lvMsg = lvMsg & vbCrLf
            lvMsg = lvMsg & _T("  !!超過可售數量!!", "")
            frmMsg.ShowMsg(lvMsg, "", False)
        Else
            lvRet = True
        End If

ExitProc:
        On Error Resume Next
        CheckAvailQty = lvRet
        Exit Function

ErrorHandler:
        ErrorProc("CheckAvailQty")
        Resume ExitProc
    End Function

    Sub CalcCheckAmt()
        On Error GoTo ErrorHandler

        Dim lvOrderAmt As Decimal
        Dim lvService As Decimal
        Dim lvTax As Decimal
        Dim lvDiscount As Decimal
        Dim lvCheckAmt As Decimal = 0
        lvCheckAmt = lvOrderAmt - lvDiscount + lvService + lvTax


ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("CalcCheckAmt")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Empties the grid to its header and zeroes the subtotal. fgTmp.Tag, the offset AddFgTmp uses
    ''' for list numbers, is reset too.
    ''' </summary>
    Sub ClearOrderALL()
        On Error GoTo ErrorHandler

        fgTmp.Tag = 0

        fgTmp.Rows = 1
        lblSubTotal.Text = ""
        lblSubTotal.Tag = 0

ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("ClearOrderALL")
        Resume ExitProc
    End Sub


    '''<summary>fmPayMent.vTotal</summary>
    Function getTotal() As Integer
        ' Returns the subtotal CalcTotal stored in the label's Tag; if the conversion fails the
        ' result stays 0.
        On Error Resume Next
        getTotal = lblSubTotal.Tag
    End Function

    ''' <summary>
    ''' Returns the grid's current row, or 0 after an error.
    ''' </summary>
    Function getFGTmpRow() As Integer
        On Error GoTo ErrorHandler

        getFGTmpRow = 0
        getFGTmpRow = (fgTmp.Row)

ExitProc:
        On Error Resume Next
        Exit Function

ErrorHandler:
        ErrorProc("getFGTmpRow")
        Resume ExitProc
    End Function

    'used in AddItem
    Sub SetItemNote(ByVal psItemNote As String)
        ' Appends a note to the current row with a dot, e.g. existing A plus B gives A.B. An empty
        ' note changes nothing, and the header row is never touched.
        On Error GoTo ErrorHandler

        Dim lvCurRow As Integer
        Dim lvNote As String

        With fgTmp
            lvCurRow = .Row
            If lvCurRow < 1 Then Exit Sub

            lvNote = .Item(lvCurRow, FGTMP_ItemNote)
            If lvNote = "" Then
                .Item(lvCurRow, FGTMP_ItemNote) = psItemNote
            Else
                If psItemNote = "" Then

                Else
                    .Item(lvCurRow, FGTMP_ItemNote) = (lvNote) & "." & (psItemNote)
                End If
            End If
        End With

ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("SetItemNote")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Removes the current line and recomputes the total. A set head (S1/SN) takes the S2/SX
    ''' components below it along, while a component alone cannot be removed. Afterwards every
    ''' ListNo is renumbered 1 to n.
    ''' </summary>
    Sub ClearOrderItem()
        On Error GoTo ErrorHandler


        Dim lvCurRow As Integer
        Dim lvMsg As String

        With fgTmp
            lvCurRow = .Row
            If lvCurRow < 1 Then GoTo ExitProc

            Select Case .Item(lvCurRow, FGTMP_ItemType)
                Case "S1", "SN"
                    ' 刪除自己
                    .RemoveItem(lvCurRow)
                    ' After a removal the next row moves up into lvCurRow. The loop therefore
                    ' keeps deleting at the same index until a non-component row or the end of the
                    ' grid.
                    bmBase.DoEvents()

                    ' 刪除下面連帶的附餐
                    While lvCurRow <= .Rows - 1
                        Select Case .Item(lvCurRow, FGTMP_ItemType)
                            Case "S2", "SX"
                                ' 刪除附餐, 到找不到附餐為止.
                                .RemoveItem(lvCurRow)
                                bmBase.DoEvents()
                            Case Else
                                Exit While
                        End Select
                    End While

                Case "S2", "SX"
                    lvMsg = "附餐項無法單獨刪除, 請刪除套餐項, 或清除重點"
                    frmMsg.ShowMsg(lvMsg, "", False)
                    GoTo ExitProc
                Case Else
                    '刪除其他項目
                    .RemoveItem(lvCurRow)
                    bmBase.DoEvents()
            End Select

            ' 調整所有項目的 ID(Item(x, 0))
            For lvCurRow = 1 To .Rows - 1
                .Item(lvCurRow, FGTMP_ListNo) = lvCurRow
            Next

            Call CalcTotal()
        End With

ExitProc:
        On Error Resume Next
        Me.BringToFront()
        Exit Sub

ErrorHandler:
        ErrorProc("ClearOrderItem")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Resets the whole sale. It clears the given grid and this form's grid, the POS file, remark,
    ''' pay type, cash counters, subtotal, message and table. It then hides this form and fmAVM03,
    ''' shows the welcome form and restarts the clock.
    ''' </summary>
    Sub ClearWorkData(ByRef pFG As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
        On Error GoTo ErrorHandler
        Dim lvMsg As String = ""
        Dim lvQuestion As String = ""

        pFG.Rows = 1

        ClearPOSONfile()
        ORDERH_REMARK = ""

        PAY_TYPE = ""
        ACCEPT_BILL = 0
        ACCEPT_COIN = 0
        PAY_BILL = 0
        PAY_COIN = 0
        IN_50 = 0
        IN_10 = 0
        IN_05 = 0
        IN_01 = 0
        OUT_50 = 0
        OUT_10 = 0
        OUT_05 = 0
        OUT_01 = 0
        fgTmp.Tag = 0
        fgTmp.Rows = 1
        lblSubTotal.Text = ""
        lblSubTotal.Tag = 0
        lblMsg.Text = ""
        lblMsg.Visible = False

        msTblName = ""
        msAreaNo = ""
        msTblNo = ""
        gsBNo = ""
        gTimeEnable = False
        Me.Hide()
        fmAVM03.Hide()
        fmWelcome.ShowForm()
        Timer1.Enabled = True


ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("ClearWorkData")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Finishes a paid sale in this order: validate the table and lines, build the check, save the
    ''' order lines through SaveNewOrder, add the check, issue the invoice when gbPrintInv is True,
    ''' then print the bill. It returns True once the bill step is reached; invoice and printer
    ''' problems are shown but do not change the result.
    ''' </summary>
    Function SaveOrderCheck() As Boolean
        On Error GoTo ErrorHandler
        '計算
        '寫入資料庫
        '列印
        Dim lvSeqNo As Integer
        Dim lvRet As Boolean
        Dim lvCardNo As String
        Dim lvBillPrinter As String
        Dim lvPrinterIP As String
        Dim lvPrinter As String
        Dim lvMsg As String = ""
        Dim lvMsg2 As String
        Dim lvNextNo As String = ""
        lvRet = False

        If msTblName = "" Then
            lvMsg = _T("請先選擇桌號...", "")
            frmMsg.ShowMsg(lvMsg, "", False)
            GoTo ExitProc
        End If

        If fgTmp.Rows <= 1 Then
            lvMsg = _T("請先點菜...", "")
            frmMsg.ShowMsg(lvMsg, "", False)
            GoTo ExitProc
        End If

        Dim oCheck As New OCHECK

        bmBase.DoEvents()
        lvCardNo = ""

        oCheck.CheckDate = gOPDate

        ' Takes the next CK sequence for the business date. A failure stops the sale before
        ' anything is written.
        If goFC.GetNextXXNo("CK", gvNoByDate, lvSeqNo, lvNextNo) = False Then
            lvMsg = _T("取號錯誤", "")
            frmSure.ShowMsg(lvMsg, "", True)
            GoTo ExitProc
        End If

        If miCheckNoBase > 0 Then
            lvSeqNo = lvSeqNo + miCheckNoBase
        End If

        ' msCHECKID takes the last two characters of the POS id; a shorter id leaves its previous
        ' value.
        If gPOSID.Length >= 2 Then  '取後2碼
            msCHECKID = RightFS(gPOSID, 2)
        End If
        ' Check number = gvNoByDate from its third character + msCHECKID + four-digit sequence.
        ' For example, NN1234, POS id P03 and sequence 7 give 1234030007.
        oCheck.CheckNo = Mid(gvNoByDate, 3) & msCHECKID & Format(lvSeqNo, "0000")

        oCheck.BillTime = Format(Now, "HH:mm")
        oCheck.Tax = 0
        ' OrderAmt is the grid subtotal. The check amount is OrderAmt less CHK_DISCOUNT, charged
        ' entirely as cash unless changed below.
        oCheck.OrderAmt = lblSubTotal.Tag
        oCheck.Discount = CHK_DISCOUNT
        oCheck.CheckAmt = (oCheck.OrderAmt) - (oCheck.Discount)

        oCheck.VIPNO = ""
        oCheck.CustTotal = "1"
        oCheck.Remark = ""
        oCheck.UserID = gUserID

        oCheck.POSID = gPOSID
        oCheck.StoreID = gStoreID
        oCheck.CashAmt = oCheck.CheckAmt
        '20190113 增加v_GCheck_General_S11 視界資料需要
        If gsGCNTPOS = "Y" Then
            oCheck.OPDate = ""
        Else
            oCheck.OPDate = gOPDate
        End If
        oCheck.ShiftID = "M"
        oCheck.ShiftName = "AVM"

        ' The payment hardware's cash counters are stored in spare check fields.
        oCheck.PrePayAmt = ACCEPT_BILL
        oCheck.DOAmt = ACCEPT_COIN
        oCheck.RoomAmt = PAY_BILL
        oCheck.MiscAmt = PAY_COIN
        oCheck.CustCount01 = OUT_01
        oCheck.CustCount02 = OUT_05
        oCheck.CustCount03 = OUT_10
        oCheck.CustCount04 = OUT_50

        ' Pay type 2 books OrderAmt under PayAmt2 and zeroes cash.
        If PAY_TYPE = "2" Or msPayType = "2" Then
            oCheck.PayAmt2 = oCheck.OrderAmt
            oCheck.CashAmt = 0
            oCheck.PayType = "2"
        End If
        '建立訂單, 先寫入資料表
        If SaveNewOrder(oCheck.CheckDate, lvSeqNo, oCheck.CheckNo, oCheck.BillTime) = False Then
            ' SaveNewOrder failed and rolled back, so no check row is added.
            lvMsg = _T("點單資料錯誤", "")
            frmSure.ShowMsg(lvMsg, "", True)
            WriteAPLog(App.EXEName, "SaveOrderCheck", "SaveNewOrder Error", Nothing)
            GoTo ExitProc
        End If

        '******************************************************************************

        If oCheck.AddNew(goFC) = False Then
            lvMsg = _T("新增帳單失敗", "")
            frmMsg.ShowMsg(lvMsg, "", False)
            GoTo ExitProc
        End If

        Dim lvLastInvNo As String
        Dim lvNextInvNo As String
        If gbPrintInv = True Then    '收帳下傳後, 設的印表機才有資料
            ' In AP7 mode ProcInvoice prints. Paper invoices then have their remaining numbers
            ' checked here, because ProcInvoice handles an exhausted range only for e-invoices.
            If mbInvE_AP7 = True Then

                ProcInvoice(oCheck, msChangeMsg, msInvBNo, msEDC_CardNo, "", "", "", "")
                lvLastInvNo = GetSetting("BK3", "IP", "NextInvNo")
                If gvInvE = "Y" Then
                    ' ProcInvoice has already taken the next range or asked for it.
                ElseIf lvLastInvNo = "" Then
                    If ChangeNextInvNo() = False Then
                        mvPrintInvoice = "N"
                    End If
                    StartProg("InvPost.exe", "", 0)
                    lvMsg = "發票號碼用完了, 系統取號中, 請等待20秒後再進行作業"
                    frmMsg.ShowMsg(lvMsg, 20, True)
                Else
                    If CheckInvNOBENext() = True Then
                        StartProg("InvPost.exe", "", 0)
                    End If
                End If
            Else
                ' Otherwise the BKInvoice component prints. The connection string and user id are
                ' written to the settings before PrintInv is called.
                Dim objBKInvoice As BKInvoice
                objBKInvoice = New BKInvoice
                objBKInvoice.CheckNo = oCheck.CheckNo
                objBKInvoice.BNo = msInvBNo
                objBKInvoice.CardNo = lvCardNo
                objBKInvoice.VIPNo = ""
                objBKInvoice.ProcMsg = msChangeMsg
                SaveSetting("ID_KIT", "ADOCntStr", "AP7", gCntStr)
                SaveSetting("SYS", "ID", "UserID", gUserID)
                If objBKInvoice.PrintInv() = False Then
                    lvMsg = _T("發票列印錯誤:", "") & objBKInvoice.ErrorMsg
                    WriteLog(lvMsg)
                    frmMsg.ShowMsg(lvMsg, "", False)
                Else
                    ' After a successful e-invoice print, the same range handling follows as at
                    ' the end of ProcInvoice.
                    Select Case gvInvE
                        Case ""
                        Case "Y"
                            lvNextInvNo = GetSetting("BK3", "IP", "NextInvNo")
                            If lvNextInvNo = "" Then
                                If ChangeNextInvNo() = False Then

                                End If
                                StartProg("InvPost.exe", "", 0)
                                lvMsg = "發票號碼用完了, 系統取號中, 請等待20秒後再進行作業"
                                WriteLog(lvMsg)
                                frmMsg.ShowMsg(lvMsg, 20, True)
                            Else
                                If CheckInvNOBENext() = True Then
                                    StartProg("InvPost.exe", "", 0)
                                End If
                            End If
                        Case Else
                    End Select
                End If
            End If

        End If

        bmBase.DoEvents()

        lvMsg = ""
        lvBillPrinter = ""
        ' Mode U prints the bill in 58 mm format on the BillPrinter setting, when one is set.
        Select Case gsAVMMODE
            Case "U"
                lvBillPrinter = GetSetting("AP7", "KP", "BillPrinter")
            Case Else
        End Select

        lvMsg2 = ""
        ' If a kitchen printer IP is set but unreachable, the warning is passed to the bill call
        ' and shown afterwards.
        lvPrinterIP = getIni("CheckPrinterIP")
        If lvPrinterIP <> "" Then
            If CheckNetPrinter(lvPrinterIP, lvMsg2) = False Then
                WriteLog("CheckPrinterIP: " & lvMsg2)
                If lvMsg = "" Then
                    lvMsg = _T("無法連線廚房出單, 請通知櫃台!!", "")
                Else
                    lvMsg = lvMsg & vbCrLf & _T("無法連線廚房出單, 請通知櫃台!!", "")
                End If
            End If
        End If

        If gsAVMMODE = "U" Then
            If lvBillPrinter <> "" Then
                Call frmTM88.PrintCheck58mm(lvBillPrinter, oCheck.CheckNo, "", "")
            End If
        Else
            lvPrinter = GetSetting("BK3", "IP", "WP-K650")
            If lvPrinter = "Y" Then
                frmTM88.PrintCheck_K650(oCheck.CheckNo, msChangeMsg, gsAVM_PRN_PORT, lvMsg)
            Else
                frmTM88.AVM_PrintCheck(oCheck.CheckNo, msChangeMsg, gsAVM_PRN_PORT, lvMsg)
            End If
        End If

        If lvMsg <> "" Then
            frmMsg.ShowMsg(lvMsg, 7, False)
        End If

        Me.Show()

        lvRet = True

ExitProc:
        On Error Resume Next
        SaveOrderCheck = lvRet
        Exit Function

ErrorHandler:
        ErrorProc("SaveOrderCheck")
        Resume ExitProc
    End Function

    ''' <summary>
    ''' Writes the order header and one ORDERI row per new grid line inside one transaction, then
    ''' sends the kitchen, label and pack slips. beContinue2 is True while the transaction is open,
    ''' so any failure reaching ExitProc rolls back; it is cleared right after the commit.
    ''' </summary>
    Private Function SaveNewOrder(ByVal psOrderDate As String, ByVal piSeqNo As Integer, _
                                  ByVal psCheckNo As String, ByVal psBillTime As String) As Boolean
        On Error GoTo ErrorHandler

        Dim beContinue1 As Boolean
        Dim beContinue2 As Boolean
        Dim lvSeqNo As Integer
        Dim lvRet As Boolean
        Dim lvMsg As String = ""
        Dim lvNextNo As String = ""
        '儲存訂單資料
        Dim oOrderH As New ORDERH
        Dim oOrderI As New ORDERI
        Dim lvRow As Integer
        Dim lvRNo As Integer
        Dim lvPrinter As String
        Dim lvOK_Printer As Object
        Dim lvOB_Printer As String
        Dim lvPackPrinter As String
        Dim lvActTime As Object
        lvRet = False
        lvSeqNo = piSeqNo
        ' Customer S11 takes its own sequence, which replaces the one passed in for OrderPID and
        ' TblSeq.
        If gsAVM_CUST = "S11" Then
            If goFC.GetNextXXNo("9100", gvNoByDate, lvSeqNo, lvNextNo) = False Then
                lvMsg = _T("取號錯誤", "")
                frmSure.ShowMsg(lvMsg, "", True)
                GoTo ExitProc
            End If
        End If

        oOrderH.OrderDate = psOrderDate
        oOrderH.CheckNo = psCheckNo

        oOrderH.BillTime = psBillTime
        oOrderH.AreaNo = CInt(Val(msAreaNo))
        oOrderH.TblNo = CInt(Val(msTblNo))
        oOrderH.TblName = msTblName

        oOrderH.OrderAmt = lblSubTotal.Tag
        oOrderH.CustTotal = "1"

        oOrderH.Remark = ORDERH_REMARK
        oOrderH.ServID = "AVM"
        oOrderH.CustCount01 = IN_01
        oOrderH.CustCount02 = IN_05
        oOrderH.CustCount03 = IN_10
        oOrderH.CustCount04 = IN_50

        oOrderH.StoreID = gStoreID
        oOrderH.UserID = gUserID
        oOrderH.POSID = gPOSID

        '20190113 增加v_GCheck_General_S11 視界資料需要
        If gsGCNTPOS = "Y" Then
            oOrderH.OPDate = ""
        Else
            oOrderH.OPDate = psOrderDate
        End If

        beContinue1 = False
        ' OrderPID is the table name, a dash and the sequence, e.g. T5-12. The slip printers below
        ' select the order by it.
        oOrderH.OrderPID = msTblName & "-" & lvSeqNo

        oOrderH.TblSeq = lvSeqNo
        beContinue1 = True

        ' The header and all lines are committed together or not at all.
        goFC.BeginTrans()
        beContinue2 = True

        If beContinue1 = True Then
            If oOrderH.AddNew(goFC) = False Then GoTo ExitProc
        End If

        oOrderI.OPDate = ""                  '未開發票: ProcInvoice 取 OPDate is NULL 的明細
        ' One ORDERI object is reused: shared fields are set once here, and per-line fields are
        ' overwritten on each row.
        oOrderI.RefCheckNo = oOrderH.CheckNo
        oOrderI.OrderPID = oOrderH.OrderPID
        oOrderI.TblName = oOrderH.TblName
        oOrderI.OrderDate = oOrderH.OrderDate
        oOrderI.TblSeq = lvSeqNo
        oOrderI.POSID = gPOSID
        oOrderI.OrderUserID = gUserID
        oOrderI.StoreID = oOrderH.StoreID

        '廚房單出單時間
        oOrderI.OrderTime = DateTime.Now.ToString("HH:mm:ss")

        For lvRow = 1 To fgTmp.Rows - 1
            lvRNo = ValFS(fgTmp.Item(lvRow, FGTMP_RNo))
            ' Lines with a non-zero RNo are skipped. Each saved line is marked -1 so a later call
            ' does not write it again.
            If lvRNo <> 0 Then
                Continue For
            End If

            oOrderI.ListNo = ValFS(fgTmp.Item(lvRow, FGTMP_ListNo))
            oOrderI.TypeNo = CInt(Val(fgTmp.Item(lvRow, FGTMP_TypeNo)))

            oOrderI.ListNo = CLng(Val(fgTmp.Item(lvRow, FGTMP_ListNo)))

            oOrderI.ItemName = fgTmp.Item(lvRow, FGTMP_ItemName)
            oOrderI.ItemType = fgTmp.Item(lvRow, FGTMP_ItemType)
            oOrderI.Price = fgTmp.Item(lvRow, FGTMP_Price)
            oOrderI.Qty = fgTmp.Item(lvRow, FGTMP_Qty)
            oOrderI.Amt = fgTmp.Item(lvRow, FGTMP_Amt)

            oOrderI.PriceType = fgTmp.Item(lvRow, FGTMP_PriceType)
            oOrderI.PriceCap = fgTmp.Item(lvRow, FGTMP_PriceCap)
            oOrderI.KPort = "P" & fgTmp.Item(lvRow, FGTMP_KPType)
            oOrderI.RefKPType = fgTmp.Item(lvRow, FGTMP_KPType)
            oOrderI.Remark = fgTmp.Item(lvRow, FGTMP_ItemNote)
            oOrderI.DelMark = fgTmp.Item(lvRow, FGTMP_DelMark)
            oOrderI.ServType = ""
            oOrderI.ItemCode = fgTmp.Item(lvRow, Fgtmp_ItemCode)
            ' A line is takeout when its note starts with the takeout text, the area is 90 or
            ' above, or the table name starts with the takeout or delivery text.
            If LeftFS(oOrderI.Remark, 2) = _T("外帶", "") Then
                oOrderI.ServType = _T("外帶", "")
            Else
                If Val(oOrderH.AreaNo) >= 90 Then
                    oOrderI.ServType = _T("外帶", "")
                Else
                    Select Case LeftFS(oOrderH.TblName, 2)
                        Case _T("外帶", ""), _T("外送", "")
                            oOrderI.ServType = "外帶"
                        Case Else
                    End Select
                End If
            End If

            If oOrderI.AddNew(goFC) = True Then
                fgTmp.Item(lvRow, FGTMP_ServType) = oOrderI.ServType
                fgTmp.Item(lvRow, FGTMP_RNo) = -1
            Else
                GoTo ExitProc
            End If

        Next

        goFC.CommitTrans()
        beContinue2 = False

        ' ListNo still holds the last saved line's number, or 0 when no line was saved. In that
        ' case the result is False, although the header has already been committed.
        If oOrderI.ListNo < 1 Then
            lvRet = False
            GoTo ExitProc
        End If

        ' Each printer setting left empty skips its slip.
        lvPrinter = GetSetting("AP7", "KP", "OrderPrinter")
        Select Case lvPrinter
            Case ""
            Case Else
                Call frmTM88.PrintOrderS1(oOrderH.OrderPID, oOrderI.OrderTime, lvPrinter, "", gOPDate, Nothing)
        End Select

        lvOK_Printer = GetSetting("AP7", "KP", "OK_Printer")
        Select Case lvOK_Printer
            Case ""

            Case Else
                Call frmTM88.Print_KList(oOrderH.OrderPID, oOrderI.OrderTime, lvOK_Printer, False, gOPDate, Nothing)
                bmBase.DoEvents()

        End Select


        lvOB_Printer = GetSetting("AP7", "KP", "OB_Printer")
        Select Case lvOB_Printer
            Case ""
            Case Else
                Call frmTM88.Print_KList(oOrderH.OrderPID, oOrderI.OrderTime, lvOB_Printer, True, gOPDate, Nothing)
                bmBase.DoEvents()
        End Select

        ' gvPrintPackALL Y passes an empty time to the pack slip instead of this save's order
        ' time.
        If gvPrintPackALL = "Y" Then
            lvActTime = ""
        Else
            lvActTime = oOrderI.OrderTime
        End If

        lvPackPrinter = GetSetting("AP7", "KP", "PackPrinter")
        Select Case lvPackPrinter
            Case ""
            Case Else
                Call frmTM88.PrintPack(oOrderH.OrderPID, lvActTime, lvPackPrinter)
        End Select
        lvRet = True

ExitProc:
        On Error Resume Next
        If beContinue2 = True Then
            goFC.RollbackTrans()
        End If

        SaveNewOrder = lvRet
        Exit Function

ErrorHandler:
        ErrorProc("SaveNewOrder")
        Resume ExitProc

    End Function

    ''' <summary>
    ''' Adds one menu item to the grid. It loads the item with its type, asks quantity and note,
    ''' forces a flavour when required, and checks the time window and suspension. It then applies
    ''' the type discount, picks the first offered price level and appends the row, running the set
    ''' picker for set heads. Finally it updates the total and echoes name, quantity and amount to
    ''' pFG.
    ''' </summary>
    Sub AddOrderTmp(ByVal piTypeNo As Integer, ByVal psItemName As String, ByRef pFG As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
        On Error GoTo ErrorHandler

        Dim lvQty As Decimal
        Dim lvDiscount As Integer
        Dim oItemRS As FitsRS
        Dim lvAvailTime As String       'AvailTime如 0800/1000
        Dim lvUndo As String
        Dim lvItemCode As String
        Dim lvAddText As String
        Dim lvMsg As String = ""
        Dim lvAddItemNote As String
        Dim lvOpenType As String
        Dim lvInputQty As String
        Dim lvForeign As String = ""
        Dim uItem As OrderItem
        Dim lvOption_Item As List(Of String)
        Dim oNoteRS As FitsRS

        goFC.SQL = "SELECT t.TypeName, t.Price1Cap,t.Price2Cap,t.Price3Cap, t.Discount, i.*  " & _
                   "From MENUITEM i LEFT JOIN MENUTYPE t On  i.TypeNo = t.TypeNo " & _
                   " WHERE i.TypeNo = " & piTypeNo & " and i.Itemname = " & QuotStr(psItemName, False)

        ' No row means the item was removed from the menu since the screen was built.
        oItemRS = goFC.Execute("", 0)
        If oItemRS.EOF Then
            lvMsg = _T("本品項已經被刪除了,請跳出POS收銀作業,重新進入!", "")
            frmSure.ShowMsg(lvMsg, "", True)
            Exit Sub
        End If

        lvInputQty = "1"
        lvAddItemNote = ""

        lvItemCode = oItemRS!ItemCode & ""

        uItem.ItemName = oItemRS!ItemName
        uItem.TypeNo = oItemRS!TypeNo
        uItem.Remark = oItemRS!Remark
        uItem.ItemCode = oItemRS!ItemCode
        uItem.CtrlFlag = oItemRS!CtrlFlag
        uItem.KPType = oItemRS!KPtype
        uItem.ItemType = oItemRS!ItemType
        uItem.Price1 = CDec(oItemRS!Price1)
        ' A KPType starting with a dash marks the item as suspended.
        If LeftFS(uItem.KPType, 1) = "-" Then
            lvMsg = "本品項已暫停銷售"
            frmMsg.ShowMsg(lvMsg, "", False)
            Exit Sub
        End If
        '只要KPType =='AN' or remark == 'AN' 都要問是否要數量.
        If uItem.Remark = "AN" Or uItem.CtrlFlag = "AN" Then
            lvUndo = "AN"
        Else
            lvUndo = ""
        End If

        ' fmItem.ShowInput returns quantity and note by reference; cancelling adds nothing.
        If fmItem.ShowInput(lvInputQty, lvAddItemNote, piTypeNo, psItemName, lvItemCode, lvUndo, uItem.Price1) = False Then
            Exit Sub
        End If

        uItem.ItemNote = lvAddItemNote
        lvQty = ValFS(lvInputQty)

        '選到Undo=AN且沒有口味時一定要選口味, 按取消按鈕後則不加入.
        If lvUndo = "AN" And lvAddItemNote = "" Then
            ' Notes for this item are looked up under types above 1000 by remark. If there are
            ' none, every note of the item's own type except those marked POS is offered.
            bmADODB.vSQL = "Select * from menunote"
            bmADODB.vSQL = bmADODB.vSQL & " where TypeNo > 1000 and remark = " & QuotStr(psItemName, False)
            bmADODB.vSQL = bmADODB.vSQL & " order by typeno, listno"
            oNoteRS = goFC.Execute(bmADODB.vSQL, 0)

            '若沒有定義附餐用口味, 則把該類別的所有口味選項全放在這,做為必點項
            If oNoteRS.EOF = True Then

                bmADODB.vSQL = "Select * from menunote"
                bmADODB.vSQL = bmADODB.vSQL & " where TypeNo = " & piTypeNo
                bmADODB.vSQL = bmADODB.vSQL & " and not ( remark like '%POS%'  ) "
                bmADODB.vSQL = bmADODB.vSQL & " order by listno"
                oNoteRS = goFC.Execute(bmADODB.vSQL, 0)

            End If

            lvOption_Item = New List(Of String)
            Do While oNoteRS.EOF = False
                lvOption_Item.Add(oNoteRS!ItemNote & "")
                oNoteRS.MoveNext()
            Loop

            ' An empty option list skips the choice. Cancelling the picker adds nothing; a picked
            ' note goes before any note typed earlier.
            If lvOption_Item.Count > 0 Then
                lvAddItemNote = ""
                If fmPickBtn.ShowPick(lvAddItemNote, _T("請指定口味(必選)", ""), lvOption_Item) = False Then
                    Exit Sub
                End If
                If uItem.ItemNote = "" Then
                    uItem.ItemNote = lvAddItemNote
                Else
                    uItem.ItemNote = lvAddItemNote & "." & uItem.ItemNote
                End If
            End If
        End If

        lvAvailTime = oItemRS.Item("AvailTime")

        lvOpenType = UCase(oItemRS.Item("OpenCode"))
        lvDiscount = CInt(Val(oItemRS.Item("Discount")))
        uItem.Price1 = CDec(oItemRS!Price1)
        uItem.Price2 = CDec(oItemRS!Price2)
        uItem.Price3 = CDec(oItemRS!Price3)
        uItem.Price1Cap = oItemRS!Price1Cap
        uItem.Price2Cap = oItemRS!Price2Cap
        uItem.Price3Cap = oItemRS!Price3Cap
        uItem.DelMark = ""
        ' Price level 1 is the default; the 0.01 checks below skip levels that are not offered.
        uItem.Price = uItem.Price1
        uItem.PriceCap = uItem.Price1Cap
        uItem.PriceType = "1"
        uItem.Qty = lvQty
        uItem.AvailQty = CInt(ValFS(oItemRS!AvailQty))

        '檢查 可售時段
        If lvAvailTime <> "" Then
            ' OrderTimeCheck has already shown its message when it returns False.
            If OrderTimeCheck(lvAvailTime) = False Then
                Exit Sub
            End If
        End If

        '------------------------------------------------
        If Mid(uItem.KPType, 1, 1) = "-" Then
            lvMsg = _T("本品項已暫停出售...", "")
            frmSure.ShowMsg(lvMsg, "", True)
            Exit Sub
        End If

        '-------- 折扣價格
        If lvDiscount > 0 And lvDiscount < 100 Then
            ' A type discount of 1 to 99 percent rounds each offered price half up. For example,
            ' 125 at 85 becomes Int(106.25 + 0.5) = 106, while prices of 0.01 keep that marker.
            If uItem.Price1 <> 0.01D Then
                uItem.Price1 = Int(uItem.Price1 * (lvDiscount / 100) + 0.5)
                uItem.Price = uItem.Price1
            End If
            If uItem.Price2 <> 0.01D Then uItem.Price2 = Int(uItem.Price2 * (lvDiscount / 100) + 0.5)
            If uItem.Price3 <> 0.01D Then uItem.Price3 = Int(uItem.Price3 * (lvDiscount / 100) + 0.5)

        End If

        If uItem.Price1 = 0.01D Then           '價格為0.01,改找price2 ,再找不到才到price3
            If uItem.Price2 <> 0.01D Then
                uItem.Price = uItem.Price2
                uItem.PriceType = "2"
                uItem.PriceCap = uItem.Price2Cap
            Else
                If uItem.Price3 <> 0.01D Then
                    uItem.Price = uItem.Price3
                    uItem.PriceType = "3"
                    uItem.PriceCap = uItem.Price3Cap
                End If
            End If

        End If

        ' The amount uses the chosen level's price after discount.
        uItem.Amt = uItem.Price * uItem.Qty

        '-- 將新增點用的欄位排除在外
        Select Case uItem.CtrlFlag
            Case "WS"
            Case "BR"
            Case "QQ"
        End Select
        Select Case uItem.ItemType
            ' A set head opens fmSetAuto on the new row to add its components. Cancelling removes
            ' the head through ClearOrderItem, which acts on the current row set just above.
            Case "S1", "SN"
                Call AddFgTmp(uItem, 0)
                fgTmp.Row = fgTmp.Rows - 1

                If fmSetAuto.ShowForm(uItem.TypeNo, _
                                      uItem.ItemName, _
                                      uItem.Qty, _
                                      fgTmp) = False Then
                    Call ClearOrderItem()
                    Exit Sub
                End If
            Case Else
                Call AddFgTmp(uItem, 0)
                fgTmp.Row = fgTmp.Rows - 1

        End Select

        CalcTotal()
        lvAddText = uItem.ItemName & vbTab & uItem.Qty & vbTab & (uItem.Amt)
        pFG.AddItem(lvAddText)

        ' Scrolls so the newest line is in view.
        If fgTmp.RowIsVisible(fgTmp.Rows - 1) = False Then
            fgTmp.TopRow = fgTmp.Rows - 1
        End If
        Me.SendToBack()
ExitProc:
        On Error Resume Next

        Exit Sub

ErrorHandler:
        ErrorProc("AddOrderTmp")
        Resume ExitProc

    End Sub

    ''' <summary>
    ''' Sets both the argument and CHK_DISCOUNT to the subtotal less the subtotal at the discount
    ''' percentage, rounded half up. The percentage defaults to 95 and AVM_Discount overrides it
    ''' when positive. For example, a subtotal of 250 at 95 gives 250 - 238 = 12.
    ''' </summary>
    Sub AddAutoDiscount(ByRef piAutoDiscount As Integer)
        On Error GoTo ErrorHandler
        Dim lvDisc As Integer
        Dim lvD_Percent As Integer
        Dim lvMsg As String = ""
        Dim lvMsgOut As String = ""
        lvD_Percent = 95
        If miAVM_Discount > 0 Then
            lvD_Percent = miAVM_Discount
        End If

        ' Only 51 to 99 percent give a discount; any other value sets it to 0.
        If lvD_Percent <= 50 Or lvD_Percent >= 100 Then
            lvDisc = 0
            piAutoDiscount = lvDisc
            CHK_DISCOUNT = lvDisc
        Else
            '優化畸零
            lvDisc = lblSubTotal.Tag - Int(lblSubTotal.Tag * (lvD_Percent / 100) + 0.5)
            piAutoDiscount = lvDisc
            CHK_DISCOUNT = lvDisc
        End If

ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("AddAutoDiscount")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Returns True when the item may be ordered now; on False a message has already been shown.
    ''' [DC] followed by weekday digits checks the business date's weekday, counting Monday as 1 to
    ''' Sunday as 7, e.g. [DC]135 allows Monday, Wednesday and Friday. Any other value is a list of
    ''' time ranges.
    ''' </summary>
    Function OrderTimeCheck(ByVal psAvailTime As String) As Object
        On Error GoTo ErrorHandler

        Dim lvOK As Boolean
        Dim lvR As Object = False
        Dim lvMsg As String = ""
        Dim lvMsgOut As String = ""
        Dim lvScope() As String
        Dim lvAvailValOfBegin As String
        Dim lvAvailValOfEnd As String
        Dim lvComputer_Now As String
        Dim lvIdx As Object
        ' A weekday list is checked by digit lookup, with no time window.
        If LeftFS(psAvailTime, 4) = "[DC]" Then
            Dim lvAvailWeekDay As String
            Dim lvNowWeek As String
            lvAvailWeekDay = Mid(psAvailTime, 5)
            lvNowWeek = CStr(DateAndTime.Weekday(CDate(gOPDate), FirstDayOfWeek.Monday))
            If InStr(1, lvAvailWeekDay, lvNowWeek) < 1 Then
                lvMsg = "本品項可點日期:" & psAvailTime & vbCrLf & "請檢查設定."
                frmMsg.ShowMsg(lvMsg, "", False)
            Else
                lvR = True
            End If
            GoTo ExitProc
        End If

        ' Ranges are slash-separated and compared with the current time as HHMM text. The first
        ' range that matches is enough.
        lvScope = Split(psAvailTime, "/")
        lvComputer_Now = FormatFS(CStr(Now), "hhmm")
        lvOK = False

        For lvIdx = 0 To UBound(lvScope)
            'Check Data Time 
            If Len((lvScope(lvIdx))) = 9 Then
                ' The first four and last four characters are begin and end. They compare
                ' correctly as strings because both are four digits.
                lvAvailValOfBegin = LeftFS((lvScope(lvIdx)), 4)

                lvAvailValOfEnd = RightFS((lvScope(lvIdx)), 4)

                'Begin time < End time
                If lvAvailValOfBegin < lvAvailValOfEnd Then
                    'now time  in  situation
                    If lvComputer_Now < lvAvailValOfBegin Or lvComputer_Now > lvAvailValOfEnd Then

                    Else
                        lvOK = True
                        Exit For
                    End If
                Else
                    ' An end before the begin wraps past midnight, so only times between end and
                    ' begin fail. For example, 2200-0200 accepts 2300 and 0100 but rejects 1200.
                    If lvComputer_Now < lvAvailValOfBegin And lvComputer_Now > lvAvailValOfEnd Then

                    Else
                        lvOK = True
                        Exit For
                    End If
                End If
            Else
                ' An entry that is not nine characters long is reported and skipped; the other
                ' entries may still match.
                lvMsg = _T("可點時間設定錯誤:", "") & (lvScope(lvIdx))
                frmMsg.ShowMsg(lvMsg, "", False)
            End If
        Next


        ' When no range matched, the allowed ranges are shown and the result stays False.
        If lvOK = False Then
            lvMsg = _T("本品項可點時段:", "") & psAvailTime & vbCrLf & _T("請檢查時間", "")
            frmMsg.ShowMsg(lvMsg, "", False)
        Else
            lvR = True
        End If

ExitProc:
        On Error Resume Next
        OrderTimeCheck = lvR
        Exit Function

ErrorHandler:
        ErrorProc("OrderTimeCheck")
        Resume ExitProc
    End Function

    ''' <summary>
    ''' Appends one grid row, or with piRow above 0 inserts it, built as a tab-separated string in
    ''' FGTMP column order. New lines get ListNo = Rows - fgTmp.Tag.
    ''' </summary>
    Private Sub AddFgTmp(ByVal puOrderItem As OrderItem, Optional piRow As Integer = 0)
        On Error GoTo ErrorHandler
        Dim lvOrderAmt As Decimal
        Dim lvQty As Decimal
        Dim lvTotalLine As Integer
        Dim lvMsg As String
        Dim lvListNo As String

        ' A Tag larger than the number of data rows only warns; the row is still added.
        lvTotalLine = CInt(ValFS(CStr(fgTmp.Tag)))

        If lvTotalLine > fgTmp.Rows - 1 Then
            lvMsg = _T("計數錯誤, 請重新進入系統", "")
            frmMsg.ShowMsg(lvMsg, "", False)
        End If

        '放在一樣的listno, 為了在刪單時要恢復可用數
        If puOrderItem.RNo > 0 Then
            ' Lines with RNo above 0 keep their stored ListNo, so the same number can be matched
            ' later.
            lvListNo = puOrderItem.ListNo
        Else
            lvListNo = fgTmp.Rows - lvTotalLine
        End If


        ' A numeric DelMark is a deleted quantity. For example, quantity 3, DelMark 1 and price 50
        ' show quantity 2 and amount 100.
        If ValFS(puOrderItem.DelMark) > 0 Then
            lvQty = ValFS(puOrderItem.Qty) - ValFS(puOrderItem.DelMark)
            lvOrderAmt = lvQty * ValFS(puOrderItem.Price)
        Else
            lvQty = puOrderItem.Qty : lvOrderAmt = puOrderItem.Amt
        End If

        lvListNo = lvListNo & vbTab & puOrderItem.ItemName
        lvListNo = lvListNo & vbTab & puOrderItem.PriceCap
        lvListNo = lvListNo & vbTab & lvQty
        lvListNo = lvListNo & vbTab & lvOrderAmt
        lvListNo = lvListNo & vbTab & puOrderItem.Price
        lvListNo = lvListNo & vbTab & puOrderItem.PriceType
        lvListNo = lvListNo & vbTab & puOrderItem.ItemType
        lvListNo = lvListNo & vbTab & puOrderItem.TypeNo
        lvListNo = lvListNo & vbTab & puOrderItem.KPType
        lvListNo = lvListNo & vbTab & puOrderItem.ItemNote
        lvListNo = lvListNo & vbTab & puOrderItem.DelMark
        lvListNo = lvListNo & vbTab & puOrderItem.Remark
        lvListNo = lvListNo & vbTab & puOrderItem.AvailQty
        lvListNo = lvListNo & vbTab & puOrderItem.ItemCode
        lvListNo = lvListNo & vbTab & puOrderItem.CtrlFlag
        lvListNo = lvListNo & vbTab & puOrderItem.Price1
        lvListNo = lvListNo & vbTab & puOrderItem.Price2
        lvListNo = lvListNo & vbTab & puOrderItem.Price3
        lvListNo = lvListNo & vbTab & puOrderItem.Price1Cap
        lvListNo = lvListNo & vbTab & puOrderItem.Price2Cap
        lvListNo = lvListNo & vbTab & puOrderItem.Price3Cap
        lvListNo = lvListNo & vbTab & puOrderItem.ServType
        lvListNo = lvListNo & vbTab & puOrderItem.RNo
        ' Only appended rows with RNo above 0 are greyed; inserted rows keep the default colour.
        If piRow > 0 Then
            fgTmp.AddItem(lvListNo, piRow)
        Else
            fgTmp.AddItem(lvListNo)
            If puOrderItem.RNo > 0 Then
                fgTmp.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, _
                           fgTmp.Rows - 1, 0, fgTmp.Rows - 1, fgTmp.Cols - 1) = Color.LightGray
            End If
        End If

ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("AddFgTmp")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Sums the Amt column over all data rows, trims the result with TrimAmtFS, shows it formatted
    ''' and keeps the number in lblSubTotal.Tag. getTotal, SaveOrderCheck, SaveNewOrder,
    ''' AddAutoDiscount and cmdPayCheck_Click all read that Tag.
    ''' </summary>
    Private Sub CalcTotal()
        On Error GoTo ErrorHandler

        Dim lvPlusAmt As Decimal
        Dim lvRow As Integer
        Dim lvMinusAmt As Decimal
        '---------------
        Dim lvSubTotal As Decimal
        Dim lvAmt As Decimal

        lvPlusAmt = 0
        lvMinusAmt = 0
        lvSubTotal = 0
        lvAmt = 0


        ' The row's Price sign decides whether its amount counts as a minus or a plus line.
        For lvRow = 1 To fgTmp.Rows - 1
            lvSubTotal = lvSubTotal + ValFS(fgTmp.Item(lvRow, FGTMP_Amt))
            lvAmt = fgTmp.Item(lvRow, FGTMP_Price)
            If lvAmt < 0 Then
                lvMinusAmt = lvMinusAmt + ValFS(fgTmp.Item(lvRow, FGTMP_Amt))
            Else
                lvPlusAmt = lvPlusAmt + ValFS(fgTmp.Item(lvRow, FGTMP_Amt))

            End If
        Next

        ' The trimmed value is both displayed and stored, so every later charge uses the same
        ' figure.
        lvSubTotal = TrimAmtFS(lvSubTotal)

        lblSubTotal.Text = Format(lvSubTotal, gAmtFmt)

        lblSubTotal.Tag = lvSubTotal

ExitProc:
        On Error Resume Next
        fgTmp.Focus()
        Exit Sub

ErrorHandler:
        ErrorProc("CalcTotal")
        Resume ExitProc

    End Sub

    ''' <summary>
    ''' Drops the whole sale through ClearWorkData, which also returns to the welcome form.
    ''' </summary>
    Private Sub cmdClearAll_Click(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler
        ' 確定后,回到 order 畫面
        Call ClearWorkData(fmAVM03.fgTmp)

ExitProc:
        On Error Resume Next
        fgTmp.Select()
        Exit Sub

ErrorHandler:
        ErrorProc("cmdClearAll_Click")
        Resume ExitProc
    End Sub


    ''' <summary>
    ''' Loads a prepared order. The entered number is matched against today's ship date and an
    ''' OrderNo ending with a dash and that number, and the first match is used. After the user
    ''' confirms, its lines are appended to the grid in ListNo order and the total recomputed.
    ''' </summary>
    Sub AddOrderMPO()
        On Error GoTo ErrorHandler
        Dim lvAddValue As Decimal
        Dim oFitsRS As FitsRS
        Dim oFitsRS2 As FitsRS
        Dim lvDisc As String
        Dim lvMPONo As String
        Dim lvMsg As String = ""
        Dim lvOrderAmt As String
        Dim lvCustName As String
        Dim lvPayedAmt As String
        Dim lvPayType As String
        Dim lvShipCustName As String
        Dim lvStatus1 As String
        Dim lvTel1 As String
        Dim lvTel2 As String
        Dim lvUBNo As String
        Dim lvVIPNo As String
        Dim lvRemark As String
        Dim lvItem As OrderItem

        lvMPONo = ""
        If frmNumKey.ShowInput(lvMPONo, "請輸入MPO訂單號", "") = False Then
            Exit Sub
        End If
        If lvMPONo = "" Then
            lvMsg = "沒有輸入單號, 請清除重點"
            frmMsg.ShowMsg(lvMsg, "", False)
            Exit Sub
        End If
        Dim lvNewMPONo As String
        Dim lvCurDay2 As String

        lvCurDay2 = ""
        lvCurDay2 = Format(DateTime.Now, gCalendar)
        ' The number is formatted with the 0000 pattern before matching.
        lvNewMPONo = FormatFS(lvMPONo, "0000")

        vSQL = "Select * From PO_H"
        vSQL = vSQL & " Where ShipDate = " & QuotStr(lvCurDay2, False)
        vSQL = vSQL & "  And OrderNo like " & QuotStr("%-" & lvNewMPONo, False)
        oFitsRS2 = goFC.Execute(vSQL, 0)
        ' No header means nothing is added; the user is told to clear and start again.
        If oFitsRS2.EOF Then
            lvMsg = "沒有找到訂單號, 請清除重點" & vbCrLf & lvNewMPONo
            frmSure.ShowMsg(lvMsg, "", True)
            Exit Sub
        Else
            lvNewMPONo = oFitsRS2.Item("OrderNo") & ""
            bmBase.DoEvents()
            lvCustName = oFitsRS2.Item("CustName") & ""
            lvVIPNo = oFitsRS2.Item("VIPNo") & ""
            lvShipCustName = oFitsRS2.Item("ShipCustName") & ""
            lvStatus1 = oFitsRS2.Item("Status") & ""
            lvTel1 = oFitsRS2.Item("Tel1") & ""
            lvTel2 = oFitsRS2.Item("Tel2") & ""
            lvPayedAmt = ValFS(oFitsRS2.Item("Payedamt") & "")
            lvOrderAmt = ValFS(oFitsRS2.Item("Amt") & "")
            lvAddValue = ValFS(oFitsRS2.Item("MiscAmt") & "")
            lvDisc = oFitsRS2.Item("Discount") & ""
            lvPayType = oFitsRS2.Item("PayType") & ""
            lvUBNo = oFitsRS2.Item("UBNo") & ""
            lvRemark = oFitsRS2.Item("Remark") & ""
            lvMsg = "訂單:" & lvNewMPONo & vbCrLf
            lvMsg = lvMsg & "金額:" & lvOrderAmt
            If lvPayType <> "" Then lvMsg = lvMsg & "[" & lvPayType & "]"
            If lvUBNo <> "" Then lvMsg = lvMsg & vbCrLf & "統編:" & lvUBNo

            If frmSure.ShowMsg(lvMsg, "訂單確認", True) = False Then
                Exit Sub
            End If

            vSQL = "Select * from PO_I "
            vSQL = vSQL & " Where OrderNo = " & QuotStr(lvNewMPONo, False)
            vSQL = vSQL & " Order by ListNo "
            oFitsRS = goFC.Execute(vSQL, 0)
            If oFitsRS.EOF Then
                Exit Sub
            End If

            ' Price levels are set to 0.01, meaning not offered, and text fields are blanked. The
            ' same struct is reused for every line, so only the fields assigned in the loop
            ' change.
            lvItem = New OrderItem    '清除一些雜項
            lvItem.Price1 = 0.01D
            lvItem.Price2 = 0.01D
            lvItem.Price3 = 0.01D
            lvItem.Price1Cap = ""
            lvItem.Price2Cap = ""
            lvItem.Price3Cap = ""
            lvItem.Remark = ""
            lvItem.CtrlFlag = ""
            Do While oFitsRS.EOF = False
                lvItem.TypeNo = CInt(oFitsRS.Item("TypeNo") & "")
                lvItem.ItemName = oFitsRS.Item("ItemName") & ""
                lvItem.PriceType = oFitsRS.Item("PriceType") & ""
                lvItem.PriceCap = oFitsRS.Item("PriceCap") & ""
                lvItem.ItemType = oFitsRS.Item("ItemType") & ""
                lvItem.KPType = oFitsRS.Item("KPType") & ""
                lvItem.ItemCode = oFitsRS.Item("ItemCode") & ""
                lvItem.Qty = ValFS(oFitsRS.Item("Qty") & "")
                lvItem.Price = ValFS(oFitsRS.Item("Price") & "")
                lvItem.Amt = ValFS(oFitsRS.Item("Amt") & "")
                lvItem.ItemNote = oFitsRS.Item("Remark") & ""
                ' Notes are cut to 40 characters.
                If Len(lvItem.ItemNote) > 40 Then lvItem.ItemNote = Mid(lvItem.ItemNote, 1, 40)

                ' RNo stays 0, so each line gets a new ListNo and is saved with the order.
                Call AddFgTmp(lvItem, 0)
                oFitsRS.MoveNext()
            Loop
            fgTmp.Row = fgTmp.Rows - 1
            Call CalcTotal()
        End If

ExitProc:
        On Error Resume Next

        Exit Sub

ErrorHandler:
        ErrorSave("AddOrderMPO", "")
        Resume ExitProc

    End Sub

    ''' <summary>
    ''' Hides the form without paying; ShowDialog in ShowCheck then returns with mbPayOK still
    ''' False.
    ''' </summary>
    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        On Error GoTo ErrorHandler

        Me.Hide()

ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("cmdExit_Click")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Collects payment for the subtotal through fmPayMent, then saves the sale. If saving fails
    ''' after payment, a refund note for the amount is printed and the customer is sent to the
    ''' counter; on success the machine status is reported. Either way the sale is cleared and the
    ''' form hidden.
    ''' </summary>
    Private Sub cmdPayCheck_Click(sender As Object, e As EventArgs) Handles cmdPayCheck.Click
        On Error GoTo ErrorHandler

        Dim lvTotal As Integer
        Dim lvMsg As String

        lvTotal = CInt(lblSubTotal.Tag)
        ' Every payment output is emptied first, so nothing from the previous sale reaches
        ' SaveOrderCheck or ProcInvoice.
        msPayType = ""
        msChangeMsg = ""
        msLogRNo = ""
        msCarrierType = ""
        msCarrierCode = ""
        msInvBNo = ""
        msLoveCode = ""
        msEDC_CardNo = ""
        If fmPayMent.ShowPay(lvTotal, msPayType, _
                             msChangeMsg, msLogRNo, msInvBNo, msLoveCode, _
                             msCarrierType, msCarrierCode, msEDC_CardNo) = False Then
            Exit Sub
        End If

        mbPayOK = True

        ' Money has already been taken at this point, so a save failure ends in a printed refund
        ' note rather than a retry.
        If SaveOrderCheck() = False Then
            lvMsg = "尊敬的客戶, 十分抱歉, "
            lvMsg = lvMsg & vbCrLf & "因為資料處理有問題, 交易無法完成"
            lvMsg = lvMsg & vbCrLf & "已收金額:" & lvTotal
            lvMsg = lvMsg & vbCrLf & "需要退款給您!"
            Call frmTM88.AVM_RefundNote(lvTotal, lvMsg, gsAVM_PRN_PORT)
            lvMsg = lvMsg & vbCrLf & "已印出退款憑單, 請速持單至櫃台處理"
            frmMsg.ShowMsg(lvMsg, "", False)
        Else
            If QryAVMStatus(lvMsg) = False Then
                WriteLog("QryAVMStatus:" & lvMsg)
            End If        '回報status
        End If

        ' The sale is cleared on both outcomes, returning the screen to the welcome form.
        Call ClearWorkData(fmAVM03.fgTmp)
        Me.Hide()
ExitProc:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ErrorProc("cmdPayCheck_Click")
        Resume ExitProc
    End Sub
End Class
