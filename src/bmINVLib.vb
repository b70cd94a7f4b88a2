' Builds and reads back the detail rows behind invoice printing. setInvPrinter fills an InvPrinter
' with header texts, printer type and skip/jump counts from FitsDB.goFC parameters and BK3
' registry settings. getInvData calls it, then loads the Invoice row and its InvE rows into that
' InvPrinter and an item-line list. saveInvE and saveInvE_FIBO go the other way: through one
' reused InvE object they pass to AddNew header rows with ListNo 0 keyed by LineType and item rows
' numbered from 1, and they fill the caller's item list with the same text. Item lines share the
' colon-separated form name:qty:price:flag:amount, which getInvData hands back unchanged.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Collections.Generic
Imports System.Text

''' <summary>
''' The members read shared state through goFC, gPOSID, gStoreID, gOPDate and gvCalAmtMode, and none
''' of them assigns those values.
''' </summary>
Module bmINVLib

    ''' <summary>
    ''' Later sources override earlier ones. The InvHead0-3 parameters load first. When
    ''' chkPOSInvHead is Y, the per-POS registry heads replace them. When chkUseLocalBNo is Y, the
    ''' _E heads replace them again, so with both flags set the _E texts win. poInvPrn is filled in
    ''' place, and after an error ErrorProc is called and whatever fields were already set remain.
    ''' </summary>
    Public Sub setInvPrinter(ByVal psInvPrintType As String, ByVal psInvPrintPort As String, ByRef poInvPrn As InvPrinter)
        Dim llInvTailJump As Integer, llInvHeadSKip As Integer
        Dim vParaValue As String
        Dim vInvType As String
        Dim vInvPrintMark As String
        Dim vchkPOSInvHead As Object
        Dim vchkUseLocalBNo As Object

        On Error GoTo ErrHandle

        vParaValue = ""
        poInvPrn.InvPrintType = psInvPrintType
        poInvPrn.InvPrintPort = psInvPrintPort
        poInvPrn.StoreID = bmBK3.gStoreID
        poInvPrn.POSID = bmBK3.gPOSID

        ' GetParamValue reports success as its result and hands the text back through vParaValue;
        ' on False the head is set to an empty string explicitly.
        If FitsDB.goFC.GetParamValue("InvHead0", vParaValue) = False Then
            poInvPrn.Head0 = ""
        Else
            poInvPrn.Head0 = vParaValue
        End If

        If FitsDB.goFC.GetParamValue("InvHead1", vParaValue) = False Then
            poInvPrn.Head1 = ""
        Else
            poInvPrn.Head1 = vParaValue
        End If

        If FitsDB.goFC.GetParamValue("InvHead2", vParaValue) = False Then
            poInvPrn.Head2 = ""
        Else
            poInvPrn.Head2 = vParaValue
        End If

        If FitsDB.goFC.GetParamValue("InvHead3", vParaValue) = False Then
            poInvPrn.Head3 = ""
        Else
            poInvPrn.Head3 = vParaValue
        End If

        'From_2020_10_01起改用電子發票
        Select Case poInvPrn.InvPrintType
            ' Only these four printer types get InvType 3; every other type, including an empty
            ' one, gets 2.
            Case "SP300", "SP320", "SP200", "WP103"
                vInvType = "3"
            Case Else
                vInvType = "2"
        End Select

        poInvPrn.InvType = vInvType

        If FitsDB.goFC.GetParamValue("InvPrintMark", vInvPrintMark) = False Then
            vInvPrintMark = ""
        End If

        '20210902 換設定格式
        vchkPOSInvHead = GetSetting("BK3", "IP", "chkPOSInvHead")
        ' GetSetting without a default returns an empty string for a missing key, so only an
        ' explicit Y switches to the per-POS heads.
        If vchkPOSInvHead = "Y" Then
            poInvPrn.Head0 = GetSetting("BK3", "IP", "txtPOSInvHead0")
            poInvPrn.Head1 = GetSetting("BK3", "IP", "txtPOSInvHead1")
            poInvPrn.Head2 = GetSetting("BK3", "IP", "txtPOSInvHead2")
            poInvPrn.Head3 = GetSetting("BK3", "IP", "txtPOSInvHead3")
        End If

        '20210902 換英文設定格式
        vchkUseLocalBNo = GetSetting("BK35", "IP", "chkUseLocalBNo", "N")
        ' This flag is read from the BK35 application key with default N, while its replacement
        ' texts come from BK3. Because it runs after the chkPOSInvHead block, it overrides that
        ' block.
        If vchkUseLocalBNo = "Y" Then
            poInvPrn.Head0 = GetSetting("BK3", "IP", "txtInvHead0_E")
            poInvPrn.Head1 = GetSetting("BK3", "IP", "txtInvHead1_E")
            poInvPrn.Head2 = GetSetting("BK3", "IP", "txtInvHead2_E")
            poInvPrn.Head3 = GetSetting("BK3", "IP", "txtInvHead3_E")
        End If

        ' InvHeadSkip and InvTailJump fall back to 0 when the parameter is absent; otherwise the
        ' text goes through ValFS and is kept as an Integer.
        If FitsDB.goFC.GetParamValue("InvHeadSkip", vParaValue) = False Then
            llInvHeadSKip = 0
        Else
            llInvHeadSKip = ValFS(vParaValue)
        End If

        poInvPrn.piInvHeadSKip = llInvHeadSKip

        If FitsDB.goFC.GetParamValue("InvTailJump", vParaValue) = False Then
            llInvTailJump = 0
        Else
            llInvTailJump = ValFS(vParaValue)
        End If

        poInvPrn.piInvTailJump = llInvTailJump

