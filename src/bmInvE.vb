''' <summary>
''' The e-invoice number range and files. Registry BK3\IP: NextInvNo (the next number to issue,
''' "" once the range is spent), MaxInvNo (the range end), LastInvNo (the last issued),
''' UpdInvNo/UpdMaxInvNo (the next range, waiting), POS (what InvPost.exe is asked to do: InvOut
''' = range spent, InvNext = fetch the next range), InvE_Dir (invLast.txt, ADD\ invoice files
''' waiting for upload, ERR\ files the upload refused). A number is a 2-letter track and 8 digits.
''' </summary>
Module bmInvE
    ' Numbers left in the range at which the next range is fetched.
    Private Const INV_LOW_QTY As Integer = 50
    ' An e-invoice must be uploaded within 48 hours.
    Private Const UPLOAD_HOURS As Integer = 48

    ''' <summary>
    ''' Makes the ADD\ and ERR\ folders under InvE_Dir (when it exists).
    ''' </summary>
    Public Sub Create_InvE()
        On Error GoTo ErrorHandler
        Dim lvDir As String = GetSetting("BK3", "IP", "InvE_Dir")
        If lvDir = "" Then Exit Sub
        If DirExists(lvDir) = False Then Exit Sub
        IO.Directory.CreateDirectory(FSPath(AddBackslash(lvDir, "\") & "ADD"))
        IO.Directory.CreateDirectory(FSPath(AddBackslash(lvDir, "\") & "ERR"))
        Exit Sub
ErrorHandler:
        ErrorSave("Create_InvE", "")
    End Sub

    ''' <summary>
    ''' At the change of the two-month period the rest of the old period's range can't be used:
    ''' when the last invoice was issued in an earlier period and the next number is still on its
    ''' track, the waiting range is taken, or the range is cleared (POS = InvOut) for InvPost to
    ''' fetch a new one. False on an error.
    ''' </summary>
    Public Function CheckINVTerm(ByVal psDir As String) As Boolean
        On Error GoTo ErrorHandler
        Dim lvLast As String = GetSetting("BK3", "IP", "LastInvNo")
        Dim lvNext As String = GetSetting("BK3", "IP", "NextInvNo")
        Dim lvDate As Object = Nothing
        CheckINVTerm = True
        If lvLast = "" Or LeftFS(lvNext, 2) <> LeftFS(lvLast, 2) Then Exit Function
        If CheckNextNoDup(lvLast, lvDate) = False Then Exit Function
        If InvTerm(CVDate(lvDate)) = InvTerm(CVDate(gOPDate)) Then Exit Function

        WriteLog("CheckINVTerm: 新期別, 停用字軌 " & LeftFS(lvNext, 2))
        If ChangeNextInvNo() = False Then
            SaveSetting("BK3", "IP", "NextInvNo", "")
            SaveSetting("BK3", "IP", "MaxInvNo", "")
            SaveSetting("BK3", "IP", "POS", "InvOut")
            CheckINVTerm = WriteInvLast("", lvLast, AddBackslash(psDir, "\") & "invLast.txt", "")
        End If
        Exit Function
ErrorHandler:
        ErrorSave("CheckINVTerm", "")
        CheckINVTerm = False
    End Function

    ' Period of a date: ROC year and the even month of its pair, e.g. 11512.
    Private Function InvTerm(ByVal pdDate As Date) As String
        Return Format(pdDate.Year - 1911, "000") & Format(pdDate.Month + pdDate.Month Mod 2, "00")
    End Function

    ''' <summary>
    ''' invLast.txt in psDir keeps the numbers beside the registry. Missing, it is written from the
    ''' registry. When its last number is past the registry's LastInvNo, or the registry has none
    ''' (the registry was set back or lost), numbers would be issued twice: False with a message.
    ''' Otherwise it is brought up to the registry.
    ''' </summary>
    Public Function CheckInvBackupData(ByVal psDir As String) As Boolean
        On Error GoTo ErrorHandler
        Dim lvFile As String = AddBackslash(psDir, "\") & "invLast.txt"
        Dim lvNext As String = GetSetting("BK3", "IP", "NextInvNo")
        Dim lvLast As String = GetSetting("BK3", "IP", "LastInvNo")
        Dim lvMsg As String
        If IO.File.Exists(FSPath(lvFile)) Then
            Dim lvLines() As String = IO.File.ReadAllLines(FSPath(lvFile))
            Dim lvFileLast As String = If(lvLines.Length > 1, Trim(lvLines(1)), "")
            If lvFileLast <> "" And (lvLast = "" Or (LeftFS(lvFileLast, 2) = LeftFS(lvLast, 2) And ValFS(Mid(lvFileLast, 3)) > ValFS(Mid(lvLast, 3)))) Then
                lvMsg = "發票號碼設定落後於備份檔, 無法開立發票" & vbCrLf & "備份檔最後號碼:" & lvFileLast & ", 設定:" & lvLast
                WriteLog("CheckInvBackupData:" & lvMsg)
                frmMsg.ShowMsg(lvMsg, "", False)
                Return False
            End If
        End If
        Return WriteInvLast(lvNext, lvLast, lvFile, "")
ErrorHandler:
        ErrorSave("CheckInvBackupData", "")
        Return False
    End Function

    ''' <summary>
    ''' True when psInvNo was already issued (an INVOICE row holds it); pvInvDate gets its date.
    ''' </summary>
    Public Function CheckNextNoDup(ByVal psInvNo As String, ByRef pvInvDate As Object) As Boolean
        Dim rs As FitsRS = goFC.Query("SELECT InvDate FROM INVOICE WHERE InvNo = ?", psInvNo)
        If rs.EOF Then Return False
        pvInvDate = rs("InvDate")
        Return True
    End Function

    ''' <summary>
    ''' Start-up: takes the waiting range when the current one is spent, and asks for the next
    ''' range when this one runs low (see CheckInvNOBENext).
    ''' </summary>
    Public Function CheckInvE_Next() As Boolean
        If GetSetting("BK3", "IP", "NextInvNo") = "" Then ChangeNextInvNo()
        Return CheckInvNOBENext()
    End Function

    ''' <summary>
    ''' The current range is spent: the waiting range (UpdInvNo to UpdMaxInvNo) becomes the range.
    ''' False when none waits.
    ''' </summary>
    Public Function ChangeNextInvNo() As Boolean
        Dim lvNext As String = GetSetting("BK3", "IP", "UpdInvNo")
        Dim lvMax As String = GetSetting("BK3", "IP", "UpdMaxInvNo")
        If Len(lvNext) <> 10 Or Len(lvMax) <> 10 Or LeftFS(lvNext, 2) <> LeftFS(lvMax, 2) Then Return False
        SaveSetting("BK3", "IP", "NextInvNo", lvNext)
        SaveSetting("BK3", "IP", "MaxInvNo", lvMax)
        SaveSetting("BK3", "IP", "UpdInvNo", "")
        SaveSetting("BK3", "IP", "UpdMaxInvNo", "")
        SaveSetting("BK3", "IP", "POS", "")
        WriteLog("ChangeNextInvNo:" & lvNext & "-" & lvMax)
        Dim lvDir As String = GetSetting("BK3", "IP", "InvE_Dir")
        If lvDir <> "" Then
            WriteInvLast(lvNext, GetSetting("BK3", "IP", "LastInvNo"), AddBackslash(lvDir, "\") & "invLast.txt", "")
        End If
        Return True
    End Function

    ''' <summary>
    ''' True (and POS = InvNext) when INV_LOW_QTY or fewer numbers are left in the range and no
    ''' next range waits: the caller starts InvPost.exe to fetch it.
    ''' </summary>
    Public Function CheckInvNOBENext() As Boolean
        Dim lvNext As String = GetSetting("BK3", "IP", "NextInvNo")
        Dim lvMax As String = GetSetting("BK3", "IP", "MaxInvNo")
        If Len(lvNext) <> 10 Or Len(lvMax) <> 10 Then Return False
        If GetSetting("BK3", "IP", "UpdInvNo") <> "" Then Return False
        If ValFS(Mid(lvMax, 3)) - ValFS(Mid(lvNext, 3)) + 1 > INV_LOW_QTY Then Return False
        SaveSetting("BK3", "IP", "POS", "InvNext")
        Return True
    End Function

    ''' <summary>
    ''' Invoice files in ADD\ (psDir) still waiting for upload after UPLOAD_HOURS: a message with
    ''' their count. Returns the count.
    ''' </summary>
    Public Function CheckUnSendInv(ByVal psDir As String) As Integer
        Dim lvCount As Integer = CountFiles(psDir, UPLOAD_HOURS)
        If lvCount > 0 Then
            Dim lvMsg As String = "有 " & lvCount & " 張電子發票超過" & UPLOAD_HOURS & "小時未上傳, 請通知系統管理員"
            WriteLog("CheckUnSendInv:" & lvMsg)
            frmMsg.ShowMsg(lvMsg, "", False)
        End If
        Return lvCount
    End Function

    ''' <summary>
    ''' Invoice files in ERR\ (psDir), refused by the upload: a message with their count. Returns
    ''' the count.
    ''' </summary>
    Public Function CheckSendInvERR(ByVal psDir As String) As Integer
        Dim lvCount As Integer = CountFiles(psDir, 0)
        If lvCount > 0 Then
            Dim lvMsg As String = "有 " & lvCount & " 張電子發票上傳錯誤, 請通知系統管理員"
            WriteLog("CheckSendInvERR:" & lvMsg)
            frmMsg.ShowMsg(lvMsg, "", False)
        End If
        Return lvCount
    End Function

    Private Function CountFiles(ByVal psDir As String, ByVal piHours As Integer) As Integer
        If Not IO.Directory.Exists(FSPath(psDir)) Then Return 0
        Dim lvCount As Integer = 0
        For Each lvFile As String In IO.Directory.GetFiles(FSPath(psDir), "*.txt")
            If IO.File.GetLastWriteTime(lvFile) <= Now.AddHours(-piHours) Then lvCount += 1
        Next
        Return lvCount
    End Function

    ''' <summary>
    ''' The next number kept in invLast.txt (its first line); "" when there is no file.
    ''' </summary>
    Public Function GetInvLast(ByVal psFile As String) As String
        If Not IO.File.Exists(FSPath(psFile)) Then Return ""
        Dim lvLines() As String = IO.File.ReadAllLines(FSPath(psFile))
        If lvLines.Length = 0 Then Return ""
        Return Trim(lvLines(0))
    End Function

    ''' <summary>
    ''' Writes invLast.txt: the next number and the last issued number.
    ''' </summary>
    Public Function WriteInvLast(ByVal psNext As String, ByVal psLast As String, ByVal psFile As String, ByVal psMemo As String) As Boolean
        On Error GoTo ErrorHandler
        IO.File.WriteAllText(FSPath(psFile), psNext & vbCrLf & psLast & vbCrLf)
        Return True
ErrorHandler:
        ErrorSave("WriteInvLast", "")
        Return False
    End Function

    ''' <summary>
    ''' Writes the invoice file for upload (ADD\&lt;InvNo&gt;.txt): the invoice data line, then one
    ''' line an item.
    ''' </summary>
    Public Function WriteInvE(ByVal psInvData As String, ByVal plsItems As List(Of String), ByVal psFile As String) As Boolean
        On Error GoTo ErrorHandler
        Dim sb As New System.Text.StringBuilder
        sb.Append(psInvData).Append(vbCrLf)
        For Each lvItem As String In plsItems
            sb.Append(lvItem).Append(vbCrLf)
        Next
        IO.File.WriteAllText(FSPath(psFile), sb.ToString)
        Return True
ErrorHandler:
        ErrorSave("WriteInvE", "")
        Return False
    End Function
End Module
