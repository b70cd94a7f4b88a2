''' <summary>
''' Collects payment and invoice details for one checkout amount on a modal form. ShowPay clears its
''' ByRef outputs, the form fields and the cash counters on fmList, stores the amount in
''' lblSubTotal.Tag, and blocks in ShowDialog. A payment button or the OK button ends the dialog by
''' setting mbOK and calling Me.Hide; the exit button hides it without setting mbOK. After the
''' dialog closes, ShowPay copies the fields and msPayType and msChangeMsg into its outputs, but
''' only when mbOK is True. Most routines use the same On Error pattern: ErrorProc logs the routine
''' name, and control then jumps to ExitHandler.
''' </summary>
Public Class fmPayMent
    ''' <summary>
    ''' Tells ShowPay that the dialog ended through a completed path. ShowPay resets it before every
    ''' showing so a result from an earlier call cannot carry over.
    ''' </summary>
    Dim mbOK As Boolean = False

    ''' <summary>
    ''' Ends as "0" (mobile barcode), "1" (citizen certificate) or "" (no carrier). ShowPay returns
    ''' it as psCarrierType.
    ''' </summary>
    Public mvCarrierType As String = ""
    ''' <summary>
    ''' Stays "" for cash and takes the LinePay button's Tag on a LinePay success; returned as
    ''' psPayType.
    ''' </summary>
    Dim msPayType As String = ""
    ''' <summary>
    ''' Holds the cash summary text built by cmdCashPay; returned as psChangeMsg.
    ''' </summary>
    Dim msChangeMsg As String = ""
    Dim msLogRNo As String = ""

    Private Sub initForm()
        On Error GoTo ErrorHandler
        ' The sizer stays off while the form is set up and is turned back on as the last step.
        C1SizerLight1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        bmBase.DoEvents()
        Timer1.Enabled = False
        Call bmBase.initCaption(Me)
        Me.Text = ""
        Me.ControlBox = False
        Me.Cursor = Cursors.Default
        '-- 指定 tag 資料給付款方式及資料設定不同處理時使用
        cmdCCardPay.Tag = "1"
        ' The LinePay handler copies this Tag into msPayType, so the caller receives "2" for a
        ' LinePay payment.
        cmdLinePay.Tag = "2"
        cmdUCardPay.Tag = "3"
        ' A flat style, a zero border and transparent hover and press colours stop the exit button
        ' from drawing a frame or highlight.
        cmdExit.FlatStyle = FlatStyle.Flat
        cmdExit.FlatAppearance.BorderSize = 0
        cmdExit.FlatAppearance.MouseDownBackColor = Color.Transparent
        cmdExit.FlatAppearance.MouseOverBackColor = Color.Transparent
        cmdExit.BackColor = Color.Transparent
        bmBase.DoEvents()
        C1SizerLight1.Enabled = True
