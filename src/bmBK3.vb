''' <summary>
''' POS globals: the station and store, and the POS parameters that steer checks, invoices and
''' printing. InitBK3 loads them from the parameter store once the database is open.
''' </summary>
Module bmBK3
    Public gPOSID As String = ""
    Public gStoreID As String = ""
    Public gvNoByDate As String = ""        '營業日 yyyymmdd (取號用)
    Public gvInvE As String = ""            'Y = 電子發票
    Public gbPrintInv As Boolean = False    '發票設定檢查通過
    Public gvInvNoPrintS2 As String = ""
    Public gvPrintCheckSort As String = ""
    Public gvPrintPackALL As String = ""
    Public gvCustApp As String = ""
    Public gvCustCheckType As String = ""
    Public gvICType As String = ""
    Public gvCalAmtMode As String = ""
    Public mvTakeOutNS As String = ""
    Public mvIC_ADDAMT As Decimal = 0
    Public mvIC_DEDUCT As Decimal = 0

    Public gBK35EXEPATH As String = ""
    Public gsServerID As String = ""
    Public gIDMENUTitle As String = ""
    Public gAP7Path As String = ""

    Public Sub InitBK3()
        On Error GoTo ErrHandle
        gPOSID = goFC.Param("POSID", "01")
        gStoreID = goFC.Param("StoreID", "")
        gvInvE = UCase(goFC.Param("InvE", ""))
        gvInvNoPrintS2 = UCase(goFC.Param("InvNoPrintS2", ""))
        gvPrintCheckSort = UCase(goFC.Param("PrintCheckSort", ""))
        gvPrintPackALL = UCase(goFC.Param("PrintPackALL", ""))
        gvCustApp = goFC.Param("CustApp", "")
        gvCustCheckType = goFC.Param("CustCheckType", "")
        gvICType = goFC.Param("ICType", "")
        gvCalAmtMode = goFC.Param("CalAmtMode", "")
        mvTakeOutNS = UCase(goFC.Param("TakeOutNS", ""))
        WriteLog("POSID=" & gPOSID & ", StoreID=" & gStoreID & ", InvE=" & gvInvE)
ExitProc:
        Exit Sub
ErrHandle:
        ErrorProc("InitBK3")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' The names of pay types 1 to 4 (codes of kind PayType); a missing code gives "".
    ''' </summary>
    Public Sub getMainPayType(ByRef pvMemo1 As String, ByRef pvMemo2 As String, ByRef pvMemo3 As String, ByRef pvMemo4 As String)
        On Error GoTo ErrHandle
        If Not goFC.GetCodeDscp("PayType", "1", pvMemo1) Then pvMemo1 = ""
        If Not goFC.GetCodeDscp("PayType", "2", pvMemo2) Then pvMemo2 = ""
        If Not goFC.GetCodeDscp("PayType", "3", pvMemo3) Then pvMemo3 = ""
        If Not goFC.GetCodeDscp("PayType", "4", pvMemo4) Then pvMemo4 = ""
ExitProc:
        Exit Sub
ErrHandle:
        ErrorProc("getMainPayType")
        Resume ExitProc
    End Sub
End Module
