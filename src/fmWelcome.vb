' Welcome form that sets up two table choices in `tblinfo` and hands off to `fmList` and
' `fmAVM03`. The table labels are dine-in (`內用M`) and takeaway (`外帶M`). The constructor runs
' `initForm` after `InitializeComponent`: it logs the version, loads the banner images, resolves
' both tables through `CheckTbl` and clears the `POS.ON` file. The tap and pick handlers copy one
' table set into the shared `bmAVM` fields `msTblName`, `msTblNo` and `msAreaNo`, then write
' `POS.ON`, set `gTimeEnable` and hide this form. Exiting needs one tap on each exit label
' followed by a successful login. `initInvSetting` checks the invoice printer and invoice number
' settings and sets `gbPrintInv` only when every check passes.
Imports AVM03.bmBK3
Imports AVM03.bmAVM
Public Class fmWelcome
    ''' <summary>
    ''' Version tag, written to the log and shown in `lblVersion` during `initForm`.
    ''' </summary>
    Dim msVERSION_ID As String = "R.191013B"
    ''' <summary>
    ''' Exit-gesture counter: the left label adds 10 and the right adds 1, so 11 means one tap on
    ''' each side in either order.
    ''' </summary>
    Dim miExit As Integer = 0

    ''' <summary>
    ''' `cmdMPO_Pick1` is always hidden here, while `cmdMPO_Pick2` is only ever made visible, and
    ''' only when `gsAVM_MPO` is "Y".
    ''' </summary>
    Public Sub ShowForm()
        On Error GoTo Err_Exit
        bmBase.DoEvents()
        cmdMPO_Pick1.Visible = False
        Me.Show()
        If gsAVM_MPO = "Y" Then
            cmdMPO_Pick2.Visible = True
            cmdMPO_Pick2.BringToFront()
        End If
Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        bmBase.ErrorProc("ShowForm")
        Resume Exit_Function
        Resume Next
    End Sub


    Private Sub initForm()
        On Error GoTo Err_Exit
        Me.Cursor = Cursors.WaitCursor
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ' The sizer stays off while the border and captions change and is re-enabled at the end;
        ' if a step fails first, the error path skips that and the sizer stays disabled.
        C1SizerLight1.Enabled = False

        Me.KeyPreview = True
        bmBase.initCaption(Me)
        bmBase.WriteLog("VerID: " & msVERSION_ID)
        lblVersion.Text = msVERSION_ID

        picTop.Load(FSPath(App.Path & "\WelcomeTop.jpg"))
        picBottom.Load(FSPath(App.Path & "\WelcomeBottom.jpg"))

        ' 88 and 99 are defaults only: `CheckTbl` replaces them by reference when a `tblinfo` row
        ' with that name already exists.
        bmAVM.msTblName1 = bmBase._T("內用M", "")
        bmAVM.msAreaNo1 = "88"
        bmAVM.msTblNo1 = "88"
        CheckTbl(bmAVM.msTblName1, bmAVM.msAreaNo1, bmAVM.msTblNo1)
        bmAVM.msTblName2 = bmBase._T("外帶M", "")
        bmAVM.msAreaNo2 = "99"
        bmAVM.msTblNo2 = "99"

        CheckTbl(bmAVM.msTblName2, bmAVM.msAreaNo2, bmAVM.msTblNo2)

        C1SizerLight1.Enabled = True
        bmAVM.ClearPOSONfile()
Exit_Function:
        Me.Cursor = Cursors.Default
        Exit Sub
Err_Exit:
        bmBase.ErrorProc("fmWelcom.initForm()")
        Resume Exit_Function
        Resume Next
    End Sub
    Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        initForm()
    End Sub

    ''' <summary>
    ''' Looks up `tblinfo` by table name. On a hit it overwrites the `ByRef` area and table numbers
    ''' with the stored values, and nulls become "" through `&amp; ""`. On a miss it inserts a row
    ''' from the passed values, using the name for both `TblName` and `TblType`. Example: the first
    ''' run with no "外帶M" row inserts area 99, table 99, and later runs read whatever that row
    ''' holds.
    ''' </summary>
    Private Sub CheckTbl(psTblName As String, ByRef psAreaNo As String, ByRef psTblNo As String)

        On Error GoTo Err_Exit
        FitsDB.goFC.SQL = " select * from tblinfo where tblname  = " & bmBase.QuotStr(psTblName, False)
        Dim loT As TBLINFO
        Dim lors As FitsRS
        lors = FitsDB.goFC.Execute("", 0)
        If Not lors.EOF Then
            psAreaNo = lors("AreaNO") & ""
            psTblNo = lors("TblNo") & ""
        Else
            loT = New TBLINFO
            loT.AreaNo = psAreaNo
            loT.TblNo = psTblNo
            loT.TblName = psTblName
            loT.TblType = psTblName
            loT.AddNew(FitsDB.goFC)
        End If

Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        bmBase.ErrorProc("CheckTbl")
        Resume Exit_Function
        Resume Next

    End Sub
    ''' <summary>
    ''' Shared by both table buttons; `sender` picks set 1 (`cmdTblType1`) or set 2.
    ''' </summary>
    Private Sub cmdTblType1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTblType1.Click, cmdTblType2.Click

        On Error GoTo Err_Exit
        If sender Is cmdTblType1 Then
            msTblName = msTblName1
            msTblNo = msTblNo1
            msAreaNo = msAreaNo1
        Else
            msTblName = msTblName2
            msTblNo = msTblNo2
            msAreaNo = msAreaNo2
        End If
        ' Resets the exit gesture so taps made before ordering don't count toward it.
        miExit = 0
        bmBase.WriteText("S", "C:\Image\POS.ON", Nothing)
        bmAVM.gTimeEnable = True
        ' The standard path shows `fmList` with "" before `fmAVM03` and hides this form last; the
        ' pick handlers below use the reverse order and pass "Y".
        fmList.ShowForm("")
        fmAVM03.ShowForm()

        Me.Hide()
Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        bmBase.ErrorProc("cmdTblType1_Click")
        Resume Exit_Function
        Resume Next

    End Sub
    ''' <summary>
    ''' Trace: left then right gives 0→10→11 and asks for login. Left, left gives 10→20; on the next
    ''' tap 20 is not 1 or 10, so it resets to 0 before adding. A repeated side therefore costs one
    ''' extra tap.
    ''' </summary>
    Private Sub lblExitL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblExitL.Click, lblExitR.Click
        Dim iAdd As Integer
        On Error GoTo Err_Exit
        iAdd = 0
        If miExit <> 1 And miExit <> 10 Then
            miExit = 0
        End If
        If sender Is lblExitL Then
            iAdd = 10
        Else
            iAdd = 1
        End If
        miExit = miExit + iAdd
        If miExit = 11 Then
            miExit = 0

            ' Only a successful login exits: it logs, kills the `PSDemo` process, then `End` stops
            ' the application.
            If fmAPLogin.ShowLoginAVM(goFC_IDMENU, False) = True Then
                bmBase.WriteLog("AVM LogOff")
                bmBase.KillProcessFS("PSDemo")
                End
            End If

        End If
Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        ' This handler reports through `ErrorSave` rather than `ErrorProc`.
        bmBase.ErrorSave("lblExitL_Click", "")
        Resume Exit_Function
        Resume Next

    End Sub

    ''' <summary>
    ''' `gbPrintInv` starts False and becomes True only at the very end, so any `GoTo Exit_Function`
    ''' or error leaves invoice printing off. Missing printer type or port exits at once with it
    ''' off.
    ''' </summary>
    Private Sub initInvSetting()
        Dim lvInvDate As Object
        Dim lsServerDirINV As String
        Dim sErr As String = ""
        On Error GoTo Err_Exit
        gbPrintInv = False

        Dim lsInvPrintType As String = GetSetting("BK3", "IP", "InvPrintType")
        Dim lsInvPrintPort As String = GetSetting("BK3", "IP", "InvPrintPort")
        If lsInvPrintType = "" Or lsInvPrintPort = "" Then
            Exit Sub
        End If
        Dim lsNextInvNo = GetSetting("BK3", "IP", "NextInvNo")

        ' A failed printer status only warns and logs; setup continues.
        If bmAVM03.CheckPrinterStatus(lsInvPrintType, lsInvPrintPort) = False Then
            sErr = "發票機無法連線" & vbCrLf
            sErr = sErr & "紙卷位置不正常或其它狀態錯誤"
            sErr = sErr & "請把發票機關機重開"
            Call frmMsg.ShowMsg(sErr, "", False)
            sErr = "發票機無法連線" & lsInvPrintPort
            Call WriteLog(sErr)

        End If


        sErr = "發票機型別:" & lsInvPrintType
        Call WriteLog(sErr)

        sErr = "發票機Port:" & lsInvPrintPort
        Call WriteLog(sErr)

        ' Backfills `OPDate` from `InvDate` wherever it is still NULL, so the later query on
        ' `OPDate` also covers those rows.
        vSQL = "Update invoice set OPDate = InvDate  "
        vSQL = vSQL & " Where OPDate is NULL   "
        FitsDB.goFC.Execute(vSQL, 0)

        Dim lsTmp As String
        ' The e-invoice checks run in order: directory set, directory exists, term switch, backup
        ' data, range length, track prefix, upper bound, duplicate. The first failure shows a
        ' message, logs and stops.
        If gvInvE = "Y" Then
            Create_InvE()

            lsServerDirINV = GetSetting("BK3", "IP", "InvE_Dir")
            lsTmp = GetSetting("BK3", "IP", "InvE_BakDir")
            If lsServerDirINV = "" Then
                sErr = bmBase._T("未設定發票資料路徑,無法開立發票", "")
                Call frmMsg.ShowMsg(sErr, "", False)
                WriteLog("initInvSetting:" & sErr)
                GoTo Exit_Function
            End If

            If DirExists(lsServerDirINV) = False Then
                sErr = bmBase._T("發票資料路徑不存在,無法開立發票", "")
                Call frmMsg.ShowMsg(sErr, "", False)
                WriteLog("initInvSetting:" & sErr)
                GoTo Exit_Function
            End If

            If CheckINVTerm(lsServerDirINV) = False Then
                sErr = bmBase._T("發票期別切換作業錯誤,無法開立發票", "")
                Call frmMsg.ShowMsg(sErr, "", False)
                WriteLog("CheckINVTerm:" & sErr)
                GoTo Exit_Function
            End If

            Dim lsMaxInvNo = GetSetting("BK3", "IP", "MaxInvNo")
            lsNextInvNo = GetSetting("BK3", "IP", "NextInvNo")
            If CheckInvBackupData(lsServerDirINV) = False Then
                Call WriteLog("CheckInvBackupData Fail")
                GoTo Exit_Function
            End If
            If Len(lsMaxInvNo) <> 10 Then
                sErr = "尚未取得發票區間號碼"
                WriteLog("initInvSetting:" & sErr)
                Call frmMsg.ShowMsg(sErr, "", False)
                GoTo Exit_Function
            End If

            ' The first two characters act as the track prefix and the rest as the number.
            ' Example: next "AB00000120" against max "AB00000150" has matching prefixes and 120 ≤
            ' 150, so it passes; "AB00000151" fails the next check.
            If LeftFS(lsNextInvNo, 2) <> LeftFS(lsMaxInvNo, 2) Then
                sErr = "發票字軌不合:本機(" & LeftFS(lsNextInvNo, 2) & ")，reg(" & LeftFS(lsMaxInvNo, 2) & ")"
                WriteLog("initInvSetting:" & sErr)
                Call frmMsg.ShowMsg(sErr, "", False)
                GoTo Exit_Function
            End If
            If ValFS(Mid(lsNextInvNo, 3)) > ValFS(Mid(lsMaxInvNo, 3)) Then
                sErr = "下一張發票號碼:" & lsNextInvNo & vbCrLf & "超出取號最大號:" & lsMaxInvNo
                WriteLog("initInvSetting:" & sErr)
                Call frmMsg.ShowMsg(sErr, "", False)
                GoTo Exit_Function
            End If
            ' `lvInvDate` is passed in and then shown as the issue date of the duplicate.
            If CheckNextNoDup(lsNextInvNo, lvInvDate) = True Then
                sErr = "下一張發票號碼重覆!! 無法開立發票!!"
                WriteLog("initInvSetting:" & sErr & "號碼:" & lsNextInvNo & ", 開立日期:" & lvInvDate)
                sErr = sErr & vbCrLf & "號碼:" & lsNextInvNo & ", 開立日期:" & lvInvDate
                Call frmMsg.ShowMsg(sErr, "", False)
                GoTo Exit_Function
            End If

            CheckInvE_Next()
            CheckUnSendInv(lsServerDirINV & "\ADD")
            CheckSendInvERR(lsServerDirINV & "\ERR")

            ' After the pending ADD and ERR folders are checked, `InvPost.exe` is started with
            ' "DU".
            bmBase.StartProg("InvPost.exe", "DU", 0)
        End If

        sErr = bmBase._T("下一張發票號:", "") & lsNextInvNo
        WriteLog(sErr)

        ' Runs only on day 1 of an odd month (e.g. 1 March). It compares the next number's prefix
        ' with the prefix of the highest `invno` whose `OPDate` is on or after the previous day.
        ' If they match, it warns that the new range is not set; it does not block printing.
        If Microsoft.VisualBasic.DateAndTime.Day(gOPDate) = 1 Then
            If Microsoft.VisualBasic.DateAndTime.Month(gOPDate) Mod 2 = 1 Then
                sErr = bmBase._T("月初檢查發票字軌是否有修改.", "")
                Call WriteLog(sErr)
                Dim ldYesterday As Date = DateAdd(DateInterval.Day, -1, CVDate(gOPDate))
                Dim lsInvaTerm As String = LeftFS(lsNextInvNo, 2)
                Dim lsInvbTerm As String = ""
                Dim lors As FitsRS
                vSQL = "Select max(invno) as MaxNo "
                vSQL = vSQL & " from invoice"
                vSQL = vSQL & " Where OPDate >= " & FitsDB.goFC.QuotDate(ldYesterday)
                lors = FitsDB.goFC.Execute(vSQL, 0)
                If Not lors.EOF Then
                    lsInvbTerm = LeftFS(lors("MaxNo") & "", 2)
                End If
                If lsInvaTerm = lsInvbTerm Then
                    sErr = bmBase._T("發票字軌檢查..", "") & vbCrLf
                    sErr = sErr & bmBase._T("請用[系統維護/發票印表設定]作業", "") & vbCrLf
                    sErr = sErr & bmBase._T("確定本月份新的發票號碼已設定!", "")
                    Call frmMsg.ShowMsg(sErr, "", False)
                    sErr = bmBase._T("發票字軌檢查錯誤..", "")
                    Call WriteLog(sErr)


                End If
            End If
        End If
        ' Once per `gOPDate`: a stored date that differs triggers another `InvPost` run, except
        ' when nothing was stored yet. Saving `gOPDate` stops repeats on the same date.
        If gvInvE = "Y" Then
            Dim lsInvEDC As String
            lsInvEDC = GetSetting("BK3", "IP", "DailyCheck_InvE")
            If lsInvEDC <> gOPDate Then
                If lsInvEDC <> "" Then
                    bmBase.StartProg("InvPost.exe", "DU", 0)
                End If
                SaveSetting("BK3", "IP", "DailyCheck_InvE", gOPDate)
            End If

        End If
        gbPrintInv = True

Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        bmBase.ErrorProc("initInvSetting")
        Resume Exit_Function
        Resume Next

    End Sub
    ''' <summary>
    ''' Requires login; each check below only warns and the test always carries on to `ResetCoin`.
    ''' </summary>
    Private Sub cmdSysTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSysTest.Click
        Dim sErr As String = ""
        On Error GoTo Err_Exit

        If fmAPLogin.ShowLoginAVM(goFC_IDMENU, False) = False Then Exit Sub

        '發票機
        If bmAVM03.CheckPrinterStatus("T70E2", bmAVM.gsAVM_PRN_PORT) = False Then
            Call WriteLog("CheckPrinterStatus:Error")
            sErr = "發票機無法連線" & vbCrLf

            sErr = sErr & "紙卷位置不正常或其它狀態錯誤"
            sErr = sErr & "請把發票機關機重開"
            Call frmMsg.ShowMsg(sErr, "", False)
        End If
        sErr = bmAVM03.CheckEpsonERR(bmAVM.gsAVM_PRN_PORT)
        If sErr <> "" Then
            Call WriteLog("CheckEpsonERR:" & sErr)
            sErr = "出單機狀態有問題:" & vbCrLf & sErr
            Call frmMsg.ShowMsg(sErr, "", False)
        End If
        '退單
        frmTM88.AVM_RefundNote(0, "系統測試", bmAVM.gsAVM_PRN_PORT)
        ' False means a system error; True with a non-empty `sErr` is still shown as a plain
        ' message.
        If bmAVM03.QryAVMStatus(sErr) = False Then
            Call WriteLog("QryAVMStatus:" & sErr)
            Call frmMsg.ShowMsg("系統錯誤:" & sErr, "", False)

        Else
            If sErr <> "" Then
                Call frmMsg.ShowMsg(sErr, "", False)
            End If
        End If
        Dim lsCheckPrinterIP As String
        lsCheckPrinterIP = bmBase.getIni("CheckPrinterIP")
        ' The network printer check runs only when the `CheckPrinterIP` ini value is non-empty.
        If lsCheckPrinterIP <> "" Then
            If bmBase.CheckNetPrinter(lsCheckPrinterIP, sErr) = False Then
                Call WriteLog("CheckPrinterIP:" & sErr)
                sErr = bmBase._T("無法連線廚房出單, 請通知櫃台!!", "")
                Call frmMsg.ShowMsg(sErr, "", False)
            End If
        End If
        bmAVM03.ResetCoin()
Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        bmBase.ErrorProc("cmdSysTest_Click")
        Resume Exit_Function
        Resume Next
    End Sub


    ''' <summary>
    ''' Wired only to `cmdMPO_Pick1`, so the first branch always applies. This path hides the form
    ''' before showing `fmAVM03` and then `fmList` with "Y".
    ''' </summary>
    Private Sub cmdMPO_Pick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMPO_Pick1.Click
        On Error GoTo Err_Exit

        If sender Is cmdMPO_Pick1 Then
            msTblName = msTblName1
            msTblNo = msTblNo1
            msAreaNo = msAreaNo1
        Else
            msTblName = msTblName2
            msTblNo = msTblNo2
            msAreaNo = msAreaNo2
        End If
        miExit = 0

        bmBase.WriteText("S", "C:\Image\POS.ON", Nothing)
        Me.Hide()
        bmAVM.gTimeEnable = True
        fmAVM03.ShowForm()

        fmList.ShowForm("Y")

Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        bmBase.ErrorProc("cmdMPO_Pick1_Click")
        Resume Exit_Function
        Resume Next
    End Sub
    ''' <summary>
    ''' Wired only to `cmdMPO_Pick2`, so `sender` is never `cmdMPO_Pick1` here and set 2 is always
    ''' chosen.
    ''' </summary>
    Private Sub cmdMPO_Pick2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMPO_Pick2.Click
        On Error GoTo Err_Exit

        If sender Is cmdMPO_Pick1 Then
            msTblName = msTblName1
            msTblNo = msTblNo1
            msAreaNo = msAreaNo1
        Else
            msTblName = msTblName2
            msTblNo = msTblNo2
            msAreaNo = msAreaNo2
        End If
        miExit = 0

        bmBase.WriteText("S", "C:\Image\POS.ON", Nothing)
        Me.Hide()
        bmAVM.gTimeEnable = True
        fmAVM03.ShowForm()
        fmList.ShowForm("Y")

Exit_Function:
        On Error Resume Next
        Exit Sub
Err_Exit:
        bmBase.ErrorProc("cmdMPO_Pick2_Click")
        Resume Exit_Function
        Resume Next
    End Sub

End Class