' Both the normal and the error route leave through ExitProc, so callers never see an error, only
' a possibly partly filled poInvPrn.
ExitProc:
        On Error Resume Next
        Exit Sub
ErrHandle:
        ErrorProc("setInvPrinter")
        GoTo ExitProc
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True only when the Invoice row and at least one InvE row exist. Items are appended
    ''' to plsItems without clearing it, so a reused list keeps its earlier entries. Header fields
    ''' come first from the Invoice row; InvE rows with ListNo 0 then override CheckNo, BNo and
    ''' InvAmt and supply the rest. On any failure the result stays False.
    ''' </summary>
    Public Function getInvData(ByVal psInvNo As String, ByRef poInvPrn As InvPrinter, ByRef plsItems As List(Of String)) As Boolean
        Dim vPrintType As String
        Dim vPrintPort As String
        Dim vLineType As String, vLineText As String
        Dim vErrMsg As String
        Dim vListNo As Integer
        Dim vInvPrintMark As String
        Dim vRST As FitsRS
        Dim vRemark As String
        Dim vTotalDscp As String
        Dim vTStr As String

        On Error GoTo ErrHandle

        getInvData = False

        With poInvPrn
            vPrintType = GetSetting("BK3", "IP", "InvPrintType")
            vPrintPort = GetSetting("BK3", "IP", "InvPrintPort")

            ' Without both a print type and a port in the BK3 settings, the function returns False
            ' before any query runs or poInvPrn changes.
            If vPrintType = "" Or vPrintPort = "" Then
                GoTo ExitProc
            End If

            ' setInvPrinter runs before the invoice fields load, so its head and count values are
            ' set first and the values read below are left untouched by it.
            Call setInvPrinter(vPrintType, vPrintPort, poInvPrn)

            vInvPrintMark = ""

            ' psInvNo passes through QuotStr before it is placed in the SQL text; the same form is
            ' used for the InvE query.
            vSQL = "Select * From Invoice Where InvNo = " & QuotStr(psInvNo, False)
            vRST = goFC.Execute(vSQL, 0)

            ' A missing invoice is reported through frmMsg and the function returns False.
            If vRST.EOF Then
                vErrMsg = "查不到發票資料"
                frmMsg.ShowMsg(vErrMsg, "", False)
                GoTo ExitProc
            End If

            .InvNO = vRST("InvNo") & ""
            .InvDate = vRST("InvDate") & ""
            .StoreID = vRST("StoreID") & ""
            .UserID = vRST("UserID") & ""
            .POSID = vRST("POSID") & ""
            .BNo = vRST("BNo") & ""
            .CheckNo = vRST("CheckNo") & ""
            .SCharge = ValFS(vRST("SCharge") & "")
            .InvAmt = ValFS(vRST("InvAmt") & "")
            ' These four fields are cleared here and set only from InvE rows, so an invoice
            ' without those rows leaves them empty or zero.
            .RandomCode = ""
            .PayType = ""
            .InvPreTaxAmt = 0
            .NTAmt = 0

            vRemark = ""

            vSQL = "Select * From InvE Where InvNo = " & QuotStr(psInvNo, False)
            ' Ordering by ListNo puts the ListNo 0 header rows before the item rows and keeps
            ' items in their stored order.
            vSQL = vSQL & " Order By ListNo "
            vRST = goFC.Execute(vSQL, 0)

            If vRST.EOF Then
                vErrMsg = "查不到InvE發票明細"
                frmMsg.ShowMsg(vErrMsg, "", False)
                GoTo ExitProc
            Else
                Do Until vRST.EOF
                    vListNo = ValFS(vRST("ListNo") & "")
                    vLineType = vRST("LineType") & ""
                    vLineText = vRST("LineText") & ""
                    ' A ListNo above 0 marks an item line, which is copied as stored. Otherwise
                    ' LineType selects the header field. Types not listed here are ignored, such
                    ' as the PayType row that saveInvE stores.
                    If vListNo > 0 Then
                        plsItems.Add(vLineText)
                    Else
                        Select Case vLineType
                            Case "Random"
                                .RandomCode = vLineText
                            Case "CheckNo"
                                .CheckNo = vLineText
                            Case "BNO"
                                .BNo = vLineText
                            Case "CarrierType"
                                .CarrierType = vLineText
                            Case "CarrierCode"
                                .CarrierCode = vLineText
                            Case "LoveCode"
                                .LoveCode = vLineText
                            Case "InvPayType"
                                .PayType = vLineText
                            ' InvAmt from InvE replaces the Invoice table value read above;
                            ' CheckNo and BNO behave the same way.
                            Case "InvAmt"
                                .InvAmt = ValFS(vLineText)
                            Case "InvPreTaxAmt"
                                .InvPreTaxAmt = ValFS(vLineText)
                            Case "NTAmt"
                                .NTAmt = ValFS(vLineText)
                            Case "Remark"
                                .Remark = vLineText
                            Case "BottomLine1"
                                .BottomLine1 = vLineText
                            Case "BottomLine2"
                                .BottomLine2 = vLineText

                            Case "UCardLine_1"
                                .InvE_UCardLine_1 = vLineText
                            Case "UCardLine_2"
                                .InvE_UCardLine_2 = vLineText
                            Case "UCardLine_3"
                                .InvE_UCardLine_3 = vLineText
                            Case "UCardLine_4"
                                .InvE_UCardLine_4 = vLineText
                            Case "UCardLine_5"
                                .InvE_UCardLine_5 = vLineText

                            Case "NoDetail"
                                vInvPrintMark = vLineText
                            Case Else
                        End Select
                    End If

                    vRST.MoveNext()
                Loop

                ' With no stored item line, a summary line "desc:1:pretax: :amount" is appended,
                ' using txtInvTotalDscp or 餐飲費 as the description.
                If plsItems.Count > 0 Then
                    getInvData = True
                Else
                    vTotalDscp = Trim(GetSetting("BK3", "IP", "txtInvTotalDscp"))
                    If vTotalDscp = "" Then
                        vTotalDscp = "餐飲費"
                    End If

                    ' Example: with no txtInvTotalDscp setting, InvPreTaxAmt 95 and InvAmt 100,
                    ' the appended line is 餐飲費:1:95: :100.
                    vTStr = vTotalDscp & ":"
                    vTStr = vTStr & "1:"
                    vTStr = vTStr & CStr(.InvPreTaxAmt) & ":"
                    vTStr = vTStr & " "
                    vTStr = vTStr & ":" & CStr(.InvAmt)
                    plsItems.Add(vTStr)
                    getInvData = True
                End If
            End If
        End With

