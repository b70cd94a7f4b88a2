' Startup code for the kiosk application: it loads INI and registry settings, picks the menu and
' main database connection strings by run mode, opens both connections, and reads kiosk parameters
' with defaults and range checks. It then sizes the forms to the screen, shows the welcome form,
' and clears old transaction data. Connection strings must be set before the connections are
' opened, and ConnectADO must succeed before SetDBType and goFC are built. InitAP7_IDMENUCNTSTR
' builds a menu connection string from INI keys, prompting for blanks and saving the answers.
' MaskSecret hides password values before connection strings reach the log.
Imports System.Text.RegularExpressions
Imports AxVSPrinter8Lib
Imports FitsAPI
Imports FitsIDSA
Imports FitsVBUtility

Namespace My
Partial Friend Class MyApplication

#Region "<程式初始參數設定>"

    ''' <summary>
    ''' Any runtime error jumps to ERROR_HANDLE, which reports through ErrorProc("StartUp") and
    ''' resumes at EXIT_HANDLE, so every step after the failing line is skipped.
    ''' </summary>
    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

        On Error GoTo ERROR_HANDLE

        Dim sIni As String
        Dim sAVM As String
        Dim snId As Object
        Dim sIDMENUTITLE As String
        Dim sMsg As String
        Dim iWidth As Integer
        Dim iHeight As Integer

        Dim s As String = ""

        ' The work directory comes from the registry key SYS/AP7/WorkDir, falls back to
        ' C:\APClient, and is created if it is missing.
        gWorkDir = GetSetting("SYS", "AP7", "WorkDir") 'AP工作目錄 
        If gWorkDir = "" Then
            gWorkDir = "C:\APClient"
        End If

        If Not DirExists(gWorkDir) Then
            System.IO.Directory.CreateDirectory(gWorkDir)
        End If

        '----AP7 config---
        sIni = "AP7.ini"
        '以可執行power bulider VB六種語言, 若validate xx.ini 有效 , VSBASE會自動以PB目的認定資料路徑
        '其他情況 , 則需要在 VSBASE.DLL 設定xx.ini 置於哪個路徑下 ,  sPath = BASE.App.Path + "\.."
        If FileExists(App.Path & "\..\DAT\" & sIni) = False Then
            ' A missing ini only shows a message; startup is not stopped here.
            MsgBox("ini ERROR:" & sIni)
        End If

        '----base globals and constant---xx.ini, 本身執行路徑
        InitGlobal(sIni, "")

        'Log
        WriteLog("................")
        WriteLog("EXE=" + App.EXEName)
        WriteLog("INI=" + sIni)
        WriteLog("LLID=" & LLID)
        WriteLog("AmtFmt=" & gAmtFmt)
        WriteLog("Calendar=" & gCalendar)
        WriteLog("DateSep=" & gDateSep)

        gsAVMTEST = getIni("PARAM", "AVMTEST") '=Y Test mode , Or Blank 
        If gsAVMTEST <> "" Then WriteLog("AVMTEST=" + gsAVMTEST)

        gsAVMMODE = getIni("PARAM", "AVMMODE") '不同AVMMODE設定

        WriteLog("AVMMODE=" & gsAVMMODE)
        snId = GetSetting("SYS", "ID", "IDMENUTITLE", "") '整體設定的連線資料
        sAVM = ""
        sIDMENUTITLE = ""

        Dim x As String
        ' Every argument is logged in upper case, and one equal to APS sets sAVM. When any
        ' argument exists, the next check replaces sAVM with the first argument, so the arguments
        ' "x APS" leave sAVM = "x".
        For Each x In My.Application.CommandLineArgs
            WriteLog("ARGS=" + UCase(x))
            If UCase(x) = "APS" Then
                sAVM = "APS"
            End If
        Next

        ' Argument positions matter: the first goes to sAVM and the second to sIDMENUTITLE.
        If My.Application.CommandLineArgs.Count > 0 Then
            sAVM = Me.CommandLineArgs.Item(0)
        End If
        If My.Application.CommandLineArgs.Count > 1 Then
            sIDMENUTITLE = Me.CommandLineArgs.Item(1)
        End If

        '檢查參數設定是否直接測試mode
        Dim sIniAVM As String  '是否 AVM(IDE)   

        '=====================
        ' 1.AVM(IDE) : Y = IDE/AVM 執行 , N = POS/AVM 執行
        ' 2.如果 GCNTPOS = Y 時 db 連線參數從POS主選單後台欄位取得
        ' 3.直接AVM window 測試 :
        '    屬效測試參數 AVM = Y
        '=====================
        sIniAVM = getIni("PARAM", "AVM") 'Y: AVM 直接執行作業。 執行 AVM 時直接連線 + 作業

        ' Trimming and upper-casing let " y " count as Y, whereas sIniAVM is compared as read, so
        ' only an exact "Y" matches below.
        s = getIni("PARAM", "GCNTPOS")   '是指直連台POS後台資料庫
        gsGCNTPOS = UCase(Trim(s))

        ' The first matching case wins: IDE, then GCNTPOS=Y, then ini AVM=Y, then the SQLite
        ' defaults. The first two both take GCNTMENU and GCNT from the ini and differ only in
        ' gsServerID.
        If CheckIDE() Then  '1.只有在IDE程式執行時 :   IDE
            gIDMENUCNTSTR = getIni("PARAM", "GCNTMENU") 'Pos Window
            gCntStr = getIni("PARAM", "GCNT")   'SQL Server / AP java / pgDB
            gBK35EXEPATH = "C:\BK35\EXE"
            gsServerID = "IDE"
        ElseIf gsGCNTPOS = "Y" Then '2.GCNTPOS = Y 時 db 連線參數從POS主選單後台欄位取得    GCNTPOS
            gIDMENUCNTSTR = getIni("PARAM", "GCNTMENU") 'Pos Window
            gCntStr = getIni("PARAM", "GCNT")   'SQL Server / AP java / pgDB
            gBK35EXEPATH = "C:\BK35\EXE"
            gsServerID = "POSSERVER"
        ElseIf sIniAVM = "Y" Then '直接AVM window 測試 :  AVM

            gIDMENUTitle = "AP7"

            gIDMENUCNTSTR = "PROVIDER=SQLOLEDB;DATA SOURCE=(LOCAL);INITIAL CATALOG=BK35MENU;USER ID=idsa;Password=YOUR_DB_PASSWORD;"
            gCntStr = "PROVIDER=SQLOLEDB;DATA SOURCE=(LOCAL);INITIAL CATALOG=BKSQL;USER ID=idsa;Password=YOUR_DB_PASSWORD;"
            gBK35EXEPATH = "C:\BK35\EXE"
            gsServerID = "AVM"
        Else  ' Windows Client + DB (SQLite) + PB exe : POS default                   
            ' The default case uses SQLite ODBC files and leaves the BK35 path and server ID
            ' empty.
            gIDMENUCNTSTR = "DRIVER=SQLite3 ODBC Driver;Database=..\DB\BK35MENU.db;"
            gCntStr = "DRIVER=SQLite3 ODBC Driver;Database=..\DB\BKSQL.db;"
            gBK35EXEPATH = ""
            gsServerID = ""
        End If
        WriteLog("IDMENUTITLE=" & snId)
        ' Strings pass through MaskSecret so that password values are written as *** in the log.
        WriteLog("IDMENU=" + MaskSecret(gIDMENUCNTSTR))
        WriteLog("GCNT=" + MaskSecret(gCntStr))
        WriteLog("GCNTPOS=" + gsGCNTPOS)
        WriteLog("AVM=" + sIniAVM)

        gAP7Path = App.Path

        WriteLog("AP7Path=>" + gAP7Path)
        WriteLog("BK35EXEPATH=" + gBK35EXEPATH)
        WriteLog("ServerID=" + gsServerID)
        WriteLog("App.Title=>" + App.Title)

        goFC_IDMENU = New FitsAPI.FitsConnection(gIDMENUCNTSTR)

        ' A failed menu connection is only logged and startup goes on; a failed main connection
        ' below shows a message with gDS and ends the process.
        If goFC_IDMENU.IsOpen() Then
            WriteLog("IDMENU connect OK. ")
        Else
            sMsg = "IDMENU connect Error:" & MaskSecret(gIDMENUCNTSTR)
            WriteLog(sMsg)
        End If

        If ConnectADO(gCntStr, gCnt, 10) = False Then
            sMsg = _T("連線失敗!", "") & vbCrLf & gDS & vbCrLf
            MsgBox(sMsg)
            End
        End If

        SetDBType(gCntStr)

        goFC = New FitsAPI.FitsConnection(gCnt, gCntStr)

        InitBK3()
        WriteLog("InitBK3 OK")
        'AVM :Y 
        putIni("PARAM", "AVM", "Y")
        goFC.SetParamValue("UseAVM", "Y")

        gUserID = gPOSID

        '設定系統營業日 by Calendar 設定 , 
        If gsGCNTPOS = "Y" Then
            ' In POS mode the business date comes from the connection's OPDate parameter.
            ' Otherwise today's date is formatted with gCalendar and stored back. gvNoByDate is
            ' set only in that branch and takes characters 1–4, 6–7 and 9–10, so a "YYYY/MM/DD"
            ' layout gives "YYYYMMDD".
            gOPDate = goFC.Param("OPDate", "") '營業日期 
        Else
            gOPDate = Format(Date.Now, gCalendar)
            gvNoByDate = Mid(gOPDate, 1, 4) & Mid(gOPDate, 6, 2) & Mid(gOPDate, 9, 2)
            goFC.SetParamValue("OPDate", gOPDate) '營業日期 
        End If

        Me.MainForm = fmWelcome

        '業者後台資料 : AVM_MPO , AVM_CUST
        s = getIni("PARAM", "AVM_MPO")
        gsAVM_MPO = Trim(s)
        sMsg = "AVM_MPO:" & gsAVM_MPO
        WriteLog(sMsg)

        s = getIni("PARAM", "AVM_CUST")
        gsAVM_CUST = Trim(s)

        '因應圖型LCD與POS視窗作業高度不同 , 25吋與23吋LCD , 可設定分隔視窗高度0-720
        s = getIni("PARAM", "DispTop")
        If s = "" Then
            ' 566 is the 720-pixel form height minus the 166-pixel message form.
            giDispTop = 566 '720 - 166 (fmAvmMsg Height = 166) ( Form Resolution = 1280x720)
        Else
            ' A configured DispTop is converted without a range check.
            giDispTop = Convert.ToInt32(ValFS(s))
        End If
        sMsg = "DispTop:" & giDispTop
        WriteLog(sMsg)

        '$No request change coin function , Y = active
        s = getIni("PARAM", "AVM_NO_COIN")
        If s = "" Then
            gsAVM_NO_COIN = ""
        Else
            ' A blank value stays blank; any other value is upper-cased, so "y" becomes "Y".
            gsAVM_NO_COIN = UCase(s)  'N,Y
        End If
        sMsg = "AVM_NO_COIN:" & gsAVM_NO_COIN
        WriteLog(sMsg)

        s = getIni("PARAM", "AVM_LINEPAY")
        If s = "" Then
            gsAVM_LINEPAY = ""
        Else
            gsAVM_LINEPAY = UCase(s)  'N,Y
        End If
        sMsg = "AVM_LINEPAY:" & gsAVM_LINEPAY
        WriteLog(sMsg)

        s = getIni("PARAM", "AVM_PRN_PORT")
        If s = "" Then
            ' The printer port defaults to COM2 when blank.
            gsAVM_PRN_PORT = "COM2"
        Else
            gsAVM_PRN_PORT = s
        End If
        sMsg = "AVM_PRN_PORT:" & gsAVM_PRN_PORT
        WriteLog(sMsg)

        s = getIni("PARAM", "AVM_TimeOut")
        If s = "" Then
            giTimeOut = 120
        Else
            giTimeOut = Convert.ToInt32(ValFS(s))
        End If
        ' Values outside 20–300 fall back to the default; for example, 10 or 301 gives 120, while
        ' 300 is kept.
        If giTimeOut < 20 Or giTimeOut > 300 Then
            giTimeOut = 120 '訂單下單時效
        End If
        sMsg = "AVM_TimeOut:" & giTimeOut
        WriteLog(sMsg)
        s = getIni("PARAM", "PayTimeOut")
        If s = "" Then
            giPayTimeOut = 90
        Else
            giPayTimeOut = Convert.ToInt32(ValFS(s))
        End If
        ' The same 20–300 range applies here with a default of 90.
        If giPayTimeOut < 20 Or giPayTimeOut > 300 Then
            giPayTimeOut = 90 '付款時效
        End If
        sMsg = "PayTimeOut:" & giPayTimeOut
        WriteLog(sMsg)


        '延伸彈性作業高度寬度 , Default 1280 x 720
        iWidth = Screen.PrimaryScreen.Bounds.Width
        iHeight = Screen.PrimaryScreen.Bounds.Height

        ' When the screen is wider than tall, each form gets the full height and half the width
        ' from the left edge, so 1920x1080 gives 960x1080. Otherwise every form fills the screen.
        If iWidth > iHeight Then '直式顯示器 

            fmWelcome.Top = 0
            fmWelcome.Left = 0
            fmWelcome.Height = iHeight
            ' Width / 2 is a Double rounded to even on assignment, so an odd width of 1365 gives
            ' 682.
            fmWelcome.Width = iWidth / 2

            fmAVM03.Top = 0
            fmAVM03.Left = 0
            fmAVM03.Height = iHeight
            fmAVM03.Width = iWidth / 2

            fmItem.Top = 0 '$
            fmItem.Left = 0 '$
            fmItem.Height = fmAVM03.Height
            fmItem.Width = fmAVM03.Width

            fmList.Top = 0 '$
            fmList.Left = 0 '$
            fmList.Height = fmAVM03.Height
            fmList.Width = fmAVM03.Width

            fmPayMent.Top = 0
            fmPayMent.Left = 0
            fmPayMent.Height = fmAVM03.Height
            fmPayMent.Width = fmAVM03.Width

            fmAvmMsg.Top = 0
            fmAvmMsg.Left = 0
            fmAvmMsg.Height = fmAVM03.Height
            fmAvmMsg.Width = fmAVM03.Width

        Else '欄式
            fmWelcome.Width = iWidth
            fmWelcome.Height = iHeight
            fmWelcome.Top = 0
            fmWelcome.Left = 0

            fmAVM03.Top = 0
            fmAVM03.Left = 0
            fmAVM03.Height = iHeight
            fmAVM03.Width = iWidth

            fmItem.Top = 0 '$
            fmItem.Left = 0 '$
            fmItem.Height = iHeight
            fmItem.Width = iWidth

            fmList.Top = 0 '$
            fmList.Left = 0 '$
            fmList.Height = iHeight
            fmList.Width = iWidth

            fmPayMent.Top = 0
            fmPayMent.Left = 0
            fmPayMent.Height = iHeight
            fmPayMent.Width = iWidth

            fmAvmMsg.Top = 0
            fmAvmMsg.Left = 0
            fmAvmMsg.Height = iHeight
            fmAvmMsg.Width = iWidth
        End If

        ' fmPickBtn and fmItemNote copy fmAVM03's bounds after the branch, so they follow
        ' whichever layout ran.
        fmPickBtn.Top = fmAVM03.Top
        fmPickBtn.Left = fmAVM03.Left
        fmPickBtn.Width = fmAVM03.Width
        fmPickBtn.Height = fmAVM03.Height

        fmItemNote.Bounds = fmAVM03.Bounds

        fmWelcome.ShowForm()

        If gsGCNTPOS = "Y" Then '和POS對帳使用連線資料 
            '#### 取消原對帳作業;改由基底POS作業 ,Sales file結合彈性club會員資格 ..  
        Else
            ' Old data is cleared only outside POS mode, with 90 passed as the day count.
            AVM_ClearTxnData(90) '每天第一次作業刪除 xx天前交易資料(excl. Sales file)
        End If

EXIT_HANDLE:
        ' Resume Next keeps any error during exit from re-entering the handler.
        On Error Resume Next
        Exit Sub
ERROR_HANDLE:
        ErrorProc("StartUp")
        Resume EXIT_HANDLE
        Resume Next

    End Sub

#End Region


    ''' <summary>
    ''' Builds gIDMENUCNTSTR from the IDMENU (default BK35MENU), DBProvider, DBSource and DBPWD keys
    ''' in gINIFile. Blank keys are prompted for and written back, so later runs do not ask again.
    ''' </summary>
    Private Sub InitAP7_IDMENUCNTSTR()

        On Error GoTo ERROR_HANDLE

        Dim sTmp As String = ""
        Dim sDB As String
        Dim sPasswd As String
        Dim sDBTYPE As String
        Dim sDBSRC As String

        sDB = getIni(gINIFile, "PARAM", "IDMENU")  ' IDMENU mode : IDMENU Menu
        sDB = UCase(sDB)
        If sDB = "" Then
            sDB = "BK35MENU"
        End If

        sDBTYPE = getIni(gINIFile, "PARAM", "DBProvider") 'IDMENU DB 主類別
        sDBTYPE = UCase(sDBTYPE)
        ' A non-empty ini provider skips the prompt and goes straight to validation.
        If sDBTYPE = "" Then
            'goto 選單輸入DB PROVIDER
        Else
            GoTo INPUT_DBSOURCE
        End If

INPUT_DBPROVIDER:
        sTmp = _T("指定主選單資料庫類別", "") & vbCrLf
        sTmp = sTmp & "  SQL: MS SQLserver" & vbCrLf
        sTmp = sTmp & "  PGSQL: PostgreSQL" & vbCrLf
        sTmp = sTmp & "  JET: MS Access資料庫"

        sDBTYPE = InputBox(sTmp, "DBProvider", "SQL")
        sDBTYPE = UCase(sDBTYPE)
        ' The answer is saved before it is validated, so an invalid entry is stored and then
        ' prompted for again.
        putIni(gINIFile, "PARAM", "DBProvider", sDBTYPE)

INPUT_DBSOURCE:
        ' Accepted types fall through. An empty type shows a message and ends the process. Any
        ' other value, from the ini or the prompt, loops back to the prompt until it is valid or
        ' empty.
        Select Case sDBTYPE
            Case "JET", "SQL", "PGSQL", "SQ3"
            Case ""
                sTmp = _T("必須指定主選單資料庫類別", "")
                frmMsg.ShowMsg(sTmp, "", False)
                End
            Case Else
                sTmp = _T("主選單資料庫類別錯誤", "") & "(" & sDBTYPE & ")"
                frmMsg.ShowMsg(sTmp, "", False)
                GoTo INPUT_DBPROVIDER
        End Select

        sDBSRC = getIni(gINIFile, "PARAM", "DBSource")
        ' Only a blank DBSource is prompted for, with a per-type suggestion; SQ3 and JET both
        ' suggest .\<db>.MDB. An empty answer ends the process, and the saved value is
        ' upper-cased.
        If sDBSRC = "" Then
            Select Case sDBTYPE
                Case "SQ3"
                    sTmp = _T("請輸入主選單MDB檔存放主機路徑", "")
                    sDBSRC = InputBox(sTmp, _T("指定主選單資料庫", ""), ".\" & sDB & ".MDB")
                Case "SQL"
                    sTmp = _T("請輸入SQL伺服器名稱(SQL)", "")
                    sDBSRC = InputBox(sTmp, _T("指定主選單資料庫", ""), "ServerName")
                Case "JET"
                    sTmp = _T("請輸入主選單MDB檔存放主機路徑", "")
                    sDBSRC = InputBox(sTmp, _T("指定主選單資料庫", ""), ".\" & sDB & ".MDB")
                Case "PGSQL"
                    sTmp = _T("請輸入資料庫伺服器位置(IP)", "")
                    sDBSRC = InputBox(sTmp, _T("指定主選單資料庫", ""), "DB server IP")
            End Select
            If sDBSRC = "" Then
                sTmp = _T("必須指定主選單資料庫伺服器", "")
                frmMsg.ShowMsg(sTmp, "", False)
                End
            End If
            sDBSRC = UCase(sDBSRC)
            putIni(gINIFile, "PARAM", "DBSource", sDBSRC)
        End If

        sPasswd = getIni(gINIFile, "PARAM", "DBPWD")
        If sPasswd = "" Then
            sPasswd = "YOUR_DB_PASSWORD"
        End If
        ' The password is encrypted with the key "ID_KIT" and appended after each type's password
        ' key, so gDS alone never holds the password.
        gDBPwd = Encrypt(sPasswd, "ID_KIT")
        Select Case sDBTYPE
            Case "SQ3"
                gDS = "DRIVER=SQLite3 ODBC Driver;"
                gDS = gDS & "Database=" & sDBSRC & ";"
                gDS = gDS & "Password="
            Case "JET"
                gDS = "Provider=Microsoft.Jet.OLEDB.4.0;"
                gDS = gDS & "Data Source=" & sDBSRC & ";"
                gDS = gDS & "Jet OLEDB:Database Password="
            Case "PGSQL"
                gDS = "DRIVER={PostgreSQL Unicode};PORT=5432;"
                gDS = gDS & "SERVER=" & sDBSRC & ";"
                gDS = gDS & "DATABASE=" & sDB & ";"
                gDS = gDS & "UID=IDSA;"
                gDS = gDS & "PWD="
            ' SQL is the only type left to reach Case Else, because the earlier validation rejects
            ' every other value.
            Case Else   'SQL
                gDS = "Provider=SQLOLEDB;"
                gDS = gDS & "Data Source=" & sDBSRC & ";"
                gDS = gDS & "Initial Catalog=" & sDB & ";"
                gDS = gDS & "User ID=idsa;"
                gDS = gDS & "Password="
        End Select

        gIDMENUCNTSTR = gDS & gDBPwd

EXIT_HANDLE:
        On Error Resume Next
        Exit Sub

ERROR_HANDLE:
        ErrorProc("ProcessName")
        Resume EXIT_HANDLE
        Resume Next

    End Sub

    ''' <summary>
    ''' Nothing gives "". Otherwise every Password or PWD key, in any case and with optional spaces
    ''' before "=", has its value up to the next ";" replaced. For example, "User ID=idsa;PWD =abc;"
    ''' becomes "User ID=idsa;PWD=***;", and "Jet OLEDB:Database Password=x" is masked as well.
    ''' </summary>
    Private Function MaskSecret(ByVal sCnt As String) As String
        If sCnt Is Nothing Then Return ""
        Return Regex.Replace(sCnt, "(Password|PWD)\s*=[^;]*", "$1=***", RegexOptions.IgnoreCase)
    End Function

End Class

End Namespace
