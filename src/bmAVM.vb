''' <summary>
''' Kiosk (AVM) globals: the table picked on the welcome screen, the AVM settings read from
''' AP7.ini at start-up, the idle timer, and the daily clearing of old transactions.
''' </summary>
Module bmAVM
    Private Const POSON_FILE As String = "C:\Image\POS.ON"   'fmWelcome 點餐中標記

    '目前桌號, 1 = 內用, 2 = 外帶
    Public msTblName As String = ""
    Public msTblNo As String = ""
    Public msAreaNo As String = ""
    Public msTblName1 As String = ""
    Public msTblNo1 As String = ""
    Public msAreaNo1 As String = ""
    Public msTblName2 As String = ""
    Public msTblNo2 As String = ""
    Public msAreaNo2 As String = ""
    Public msCHECKID As String = ""     '帳單號碼中的POS碼

    '閒置逾時
    Public gTimeEnable As Boolean = False
    Public gsTime As Date = Now()
    Public giTimeOut As Integer = 120
    Public giDispTop As Integer = 566

    'AP7.ini [PARAM]
    Public gsAVMTEST As String = ""
    Public gsAVMMODE As String = ""
    Public gsGCNTPOS As String = ""
    Public gsAVM_MPO As String = ""
    Public gsAVM_CUST As String = ""
    Public gsAVM_NO_COIN As String = ""
    Public gsAVM_LINEPAY As String = ""
    Public gsAVM_PRN_PORT As String = "COM2"

    Public gsBNo As String = ""         '買方統編

    ''' <summary>
    ''' Removes the POS.ON marker that the welcome screen writes when an order starts.
    ''' </summary>
    Public Sub ClearPOSONfile()
        On Error GoTo Err_Exit
        If FileExists(POSON_FILE) Then Kill(FSPath(POSON_FILE))
Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        ErrorSave("ClearPOSONfile", "")
        Resume Exit_Function
    End Sub

    ''' <summary>
    ''' Once a day (the day of the last run is the parameter AVM_ClearDate), deletes the orders and
    ''' checks dated more than piDays days ago.
    ''' </summary>
    Public Sub AVM_ClearTxnData(ByVal piDays As Integer)
        On Error GoTo Err_Exit
        Dim lsToday As String = Format(Date.Now, gCalendar)
        Dim lsDate As String
        Dim lbTrans As Boolean = False

        If goFC.Param("AVM_ClearDate", "") = lsToday Then Exit Sub
        lsDate = Format(DateAdd(DateInterval.Day, -piDays, Date.Now), gCalendar)

        goFC.BeginTrans()
        lbTrans = True
        goFC.Query("DELETE FROM ORDERI WHERE OrderDate < ?", lsDate)
        goFC.Query("DELETE FROM ORDERH WHERE OrderDate < ?", lsDate)
        goFC.Query("DELETE FROM OCHECK WHERE CheckDate < ?", lsDate)
        goFC.CommitTrans()
        lbTrans = False
        goFC.SetParamValue("AVM_ClearDate", lsToday)
        WriteLog("AVM_ClearTxnData:" & lsDate)
Exit_Function:
        On Error Resume Next
        If lbTrans Then goFC.RollbackTrans()
        Exit Sub
Err_Exit:
        ErrorSave("AVM_ClearTxnData", "")
        Resume Exit_Function
    End Sub

End Module