' Both the normal path and ErrorHandler leave through this label. The Resume Next after GoTo
' ExitHandler is never reached.
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("initForm")
        GoTo ExitHandler
        Resume Next
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim vTime As String
        vTime = Format(Now(), "HH:mm:ss")
    End Sub


    Private Sub cmdViewLog_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler
        Dim Str As String
        Str = Application.StartupPath
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdViewLog_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    Private Sub lblProgID_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler
        Dim oDate As Object
        Dim FilePath As String
        Dim PathName As String
        Dim FileStr As String
        Dim FileData As IO.FileInfo
        PathName = Application.StartupPath
        FilePath = System.Reflection.Assembly.GetExecutingAssembly.Location
        FileStr = IO.Path.GetFileName(FilePath)
        ' Joins the startup folder with the running assembly's file name to get its FileInfo,
        ' whose CreationTime is read next.
        FileData = My.Computer.FileSystem.GetFileInfo(PathName & "\" & FileStr)
        oDate = FileData.CreationTime

        Dim ToolTip1 As New ToolTip
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("lblProgID_Click")
        GoTo ExitHandler
        Resume Next
    End Sub


    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        Call initForm()
    End Sub

    Private Sub cmdLoveCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler
        Dim vCode As String = ""
        Dim vCode0 As String = ""
        Dim vCode1
        Dim i As Object
        Dim vLoveCode
        ' The field is cleared first, so any rejected entry leaves the form with no love code.
        txtLoveCode.Text = ""
        ' The keypad returns True on confirm and hands the typed value back through vLoveCode.
        If frmANumKey.ShowInput2(vLoveCode, "請輸入愛心碼,長度3~7碼，數字0~9", "") Then
            vLoveCode = Trim(vLoveCode)
            vLoveCode = UCase(vLoveCode)
            ' Counted after trimming, so " 12345 " counts as 5 characters and passes; "12" is
            ' rejected.
            If Len(vLoveCode) < 3 Or Len(vLoveCode) > 7 Then
                vMsg = "愛心碼長度限制3至7碼"
                Call DisplblMsg(lblMsg, vMsg, 0)
                Exit Sub
            End If
            For i = 1 To Len(vLoveCode)
                vCode1 = Mid(vLoveCode, i, 1)
                Select Case vCode1
                    ' Each single character must be a digit or "X". For example, "1234x" is
                    ' upper-cased to "1234X" and accepted.
                    Case "0" To "9", "X"
                    Case Else
                        vMsg = "愛心碼需為0~9組成"
                        Call DisplblMsg(lblMsg, vMsg, 0)
                        Exit Sub
                End Select
            Next i
            txtLoveCode.Text = UCase(vLoveCode)
        End If
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdLoveCode_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Stores the upper-cased input and guesses the carrier type from its shape. "/ABC1234" selects
    ''' type 0 because it starts with "/". "AB12345678901234" selects type 1 because it starts with
    ''' a letter and its third character, "1", is numeric. Input that matches neither leaves the
    ''' radio buttons unchanged.
    ''' </summary>
    Private Sub cmdCarrierCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCarrierCode.Click
        On Error GoTo ErrorHandler
        Dim vCode As String = ""
        Dim vTmp As String = ""
        Dim vFirst1
        Dim vInput
        lblMsg.Text = ""
        If frmANumKey.ShowInput2(vInput, "手機條碼由/起始 0~9 A~Z + - . 組成", "") Then
            lblCarrierCode.Text = UCase(vInput)
            vFirst1 = UCase(LeftFS(vInput, 1))
            If vFirst1 = "/" Then
                optCarrierType0.Checked = True
            End If
            If vFirst1 >= "A" And vFirst1 <= "Z" Then
                If IsNumeric(Mid(vInput, 3, 1)) Then
                    optCarrierType1.Checked = True
                End If
            End If
        End If
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdCarrierCode_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Validates the carrier code against the selected type. It then closes the dialog as
    ''' successful, but only if the love code and the carrier code are not both filled.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error GoTo ErrorHandler
        Dim vCode As String
        Dim i As Integer
        Dim vMsg1 As String
        If optCarrierType0.Checked = True Then
            mvCarrierType = "0"
        Else
            mvCarrierType = "1"
        End If
        ' A blank code clears the type, so no carrier validation runs and the caller receives "".
        If Trim(lblCarrierCode.Text) = "" Then mvCarrierType = ""
        If mvCarrierType <> "" Then
            Select Case mvCarrierType
                Case "0"
                    ' Checks the upper-cased label text, so lower-case letters typed on the keypad
                    ' pass the A–Z check below.
                    If LeftFS(lblCarrierCode.Text, 1) <> "/" Then
                        vMsg1 = "手機條碼第1碼需為/"
                        frmMsg.ShowMsg(vMsg1, "", False)
                        Exit Sub
                    End If
                    ' Together with the next check, only lengths 7 and 8 are accepted. For
                    ' example, "/AB+1.C" (7 characters) passes.
                    If Len(lblCarrierCode.Text) < 7 Then
                        vMsg1 = "手機條碼必須7碼以上"
                        frmMsg.ShowMsg(vMsg1, "", False)
                        Exit Sub
                    End If
                    If Len(lblCarrierCode.Text) > 8 Then
                        vMsg1 = "手機條碼必須8碼以內"
                        frmMsg.ShowMsg(vMsg1, "", False)
                        Exit Sub
                    End If
                    ' Starts at position 2 because the first character was already checked to be
                    ' "/".
                    For i = 2 To Len(lblCarrierCode.Text)
                        vCode = Mid(lblCarrierCode.Text, i, 1)
                        Select Case vCode
                            Case "0" To "9"
                            Case "A" To "Z"
                            Case "+", "-", "."
                            Case Else
                                vMsg1 = "手機條碼需/起始,0~9、A~Z、+ - . 等符號組成"
                                frmMsg.ShowMsg(vMsg1, "", False)
                                Exit Sub
                        End Select
                    Next i
                Case "1"
                    ' A type 1 code needs exactly 16 characters: two upper-case letters and then
                    ' 14 digits, such as "AB12345678901234".
                    If Len(lblCarrierCode.Text) <> 16 Then
                        vMsg1 = "自然人憑證長度需為16碼"
                        frmMsg.ShowMsg(vMsg1, "", False)
                        Exit Sub
                    End If
                    vCode = Mid(lblCarrierCode.Text, 1, 1)
                    Select Case vCode
                        Case "A" To "Z"
                        Case Else
                            vMsg1 = "自然人憑證前2碼英文+14碼數字"
                            frmMsg.ShowMsg(vMsg1, "", False)
                            Exit Sub
                    End Select
                    vCode = Mid(lblCarrierCode.Text, 2, 1)
                    Select Case vCode
                        Case "A" To "Z"
                        Case Else
                            vMsg1 = "自然人憑證前2碼英文+14碼數字"
                            frmMsg.ShowMsg(vMsg1, "", False)
                            Exit Sub
                    End Select
                    For i = 3 To Len(lblCarrierCode.Text)
                        vCode = Mid(lblCarrierCode.Text, i, 1)
                        Select Case vCode
                            Case "0" To "9"
                            Case Else
                                vMsg1 = "自然人憑證前2碼英文+14碼數字"
                                frmMsg.ShowMsg(vMsg1, "", False)
                                Exit Sub
                        End Select
                    Next i
            End Select
        End If
        ' On a conflict the form stays open so the user can clear one of the two fields; mbOK is
        ' not touched.
        If txtLoveCode.Text <> "" And lblCarrierCode.Text <> "" Then
            vMsg1 = "愛心碼和載具號碼，只可擇一輸入"
            frmMsg.ShowMsg(vMsg1, "", False)
        Else
            mbOK = True
            Me.Hide()
        End If
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdOK_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows the form modally for piCheckAmt and returns True only when a handler set mbOK. Every
    ''' ByRef output is cleared first, so a cancel returns False with empty strings.
    ''' </summary>
    Public Function ShowPay(ByVal piCheckAmt As Integer, ByRef psPayType As String, ByRef psChangeMsg As String, ByRef psLogRNo As String, ByRef psInvBNo As String, ByRef psLoveCode As String, ByRef psCarrierType As String, ByRef psCarrierCode As String, ByRef psEDC_CardNo As String) As Boolean
        On Error GoTo ErrorHandler

        ShowPay = False
        mbOK = False
        psPayType = ""
        psChangeMsg = ""
        psLogRNo = ""
        msPayType = ""
        msChangeMsg = ""
        msLogRNo = ""
        psInvBNo = ""
        psLoveCode = ""
        psCarrierType = ""
        psCarrierCode = ""
        ' The Tag keeps the raw integer that the payment handlers read. The Text is only the
        ' display, formatted with gAmtFmt.
        lblSubTotal.Tag = piCheckAmt
        lblSubTotal.Text = FormatFS(piCheckAmt, gAmtFmt)
        ' If a payment button closes the form without cmdOK running, this default "0" is what the
        ' caller gets as psCarrierType.
        mvCarrierType = "0"
        lblCarrierCode.Text = ""
        lblInvBNo.Text = ""
        txtLoveCode.Text = ""
        ' cmdCashPay hides the cash button once payment starts; this line brings it back for the
        ' next transaction.
        cmdCashPay.Visible = True
        ' Counters the cash handler fills for this transaction. Non-cash paths leave them at zero.
        fmList.ACCEPT_BILL = 0
        fmList.ACCEPT_COIN = 0
        fmList.PAY_BILL = 0
        fmList.PAY_COIN = 0
        fmList.IN_01 = 0
        fmList.IN_05 = 0
        fmList.IN_10 = 0
        fmList.IN_50 = 0
        fmList.OUT_01 = 0
        fmList.OUT_05 = 0
        fmList.OUT_10 = 0
        fmList.OUT_50 = 0
        ' Reads the next invoice number from the VB application settings store (key
        ' BK3/IP/NextInvNo).
        lblMsg.Text = _T("發票號碼:", "") & GetSetting("BK3", "IP", "NextInvNo", "")
        ' Blocks until a handler calls Me.Hide; hiding a modal form ends ShowDialog.
        Me.ShowDialog()
        If mbOK = True Then
            psInvBNo = lblInvBNo.Text
            psCarrierType = mvCarrierType
            psCarrierCode = lblCarrierCode.Text
            psLoveCode = txtLoveCode.Text
            psPayType = msPayType
            psChangeMsg = msChangeMsg
            ShowPay = True
        End If
ExitHandler:
        On Error Resume Next
        Exit Function
ErrorHandler:
        ErrorProc("fmPayment_ShowPay")
        GoTo ExitHandler
        Resume Next
    End Function

    Private Sub cmdInvBNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInvBNo.Click
        On Error GoTo ErrorHandler
        Dim vInvNo As String
        Dim vTmp As String
        Dim sDBUserID As String = ""

        Dim sDBPassword As String = ""

        lblMsg.Text = ""

        vTmp = ""

        ' Cancelling the keypad exits and keeps any tax ID entered earlier.
        If frmANumKey.ShowInput2(vTmp, "請輸入統一編號8碼", "") = False Then
            Exit Sub
        End If
        lblInvBNo.Text = vTmp
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdInvBNo_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Closes the dialog as successful. msPayType and msChangeMsg keep the empty values ShowPay
    ''' set.
    ''' </summary>
    Private Sub cmdCCardPay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCCardPay.Click
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim vInvItems As String = ""
        Dim vEDC_CardNo As String
        Dim vAmt As Integer
        vEDC_CardNo = ""
        vAmt = lblSubTotal.Tag
        mbOK = True
        Me.Hide()
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdCCardPay_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Only shows a "module not installed" message; the form stays open and mbOK is unchanged.
    ''' </summary>
    Private Sub cmdUCardPay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUCardPay.Click
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim vSnoStr As String
        Dim vMsg As String
        vMsg = "本功能模組未安裝"
        fmAvmMsg.ShowMsg(vMsg, 0)
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdUCardPay_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Cash flow: optional printer check, a confirmation prompt, accepting money, refunding on
    ''' underpayment, dispensing change, recording counts on fmList, and then a successful close.
    ''' When gsAVMTEST is "Y" the money block is skipped, iActPay stays 0, and the dialog still
    ''' closes as successful with the summary "收現: 0, 找零: 0".
    ''' </summary>
    Private Sub cmdCashPay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCashPay.Click
        On Error GoTo ErrorHandler
        Dim vSnoStr As String
        Dim iAmt As Integer
        Dim iACCEPT_COIN As Integer
        Dim iActPay As Integer
        Dim iCHANGE As Integer
        Dim vC As String
        Dim vMsg As String
        Dim vOK As Boolean
        Dim MxIn, MxOut As COIN_BOX
        Dim iOutput, iPAY_BILL, iPAY_COIN As Integer
        If gsAVMTEST <> "Y" Then
            If Not CheckPrinterStatus("T70E2", gsAVM_PRN_PORT) Then
                WriteLog("CheckPrinterStatus:Error")
                vMsg = "出單/發票機紙卷狀態錯誤" & vbCrLf
                vMsg = vMsg & "無法進行作業"
                fmAvmMsg.ShowMsg(vMsg, 5)
                GoTo ExitHandler
            End If
        End If
        iAmt = lblSubTotal.Tag
        ' Disabling the form blocks other buttons while the cash hardware runs. ExitHandler
        ' re-enables it on every exit, including after errors.
        Me.Enabled = False
        bmBase.DoEvents()
        Dim VRunRmt As Decimal = 0
        Dim vMachineCode As String
        vMachineCode = CheckNDEERR()
        vMsg = "本次點單共計" & iAmt & "元" & vbCrLf
        If gsAVM_NO_COIN = "Y" Then
            vMsg = vMsg & "本機不收硬幣, 請準備好紙鈔後" & vbCrLf & "按[確定], 進行付款"
        Else
            vMsg = vMsg & "請準備好現金後" & vbCrLf & "按[確定], 進行付款"
        End If
        ' When the code from CheckNDEERR starts with "65H", the prompt also warns that change may
        ' be paid in coins.
        If LeftFS(vMachineCode, 3) = "65H" Then
            vMsg = vMsg & vbCrLf & vbCrLf & "**目前紙鈔不足, 可能會用硬幣找零**"
        End If

        ' ShowWait returns False when the customer declines, and the routine exits before any
        ' money is taken.
        vOK = fmAvmMsg.ShowWait(vMsg, False)
        If vOK = False Then
            GoTo ExitHandler
        End If
        cmdCashPay.Visible = False
        gTimeEnable = False
        iActPay = 0
        iCHANGE = 0
        ' The cash button is already hidden at this point; an amount below 1 exits with the form
        ' open and mbOK still False.
        If iAmt < 1 Then
            GoTo ExitHandler
        End If
        '------------------------------------
        If gsAVM_NO_COIN = "Y" Then
            vMsg = "應付金額:" & iAmt & vbCrLf & "請投入紙鈔"
            vMsg = vMsg & vbCrLf & "(本機不收硬幣)"
        Else
            vMsg = "應付金額:" & iAmt & vbCrLf & "請投入紙鈔/硬幣"
        End If
        fmAvmMsg.ShowMsg(vMsg, 0)
        bmBase.DoEvents()
        If gsAVMTEST = "Y" Then
            Pause(9)
        Else
            If gsAVM_NO_COIN = "Y" Then
                L70Accept(iAmt, iActPay)
            Else
                AcceptPay(iAmt, iActPay, MxIn.C50, MxIn.C10, MxIn.C05, MxIn.C01, fmAvmMsg.txtMsg)
                ' Coin total from the per-denomination counts. For example, 2×50 + 1×10 + 3×1
                ' gives 113. On the notes-only path it stays 0.
                iACCEPT_COIN = MxIn.C50 * 50 + MxIn.C10 * 10 + MxIn.C05 * 5 + MxIn.C01
            End If
            vMsg = "應收  : " & iAmt & "  已收:" & iActPay
            fmAvmMsg.ShowMsg(vMsg, 0)
            If iActPay <= 0 Then
                vMsg = "尊敬的客戶, 十分抱歉, "
                vMsg = vMsg & vbCrLf & "因為沒有完成收款, 無法進行交易, "
                vMsg = vMsg & vbCrLf & "還麻煩重新進行交易"
                frmMsg.ShowMsg(vMsg, "", False)
                GoTo ExitHandler
            End If
            ' Underpayment, for example 100 received for 120 due: a refund note is printed for the
            ' 100, the work data is cleared, and the form hides without mbOK, so ShowPay returns
            ' False.
            If iActPay < iAmt Then
                vMsg = "尊敬的客戶, 十分抱歉, "
                vMsg = vMsg & vbCrLf & "因為收款不足, 無法完成交易, "
                vMsg = vMsg & vbCrLf & "已收金額:" & iActPay
                vMsg = vMsg & vbCrLf & "需要退款給您!"
                Call frmTM88.AVM_RefundNote(iActPay, vMsg, gsAVM_PRN_PORT)
                vMsg = vMsg & vbCrLf & "已印出退款憑單, 請速持單至櫃台處理"
                frmMsg.ShowMsg(vMsg, "", False)
                Call fmList.ClearWorkData(fmAVM03.fgTmp)
                Me.Hide()
                GoTo ExitHandler
            End If
            ' Change is the amount received minus the amount due. For example, 200 received for
            ' 120 due gives 80 to dispense.
            iCHANGE = iActPay - iAmt
            If iCHANGE > 0 Then
                vMsg = vMsg & "   找零：" & iCHANGE
            End If
            fmList.ShowMsg(vMsg)
            fmAvmMsg.ShowMsg(vMsg, 0)
            bmBase.DoEvents()

            iOutput = 0
            If iCHANGE > 0 Then
                vMsg = "找零退幣中..."
                vMsg = vMsg & vbCrLf & "請收取您的找零"
                fmList.ShowMsg(vMsg)
                fmAvmMsg.ShowMsg(vMsg, 0)
                bmBase.DoEvents()
                ' CashDP reports the amount it could not pay out in iOutput, the note and coin
                ' totals paid, and the coin counts in MxOut.
                CashDP(iCHANGE, iOutput, iPAY_BILL, iPAY_COIN, MxOut.C50, MxOut.C10, MxOut.C05, MxOut.C01)
            End If
            ' The note portion is the total received minus the coin total, so on the notes-only
            ' path the whole amount counts as notes.
            fmList.ACCEPT_BILL = (iActPay - iACCEPT_COIN)
            fmList.ACCEPT_COIN = iACCEPT_COIN
            fmList.PAY_BILL = iPAY_BILL
            fmList.PAY_COIN = iPAY_COIN
            fmList.IN_01 = MxIn.C01
            fmList.IN_05 = MxIn.C05
            fmList.IN_10 = MxIn.C10
            fmList.IN_50 = MxIn.C50

            fmList.OUT_01 = MxOut.C01
            fmList.OUT_05 = MxOut.C05
            fmList.OUT_10 = MxOut.C10
            fmList.OUT_50 = MxOut.C50
        End If
        vC = "收現: " & iActPay & ", 找零: " & iCHANGE
        fmList.ShowMsg(vC)
        fmAvmMsg.ShowMsg(vMsg, 0)
        bmBase.DoEvents()
        ' A dispensing shortfall prints a refund note for the remainder and resets the coin unit,
        ' but the sale still ends as successful below.
        If iOutput > 0 Then
            vMsg = "尊敬的客戶, 十分抱歉, "
            vMsg = vMsg & vbCrLf & "因為找零錢幣機有問題, "
            vMsg = vMsg & vbCrLf & "尚有金額:" & iOutput
            vMsg = vMsg & vbCrLf & "需要退款給您!"
            Call frmTM88.AVM_RefundNote(iOutput, vMsg, gsAVM_PRN_PORT)
            vMsg = vMsg & vbCrLf & "已印出退款憑單, 請速持單至櫃台處理"
            frmMsg.ShowMsg(vMsg, "", False)
            Call ResetCoin()
        End If
        ' A failed status query is only logged and does not stop the payment from completing.
        If QryAVMStatus(vMsg) = False Then
            WriteLog("QryAVMStatus:" & vMsg)
        End If
        mbOK = True
        ' An empty pay type together with the cash summary in msChangeMsg is how the caller sees a
        ' cash payment.
        msPayType = ""
        msChangeMsg = vC
        Me.Hide()
ExitHandler:
        On Error Resume Next
        Me.Enabled = True
        bmBase.DoEvents()
        Exit Sub
ErrorHandler:
        ErrorProc("cmdCashPay_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    Private Sub cmdLinePay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLinePay.Click
        On Error GoTo ErrorHandler
        Dim iAmt As Integer
        Dim vSnoStr As String
        Dim vCode As String
        iAmt = lblSubTotal.Tag
        ' The button is hidden during the attempt and shown again in ExitHandler on every path.
        cmdLinePay.Visible = False
        gTimeEnable = False
        Me.Enabled = False
        bmBase.DoEvents()
        Dim vC As String
        Dim vOK As Boolean

        vC = "本次點單共計" & iAmt & "元" & vbCrLf
        vC = vC & "請使用手機準備好LINE付款條碼後" & vbCrLf & "按[確定], 進行LinePay付款"

        vOK = fmAvmMsg.ShowWait(vC, False)
        If vOK = False Then
            GoTo ExitHandler
        End If
        Dim TkInfo As bmCTK.UDT_CTK
        TkInfo = New bmCTK.UDT_CTK
        vCode = ""

        If frmANumKey.ShowInput2(vCode, "請掃瞄輸入LinePay付款條碼", "") = False Then
            GoTo ExitHandler
        End If

        TkInfo.TKAPID = "LPAY"
        TkInfo.TxnType = "PAYMENT"
        ' The request is the text label, the amount and the scanned code joined by commas. For
        ' example, 150 and code "1234" give "餐飲費,150,1234".
        TkInfo.CTK_Request = "餐飲費," & iAmt & "," & vCode
        TkInfo.TxnAmt = iAmt
        TkInfo.TKNo = vCode

        ' On failure the error is shown and the form stays open for a retry or for cash. Only a
        ' success sets mbOK.
        If ProcCTK(TkInfo, False) = False Then
            vC = "LINEPAY付款失敗:" & TkInfo.ErrorMsg & vbCrLf & "請重試或以現金付款!"
            WriteLog("ProcCTK失敗:" & vC, gLOGFile)
            vOK = fmAvmMsg.ShowWait(vC, True)
        Else
            vC = "扣款完成, 請取帳單"
            fmAvmMsg.ShowMsg(vC, 0)
            bmBase.DoEvents()
            msPayType = cmdLinePay.Tag
            msChangeMsg = ""
            mbOK = True
            Me.Hide()
        End If
ExitHandler:
        On Error Resume Next
        Me.Enabled = True
        cmdLinePay.Visible = True
        ' Hides the message form on every exit, so no prompt from this attempt remains on screen.
        fmAvmMsg.Hide()
        Exit Sub
ErrorHandler:
        ErrorProc("cmdLinePay_Click")
        GoTo ExitHandler
        Resume Next
    End Sub
#Region "Exit"
    ''' <summary>
    ''' Hides without setting mbOK, so ShowPay returns False with every output empty.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Hide()
    End Sub

#End Region
End Class