ExitProc:
        On Error Resume Next
        Exit Function
ErrHandle:
        ErrorProc("getInvData")
        GoTo ExitProc
        Resume Next
    End Function

    ''' <summary>
    ''' Stores the InvE rows for a new invoice from poInvPrn, the check totals in puOCheck and the
    ''' item recordset pRST, and rebuilds plsItems from the item lines it stores. Header rows come
    ''' first. Next comes either one summary line or one line per item plus service, overpayment and
    ''' discount lines. The method ends with the InvPreTaxAmt and NTAmt rows. A failed AddNew stops
    ''' at that row with the result False, and earlier rows stay as stored.
    ''' </summary>
    Public Function saveInvE(ByVal poInvPrn As InvPrinter, ByVal puOCheck As OCHECK, ByVal pRST As FitsRS, ByRef plsItems As List(Of String), Optional pvSetInvEAmt As Decimal = 0) As Boolean
        Dim vMainPayMemo1 As String, vMainPayMemo2 As String
        Dim vMainPayMemo3 As String, vMainPayMemo4 As String
        Dim InvE As InvE
        Dim vNTaxAmt As Decimal
        Dim vLineText As String
        Dim vItemPrice As Decimal
        Dim vItemQty As Decimal
        Dim vItemPriceCap As String
        Dim vPayType As String
        Dim vListNo As Integer
        Dim vStoreNo As String
        Dim vItemType As String
        Dim vItemAmt As Decimal, vPreTaxAmt As Decimal
        Dim vD1Amt As Decimal, vD2Amt As Decimal
        Dim vTotalDscp As String, vAmt1 As Decimal
        Dim vPayType_InvE As String, vTemp As Object

        Dim vCheckNo As String
        Dim vCheckAmt As Decimal, vService As Decimal, vDiscount As Decimal
        Dim vTax As Decimal
        Dim vD2Amt1 As Decimal

        On Error GoTo ErrHandle

        saveInvE = False

        vMainPayMemo1 = ""
        vMainPayMemo2 = ""
        vMainPayMemo3 = ""
        vMainPayMemo4 = ""
        InvE = New InvE

        ' getMainPayType fills the four memo texts by reference; below, they decide whether pay
        ' types 1 to 4 count as card payments.
        getMainPayType(vMainPayMemo1, vMainPayMemo2, vMainPayMemo3, vMainPayMemo4)

        With puOCheck
            vCheckNo = .CheckNo
            vCheckAmt = .CheckAmt
            vService = .Service
            vDiscount = .Discount
            vTax = .Tax
            vPayType = .PayType
        End With

        ' Examples: an empty PayType gives 1. PayType 2 gives 3 when the second memo starts with
        ' 信用卡, and 5 otherwise. X and every other value give 5.
        Select Case vPayType
            Case ""
                vPayType_InvE = "1"
            Case "1"
                If LeftFS(vMainPayMemo1, 3) = "信用卡" Then
                    vPayType_InvE = "3"
                Else
                    vPayType_InvE = "5"
                End If
            Case "2"
                If LeftFS(vMainPayMemo2, 3) = "信用卡" Then
                    vPayType_InvE = "3"
                Else
                    vPayType_InvE = "5"
                End If
            Case "3"
                If LeftFS(vMainPayMemo3, 3) = "信用卡" Then
                    vPayType_InvE = "3"
                Else
                    vPayType_InvE = "5"
                End If
            Case "4"
                If LeftFS(vMainPayMemo4, 3) = "信用卡" Then
                    vPayType_InvE = "3"
                Else
                    vPayType_InvE = "5"
                End If
            Case "X"
                vPayType_InvE = "5"
            Case Else
                vPayType_InvE = "5"
        End Select

        poInvPrn.PayType = vPayType_InvE

        ' POSID, OPDate, InvNo, Remark and StoreID are set once and carried into every later
        ' AddNew on this object; each row changes only ListNo, LineType and LineText.
        InvE.POSID = gPOSID
        InvE.OPDate = gOPDate
        InvE.InvNo = poInvPrn.InvNO
        InvE.Remark = ""

        ' A non-empty StoreNo setting replaces gStoreID as the store for every row.
        vStoreNo = GetSetting("BK3", "IP", "StoreNo")
        If vStoreNo <> "" Then
            InvE.StoreID = vStoreNo
        Else
            InvE.StoreID = gStoreID
        End If

        ' Each optional header row is stored only when its text is non-empty, so getInvData leaves
        ' the matching field unset for an absent row.
        If poInvPrn.BNo <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "BNO"
            InvE.LineText = poInvPrn.BNo
            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.CarrierCode <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "CarrierCode"
            InvE.LineText = poInvPrn.CarrierCode
            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.CarrierType <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "CarrierType"
            InvE.LineText = poInvPrn.CarrierType
            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.LoveCode <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "LoveCode"
            InvE.LineText = poInvPrn.LoveCode
            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.CheckNo <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "CheckNo"
            InvE.LineText = poInvPrn.CheckNo
            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        ' The raw check pay type is stored as PayType, which getInvData does not read back; the
        ' mapped code follows as InvPayType, which getInvData does read.
        InvE.ListNo = 0
        InvE.LineType = "PayType"
        InvE.LineText = vPayType

        If InvE.AddNew(goFC) = False Then
            GoTo ExitProc
        End If

        '2020/2/11
        If vPayType_InvE <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "InvPayType"
            InvE.LineText = vPayType_InvE

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        ' InvAmt is stored unconditionally, so getInvData can prefer it over the Invoice table
        ' value.
        InvE.ListNo = 0
        InvE.LineType = "InvAmt"
        InvE.LineText = CStr(poInvPrn.InvAmt)

        If InvE.AddNew(goFC) = False Then
            GoTo ExitProc
        End If

        If poInvPrn.Remark <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "Remark"
            InvE.LineText = poInvPrn.Remark

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.BottomLine1 <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "BottomLine1"
            InvE.LineText = poInvPrn.BottomLine1

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.BottomLine2 <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "BottomLine2"
            InvE.LineText = poInvPrn.BottomLine2

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.InvE_UCardLine_1 <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "UCardLine_1"
            InvE.LineText = poInvPrn.InvE_UCardLine_1

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.InvE_UCardLine_2 <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "UCardLine_2"
            InvE.LineText = poInvPrn.InvE_UCardLine_2

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.InvE_UCardLine_3 <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "UCardLine_3"
            InvE.LineText = poInvPrn.InvE_UCardLine_3

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.InvE_UCardLine_4 <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "UCardLine_4"
            InvE.LineText = poInvPrn.InvE_UCardLine_4

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        If poInvPrn.InvE_UCardLine_5 <> "" Then
            InvE.ListNo = 0
            InvE.LineType = "UCardLine_5"
            InvE.LineText = poInvPrn.InvE_UCardLine_5

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If
        End If

        ' Four random bytes become an unsigned integer taken modulo 9999 and padded to four
        ' digits, so the code falls between 0000 and 9998; for example 20003 gives 5, stored as
        ' 0005.
        Dim vRndBytes(3) As Byte
        Dim vRng As New System.Security.Cryptography.RNGCryptoServiceProvider()
        vRng.GetBytes(vRndBytes)
        poInvPrn.RandomCode = Format(BitConverter.ToUInt32(vRndBytes, 0) Mod 9999UI, "0000")
        InvE.ListNo = 0
        InvE.LineType = "Random"
        InvE.LineText = poInvPrn.RandomCode

        If InvE.AddNew(goFC) = False Then
            GoTo ExitProc
        End If

        vPreTaxAmt = 0

        ' A positive pvSetInvEAmt selects the single-summary path; otherwise each pRST row gets
        ' its own line.
        Dim vSetInvEAmt As Decimal = pvSetInvEAmt

        ' When InvAmt differs from the check amount, for example InvAmt 500 against CheckAmt 520,
        ' the summary path is forced with 500 so the single stored line carries InvAmt. The
        ' adjustment is written to both logs.
        If Val(poInvPrn.InvAmt) <> vCheckAmt Then
            vSetInvEAmt = poInvPrn.InvAmt
            WriteLog("SaveInvE:自動調整發票稅前金額(PreTaxAmt)")
            WriteAPLog(App.EXEName, "SaveInvE", "自動調整發票稅前金額(PreTaxAmt)", Nothing)
        End If

        ' Unlike getInvData, this clears plsItems, so afterwards the list holds exactly the item
        ' lines stored by this call.
        plsItems.Clear()

        ' The NoDetail row with Y marks an invoice whose items were replaced by one summary line.
        If vSetInvEAmt > 0 Then
            InvE.ListNo = 0
            InvE.LineType = "NoDetail"
            InvE.LineText = "Y"

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If

            vItemPrice = vSetInvEAmt
            vItemQty = 1

            vTotalDscp = Trim(GetSetting("BK3", "IP", "txtInvTotalDscp"))
            If vTotalDscp = "" Then
                vTotalDscp = "餐飲費"
            End If

            ' With a BNo the price is divided by 1.05 and rounded to four places, so 210 becomes
            ' 200 and 100 becomes 95.2381. The line's last field also carries the divided value.
            If poInvPrn.BNo <> "" Then
                vItemPrice = Math.Round(Val(vItemPrice) / 1.05, 4)
            End If

            vPreTaxAmt = vPreTaxAmt + (vItemPrice * vItemQty)

            vLineText = vTotalDscp & ":"
            vLineText = vLineText & CStr(vItemQty) & ":"
            vLineText = vLineText & CStr(vItemPrice) & ":"
            vLineText = vLineText & " "
            vLineText = vLineText & ":" & CStr(vItemPrice)

            ' vListNo has not been assigned on this path, so it starts at 0 and the summary line
            ' gets ListNo 1.
            vListNo = vListNo + 1
            InvE.ListNo = vListNo
            InvE.LineType = ""
            InvE.LineText = vLineText

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If

            plsItems.Add(vLineText)

            ' Int(x + 0.5) rounds a positive total half up, so 95.2381 becomes 95; the untaxed
            ' amount on this path is 0.
            vPreTaxAmt = Int(vPreTaxAmt + 0.5)
            poInvPrn.InvPreTaxAmt = vPreTaxAmt

            vNTaxAmt = 0
        Else
            Dim vItemNameWithCap As String

            vD1Amt = 0
            vD2Amt = 0
            vPreTaxAmt = 0
            vListNo = 0
            vNTaxAmt = 0

            Dim vPreTaxAmt4Bno As Decimal
            vPreTaxAmt4Bno = 0

            '20200914 當InvNo S A箱設定為"不顯示時"時,跳過0元的項目
            Dim vchkInvNoS2A1 As Object
            vchkInvNoS2A1 = GetSetting("BK3", "IP", "chkInvNoS2A1")

            ' Each pRST row from the current position to EOF yields one line unless skipped, and
            ' the recordset is left at EOF.
            Do While (Not pRST.EOF)

                vItemNameWithCap = pRST("ItemName") & ""
                vItemPriceCap = pRST("PriceCap") & ""
                vItemPrice = ValFS(pRST("Price") & "")
                vItemQty = ValFS(pRST("Qty") & "")
                vItemAmt = ValFS(pRST("Amt") & "")

                ' Quantity and price are normalised so that their product equals Amt. A fractional
                ' quantity, a fractional price or a mismatched product collapses the item to
                ' quantity 1 at price Amt. Examples: Qty 1.5, Price 40, Amt 60 becomes 1 at 60;
                ' Qty 3, Price 33.3, Amt 100 becomes 1 at 100.
                If vItemQty <> Int(vItemQty) Then
                    vItemQty = 1
                    vItemPrice = vItemAmt
                End If

                If vItemPrice <> Int(vItemPrice) Then
                    vItemQty = 1
                    vItemPrice = vItemAmt
                End If

                If vItemPrice * vItemQty <> vItemAmt Then
                    vItemQty = 1
                    vItemPrice = vItemAmt
                End If

                ' vTemp keeps the normalised price before the sign flip below, and its sign, not
                ' the quantity's, decides whether the row is treated as a discount.
                vTemp = vItemPrice

                ' A negative quantity is shown as a return. Example: Qty -2, Price 50, Amt -100
                ' becomes name(退) with quantity 2 and price -50, which still adds -100 to the
                ' taxable base.
                If vItemQty < 0 Then
                    vItemNameWithCap = vItemNameWithCap & "(退)"
                    vItemQty = vItemQty * -1
                    vItemPrice = vItemPrice * -1
                End If

                vItemType = pRST("ItemType") & ""

                ' When chkInvNoS2A1 is Y, zero-amount rows of these six item types are skipped
                ' before a ListNo is used, so list numbers stay contiguous.
                Select Case vItemType
                    Case "S2", "A1", "T1", "SX", "AN", "TN"
                        If vItemAmt = 0 And vchkInvNoS2A1 = "Y" Then
                            GoTo MoveNext
                        End If
                    Case Else
                End Select

                ' Colons are removed so a name cannot add fields to the colon-separated line.
                ' Double quotes are dropped, and &, ', < and > become full-width characters.
                vItemNameWithCap = Replace(vItemNameWithCap, ":", "")
                vItemNameWithCap = Replace(vItemNameWithCap, Chr(34), "")
                vItemNameWithCap = Replace(vItemNameWithCap, "&", "＆")
                vItemNameWithCap = Replace(vItemNameWithCap, "'", "’")
                vItemNameWithCap = Replace(vItemNameWithCap, "<", "＜")
                vItemNameWithCap = Replace(vItemNameWithCap, ">", "＞")

                ' A negative price marks a discount row. Its amount goes into vD1Amt for type IA,
                ' or with its sign reversed into vD2Amt otherwise, and the stored line shows the
                ' price inside the name with price and amount 0. Example: Price -30, Amt -30, not
                ' IA, adds 30 to vD2Amt and stores name(-30):qty:0: :0.
                If vTemp < 0 Then

                    If vItemType = "IA" Then
                        vD1Amt = vD1Amt + vItemAmt
                    Else
                        vD2Amt = vD2Amt - vItemAmt
                    End If

                    vLineText = vItemNameWithCap & "(" & vTemp & ")" & ":" & vItemQty & ":0: :0"
                Else

                    If vItemPriceCap <> "" Then
                        vItemNameWithCap = vItemNameWithCap & "(" & vItemPriceCap & ")"
                    End If

                    ' An NT item adds only to the untaxed total. Every other item adds its
                    ' undivided value to vPreTaxAmt4Bno, which later caps the taxable discount. It
                    ' also adds its price, divided by 1.05 when a BNo is set, to vPreTaxAmt,
                    ' unless the amount is zero.
                    If vItemType = "NT" Then
                        vNTaxAmt = vNTaxAmt + vItemAmt
                    Else
                        vPreTaxAmt4Bno = vPreTaxAmt4Bno + (vItemPrice * vItemQty)

                        If poInvPrn.BNo <> "" Then
                            vItemPrice = Math.Round(Val(vItemPrice) / 1.05, 4)
                        End If

                        If vItemAmt <> 0 Then
                            vPreTaxAmt = vPreTaxAmt + (vItemPrice * vItemQty)
                        End If
                    End If

                    vLineText = vItemNameWithCap & ":"
                    vLineText = vLineText & CStr(vItemQty) & ":"

                    ' A zero-amount item shows 0 as its price. NT items carry NT in the fourth
                    ' field; other items carry a space.
                    If vItemAmt = 0 Then
                        vLineText = vLineText & CStr(vItemAmt) & ":"
                    Else
                        vLineText = vLineText & CStr(vItemPrice) & ":"
                    End If

                    If vItemType = "NT" Then
                        vLineText = vLineText & "NT"
                    Else
                        vLineText = vLineText & " "
                    End If

                    vLineText = vLineText & ":" & CStr(vItemAmt)
                End If

                vListNo = vListNo + 1
                InvE.ListNo = vListNo
                InvE.LineType = ""
                InvE.LineText = vLineText

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If

                plsItems.Add(vLineText)

' The zero-amount skip above lands here, so the row is advanced without storing a line.
MoveNext:
                pRST.MoveNext()
            Loop

            ' Service and overpayment each get one line with quantity 1 and an empty fourth field,
            ' and both add to the discount cap and, divided when a BNo is set, to the pre-tax
            ' total. Example: service 50 with a BNo gives 服務費:1:47.619::50.
            If vService <> 0 Then
                vListNo = vListNo + 1
                InvE.ListNo = vListNo
                InvE.LineType = ""

                vItemQty = 1
                vItemPrice = vService

                vPreTaxAmt4Bno = vPreTaxAmt4Bno + (vItemPrice * vItemQty)

                If poInvPrn.BNo <> "" Then
                    vItemPrice = Math.Round(Val(vItemPrice) / 1.05, 4)
                End If

                vPreTaxAmt = vPreTaxAmt + (vItemPrice * vItemQty)

                vLineText = "服務費:"
                vLineText = vLineText & CStr(vItemQty) & ":"
                vLineText = vLineText & CStr(vItemPrice) & ":"
                vLineText = vLineText & ":" & CStr(vService)
                InvE.LineText = vLineText

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If

                plsItems.Add(vLineText)
            End If

            If vTax <> 0 Then
                vListNo = vListNo + 1
                InvE.ListNo = vListNo
                InvE.LineType = ""
                vItemQty = 1
                vItemPrice = vTax

                vPreTaxAmt4Bno = vPreTaxAmt4Bno + (vItemPrice * vItemQty)

                If poInvPrn.BNo <> "" Then
                    vItemPrice = Math.Round(Val(vItemPrice) / 1.05, 4)
                End If

                vPreTaxAmt = vPreTaxAmt + (vItemPrice * vItemQty)

                vLineText = "溢收:"
                vLineText = vLineText & CStr(vItemQty) & ":"
                vLineText = vLineText & CStr(vItemPrice) & ":"
                vLineText = vLineText & ":" & CStr(vTax)
                InvE.LineText = vLineText

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If

                plsItems.Add(vLineText)
            End If

            ' The check discount plus the discount rows gathered above form vAmt1. A positive
            ' total is taken first from the taxable base vPreTaxAmt4Bno, and any rest from the
            ' untaxed total. Example: vAmt1 150 with a base of 100 and vNTaxAmt 30 gives a taxable
            ' line of -100 and an untaxed line of -30.
            vAmt1 = vDiscount + vD2Amt

            If vAmt1 > 0 Then
                If vAmt1 <= vPreTaxAmt4Bno Then
                    vD2Amt1 = vAmt1
                    vAmt1 = 0
                Else
                    vD2Amt1 = vPreTaxAmt4Bno
                    vAmt1 = vAmt1 - vPreTaxAmt4Bno
                End If

                vListNo = vListNo + 1
                InvE.ListNo = vListNo
                InvE.LineType = ""
                vItemQty = 1
                ' The taxable discount price is the negative capped amount, divided by 1.05 when a
                ' BNo is set, while the line's last field keeps the undivided negative amount.
                vItemPrice = vD2Amt1 * -1

                If poInvPrn.BNo <> "" Then
                    vItemPrice = Math.Round(Val(vItemPrice) / 1.05, 4)
                End If

                vPreTaxAmt = vPreTaxAmt + (vItemPrice * vItemQty)

                vLineText = "應稅折扣:"

                vLineText = vLineText & CStr(vItemQty) & ":"
                vLineText = vLineText & CStr(vItemPrice) & ":"

                vLineText = vLineText & ":" & (vD2Amt1 * -1)
                InvE.LineText = vLineText

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If

                plsItems.Add(vLineText)

                '免稅折扣
                If vAmt1 > 0 Then
                    If vAmt1 <= vNTaxAmt Then
                        vD2Amt = vAmt1
                        vAmt1 = 0
                    Else
                        vD2Amt = vNTaxAmt
                        vAmt1 = 0
                    End If

                    If vD2Amt > 0 Then
                        vListNo = vListNo + 1
                        InvE.ListNo = vListNo
                        InvE.LineType = ""
                        vItemQty = 1
                        vItemPrice = vD2Amt * -1

                        ' The untaxed discount lowers vNTaxAmt directly, carries NT in its fourth
                        ' field and leaves vPreTaxAmt unchanged.
                        vNTaxAmt = vNTaxAmt + vItemPrice

                        vLineText = "免稅折扣:"
                        vLineText = vLineText & CStr(vItemQty) & ":"
                        vLineText = vLineText & CStr(vItemPrice) & ":NT"
                        vLineText = vLineText & ":" & (vD2Amt * -1)
                        InvE.LineText = vLineText

                        If InvE.AddNew(goFC) = False Then
                            GoTo ExitProc
                        End If

                        plsItems.Add(vLineText)
                    End If
                End If
            Else
                ' A negative vAmt1, such as a check discount of -20, is stored as 折抵溢收 with a
                ' positive price of 20 and added to the pre-tax total.
                If vAmt1 < 0 Then
                    vListNo = vListNo + 1
                    InvE.ListNo = vListNo
                    InvE.LineType = ""

                    vItemQty = 1
                    vItemPrice = vAmt1 * -1

                    If poInvPrn.BNo <> "" Then
                        vItemPrice = Math.Round(Val(vItemPrice) / 1.05, 4)
                    End If

                    vPreTaxAmt = vPreTaxAmt + (vItemPrice * vItemQty)

                    vLineText = "折抵溢收:"

                    vLineText = vLineText & CStr(vItemQty) & ":"
                    vLineText = vLineText & CStr(vItemPrice) & ":"
                    vLineText = vLineText & ":" & (vAmt1 * -1)
                    InvE.LineText = vLineText

                    If InvE.AddNew(goFC) = False Then
                        GoTo ExitProc
                    End If

                    plsItems.Add(vLineText)
                End If
            End If

            ' The pre-tax total is rounded half up. The untaxed total is rounded half up only when
            ' gvCalAmtMode is 2 and truncated otherwise, so 30.6 becomes 31 or 30.
            vPreTaxAmt = Int(vPreTaxAmt + 0.5)

            If gvCalAmtMode = "2" Then
                vNTaxAmt = Int(vNTaxAmt + 0.5)
            Else
                vNTaxAmt = Int(vNTaxAmt)
            End If

            ' When the untaxed total equals the whole invoice amount, the pre-tax figure is set to
            ' that same value.
            If vNTaxAmt = ValFS(poInvPrn.InvAmt) Then
                vPreTaxAmt = vNTaxAmt
            End If
        End If

        ' Both paths end here: the totals go into poInvPrn and are stored as the InvPreTaxAmt and
        ' NTAmt header rows that getInvData reads back.
        poInvPrn.InvPreTaxAmt = vPreTaxAmt
        poInvPrn.NTAmt = vNTaxAmt

        InvE.ListNo = 0
        InvE.LineType = "InvPreTaxAmt"
        InvE.LineText = CStr(vPreTaxAmt)

        If InvE.AddNew(goFC) = False Then
            GoTo ExitProc
        End If

        InvE.ListNo = 0
        InvE.LineType = "NTAmt"
        InvE.LineText = CStr(poInvPrn.NTAmt)

        If InvE.AddNew(goFC) = False Then
            GoTo ExitProc
        End If

        ' True is reached only after every row has been passed to AddNew successfully.
        saveInvE = True

ExitProc:
        On Error Resume Next
        Exit Function
ErrHandle:
        ErrorSave("SaveInvE", "")
        GoTo ExitProc
        Resume Next
    End Function

    ''' <summary>
    ''' Stores InvE rows for an invoice described wholly by poInvPrn. The header rows follow
    ''' saveInvE, except that POSID, InvDate and StoreID come from poInvPrn, RandomCode is used as
    ''' given rather than generated, and no PayType row is stored. Every item is replaced by one
    ''' line priced at InvAmt under pvInvTotalDscp, or 電腦週邊 when that is empty, and NTAmt is stored
    ''' as 0. Returns True only after the last row is stored.
    ''' </summary>
    Public Function saveInvE_FIBO(ByVal pvInvTotalDscp As String, ByVal poInvPrn As InvPrinter, ByRef plsItems As List(Of String)) As Boolean
        Dim InvE As InvE
        Dim vLineText As String
        Dim vPreTaxAmt As Decimal
        Dim vTotalDscp As String
        Dim vPayType_InvE As String

        On Error GoTo ErrHandle

        saveInvE_FIBO = False

        InvE = New InvE
        vPayType_InvE = ""


        With poInvPrn
            InvE.POSID = .POSID
            InvE.OPDate = .InvDate
            InvE.InvNo = .InvNO
            InvE.Remark = ""
            InvE.StoreID = poInvPrn.StoreID

            If poInvPrn.BNo <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "BNO"
                InvE.LineText = poInvPrn.BNo

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            If poInvPrn.CarrierCode <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "CarrierCode"
                InvE.LineText = poInvPrn.CarrierCode
                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            If poInvPrn.CarrierType <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "CarrierType"
                InvE.LineText = poInvPrn.CarrierType
                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            If poInvPrn.LoveCode <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "LoveCode"
                InvE.LineText = poInvPrn.LoveCode
                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            If poInvPrn.CheckNo <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "CheckNo"
                InvE.LineText = poInvPrn.CheckNo

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            If vPayType_InvE <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "InvPayType"
                InvE.LineText = vPayType_InvE

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            InvE.ListNo = 0
            InvE.LineType = "InvAmt"
            InvE.LineText = CStr(poInvPrn.InvAmt)
            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If

            If poInvPrn.Remark <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "Remark"
                InvE.LineText = poInvPrn.Remark

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            If poInvPrn.BottomLine1 <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "BottomLine1"
                InvE.LineText = poInvPrn.BottomLine1

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            If poInvPrn.BottomLine2 <> "" Then
                InvE.ListNo = 0
                InvE.LineType = "BottomLine2"
                InvE.LineText = poInvPrn.BottomLine2

                If InvE.AddNew(goFC) = False Then
                    GoTo ExitProc
                End If
            End If

            InvE.ListNo = 0
            InvE.LineType = "Random"
            InvE.LineText = poInvPrn.RandomCode

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If

            Dim vItemPrice As Decimal
            Dim vItemQty As Decimal

            vPreTaxAmt = 0

            ' plsItems is cleared, so it ends holding just the single line built below.
            plsItems.Clear()

            vTotalDscp = pvInvTotalDscp

            If vTotalDscp = "" Then
                vTotalDscp = "電腦週邊"
            End If

            vItemQty = 1

            '2020/10/07
            vItemPrice = poInvPrn.InvAmt

            ' Example: InvAmt 1050 with a BNo gives 電腦週邊:1:1000: :1000 and InvPreTaxAmt 1000;
            ' without a BNo both the line and the pre-tax amount use 1050.
            If poInvPrn.BNo <> "" Then
                vItemPrice = Math.Round(Val(vItemPrice) / 1.05, 4)
            End If

            vPreTaxAmt = vPreTaxAmt + (vItemPrice * vItemQty)

            vLineText = vTotalDscp & ":"
            vLineText = vLineText & CStr(vItemQty) & ":"
            vLineText = vLineText & CStr(vItemPrice) & ":"
            vLineText = vLineText & " "
            vLineText = vLineText & ":" & CStr(vItemPrice)

            ' There is no NoDetail marker here: on reprint getInvData reads this one item line.
            InvE.ListNo = 1
            InvE.LineType = ""
            InvE.LineText = vLineText

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If

            plsItems.Add(vLineText)

            ' Rounded half up, so a divided price of 952.381 gives a stored pre-tax amount of 952.
            vPreTaxAmt = Int(vPreTaxAmt + 0.5)
            poInvPrn.InvPreTaxAmt = vPreTaxAmt

            ' No untaxed amount applies on this path, so NTAmt is fixed at 0 before its row is
            ' stored.
            poInvPrn.NTAmt = 0
            InvE.ListNo = 0
            InvE.LineType = "InvPreTaxAmt"
            InvE.LineText = CStr(vPreTaxAmt)

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If

            InvE.ListNo = 0
            InvE.LineType = "NTAmt"
            InvE.LineText = CStr(poInvPrn.NTAmt)

            If InvE.AddNew(goFC) = False Then
                GoTo ExitProc
            End If

            saveInvE_FIBO = True
        End With

ExitProc:
        On Error Resume Next
        Exit Function
ErrHandle:
        ErrorSave("saveInvE_FIBO", "")
        GoTo ExitProc
        Resume Next
    End Function

End Module
