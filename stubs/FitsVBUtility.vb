' Replacement of the utility library FitsVBUtility (module bmBase, class App and the framework's
' globals): settings in an INI file, a dated log, error reports,
' text/number/date helpers, files and processes, small UI helpers. Serial ports: FitsVBUtility.Ports.vb.
Namespace FitsVBUtility

    ''' <summary>The running program: folder, file name and title.</summary>
    Public NotInheritable Class App
        Public Shared ReadOnly Property Path As String
            Get
                Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
            End Get
        End Property

        Public Shared ReadOnly Property EXEName As String
            Get
                Dim a = Reflection.Assembly.GetEntryAssembly()
                If a Is Nothing Then Return IO.Path.GetFileNameWithoutExtension(AppDomain.CurrentDomain.FriendlyName)
                Return a.GetName().Name
            End Get
        End Property

        Public Shared ReadOnly Property Title As String
            Get
                Dim a = Reflection.Assembly.GetEntryAssembly()
                If a IsNot Nothing Then
                    Dim t = CType(Attribute.GetCustomAttribute(a, GetType(Reflection.AssemblyTitleAttribute)), Reflection.AssemblyTitleAttribute)
                    If t IsNot Nothing AndAlso t.Title <> "" Then Return t.Title
                End If
                Return EXEName
            End Get
        End Property
    End Class

    Public Module bmBase

        Public gWorkDir As String = ""
        Public gINIFile As String = ""
        Public gLOGFile As String = ""
        Public LLID As String = ""
        Public gAmtFmt As String = "#,##0"
        Public gCalendar As String = "yyyy/MM/dd"
        Public gDateSep As String = "/"
        Public gCnt As ADODB.Connection
        Public gCntStr As String = ""
        Public gDS As String = ""
        Public gDBPwd As String = ""
        Public gDBType As String = ""
        Public gIDMENUCNTSTR As String = ""
        Public goFC_IDMENU As FitsAPI.FitsConnection
        Public gOPDate As String = ""
        Public gUserID As String = ""
        Public vMsg As String = ""

        Private ReadOnly moLogLock As New Object

#Region "Settings"

        ''' <summary>Sets gINIFile (App.Path\..\DAT\ini unless a folder is given) and the globals kept in its [PARAM].</summary>
        Public Sub InitGlobal(ByVal psIni As String, ByVal psPath As String)
            If psPath = "" Then psPath = App.Path & "\..\DAT\"
            gINIFile = AddBackslash(psPath, "\") & psIni
            LLID = getIni("PARAM", "LLID")
            If LLID = "" Then LLID = CStr(Globalization.CultureInfo.CurrentCulture.LCID)
            gAmtFmt = getIni("PARAM", "AmtFmt")
            If gAmtFmt = "" Then gAmtFmt = "#,##0"
            gCalendar = getIni("PARAM", "Calendar")      'a .NET date pattern
            If gCalendar = "" Then gCalendar = "yyyy/MM/dd"
            gDateSep = getIni("PARAM", "DateSep")
            If gDateSep = "" Then gDateSep = "/"
        End Sub

        Public Function getIni(ByVal psKey As String) As String
            Return getIni(gINIFile, "PARAM", psKey)
        End Function

        Public Function getIni(ByVal psSection As String, ByVal psKey As String) As String
            Return getIni(gINIFile, psSection, psKey)
        End Function

        ''' <summary>The value of key in [section] of the file; "" when the file, section or key is missing.</summary>
        Public Function getIni(ByVal psFile As String, ByVal psSection As String, ByVal psKey As String) As String
            Dim lines = IniLines(psFile)
            Dim i = IniFind(lines, psSection, psKey)
            If i < 0 Then Return ""
            Return Trim(Mid(lines(i), InStr(lines(i), "=") + 1))
        End Function

        Public Sub putIni(ByVal psSection As String, ByVal psKey As String, ByVal psValue As String)
            putIni(gINIFile, psSection, psKey, psValue)
        End Sub

        ''' <summary>Writes key=value into [section] of the file, adding the section or the key when missing.</summary>
        Public Sub putIni(ByVal psFile As String, ByVal psSection As String, ByVal psKey As String, ByVal psValue As String)
            Dim lines = IniLines(psFile)
            Dim lsLine = psKey & "=" & psValue
            Dim i = IniFind(lines, psSection, psKey)
            If i >= 0 Then
                lines(i) = lsLine
            ElseIf IniSection(lines, psSection) < 0 Then
                lines.Add("[" & psSection & "]")
                lines.Add(lsLine)
            Else
                i = IniSection(lines, psSection) + 1
                Dim liLast = i
                Do While i < lines.Count AndAlso Not lines(i).Trim().StartsWith("[")
                    If lines(i).Trim() <> "" Then liLast = i + 1
                    i += 1
                Loop
                lines.Insert(liLast, lsLine)
            End If
            IO.File.WriteAllLines(FSPath(psFile), lines)
        End Sub

        Private Function IniLines(ByVal psFile As String) As List(Of String)
            Dim p = FSPath(psFile)
            If p = "" OrElse Not IO.File.Exists(p) Then Return New List(Of String)
            Return New List(Of String)(IO.File.ReadAllLines(p))
        End Function

        Private Function IniSection(ByVal lines As List(Of String), ByVal psSection As String) As Integer
            For i = 0 To lines.Count - 1
                If String.Equals(lines(i).Trim(), "[" & psSection & "]", StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Private Function IniFind(ByVal lines As List(Of String), ByVal psSection As String, ByVal psKey As String) As Integer
            Dim i = IniSection(lines, psSection)
            If i < 0 Then Return -1
            For i = i + 1 To lines.Count - 1
                Dim s = lines(i).Trim()
                If s.StartsWith("[") Then Exit For
                Dim k = InStr(s, "=")
                If k > 1 AndAlso Not s.StartsWith(";") AndAlso String.Equals(Left(s, k - 1).Trim(), psKey, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Function CheckIDE() As Boolean
            Return Diagnostics.Debugger.IsAttached
        End Function

        ''' <summary>Opens an ADODB connection within the timeout; False when it can't (gDS names the data source).</summary>
        Public Function ConnectADO(ByVal psCntStr As String, ByRef poCnn As ADODB.Connection, ByVal piTimeOut As Integer) As Boolean
            Dim m = Text.RegularExpressions.Regex.Match(psCntStr, "(?:Database|Data Source|DSN)\s*=\s*([^;]*)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            gDS = If(m.Success, m.Groups(1).Value, "")
            Try
                poCnn = New ADODB.Connection
                poCnn.ConnectionTimeout = piTimeOut
                poCnn.Open(psCntStr)
                Return True
            Catch ex As Exception
                WriteLog("ConnectADO " & gDS & ": " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Records the database type of a connection string (the type names of the INI's DBProvider).</summary>
        Public Sub SetDBType(ByVal psCntStr As String)
            Dim s = UCase(psCntStr)
            If s.Contains("SQLITE") Then
                gDBType = "SQ3"
            ElseIf s.Contains("SQLOLEDB") Then
                gDBType = "SQL"
            ElseIf s.Contains("POSTGRESQL") Then
                gDBType = "PGSQL"
            ElseIf s.Contains("JET") Then
                gDBType = "JET"
            Else
                gDBType = ""
            End If
        End Sub

        ''' <summary>Key-XOR of each character, written as 4 hex digits a character.</summary>
        Public Function Encrypt(ByVal psText As String, ByVal psKey As String) As String
            Dim sb As New Text.StringBuilder
            For i = 0 To Len(psText) - 1
                sb.Append(Hex(AscW(psText(i)) Xor AscW(psKey(i Mod psKey.Length))).PadLeft(4, "0"c))
            Next
            Return sb.ToString()
        End Function

#End Region

#Region "Log and errors"

        ''' <summary>Appends a dated line to the log: psFile (a bare name is under gWorkDir), else gWorkDir\EXEName_yyyyMMdd.log.</summary>
        Public Sub WriteLog(ByVal psMsg As String, Optional ByVal psFile As String = "")
            Try
                If psFile = "" Then psFile = App.EXEName & "_" & Format(Now, "yyyyMMdd") & ".log"
                Dim p = FSPath(psFile)
                If IO.Path.GetDirectoryName(p) = "" Then p = IO.Path.Combine(FSPath(gWorkDir), p)
                SyncLock moLogLock
                    Dim d = IO.Path.GetDirectoryName(IO.Path.GetFullPath(p))
                    If Not IO.Directory.Exists(d) Then IO.Directory.CreateDirectory(d)
                    IO.File.AppendAllText(p, Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & psMsg & Environment.NewLine)
                End SyncLock
            Catch
            End Try
        End Sub

        Public Sub WriteAPLog(ByVal psExe As String, ByVal psProc As String, ByVal psMsg As String, ByVal poData As Object)
            WriteLog(psExe & " " & psProc & ": " & psMsg)
        End Sub

        Public Sub WriteErr(ByVal ex As Exception, ByVal psWhere As String)
            WriteLog("ERROR " & psWhere & ": " & ex.ToString())
        End Sub

        ''' <summary>Logs the current Err of the caller.</summary>
        Public Sub ErrorSave(ByVal psProc As String, Optional ByVal psMsg As String = "")
            WriteLog("ERROR " & psProc & ": " & Err.Number & " " & Err.Description & " " & psMsg)
        End Sub

        ''' <summary>Logs the current Err of the caller and shows it.</summary>
        Public Sub ErrorProc(ByVal psProc As String)
            Dim lsMsg = psProc & ": " & Err.Number & " " & Err.Description
            ErrorSave(psProc)
            MsgBox(lsMsg, MsgBoxStyle.Critical, App.Title)
        End Sub

#End Region

#Region "Text"

        ''' <summary>The program's text in the display language; there is no translation table, so the text itself.</summary>
        Public Function _T(ByVal psText As String, Optional ByVal psContext As String = "") As String
            Return psText
        End Function

        Private Function Str0(ByVal v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Return CStr(v)
        End Function

        Public Function ValFS(ByVal v As Object) As Double
            If v Is Nothing OrElse IsDBNull(v) Then Return 0
            If TypeOf v Is String Then Return Val(CStr(v).Replace(",", ""))
            Return CDbl(v)
        End Function

        Public Function LeftFS(ByVal v As Object, ByVal piLen As Integer) As String
            Return Left(Str0(v), piLen)
        End Function

        Public Function RightFS(ByVal v As Object, ByVal piLen As Integer) As String
            Return Right(Str0(v), piLen)
        End Function

        ''' <summary>VB6 Format: numbers (and numeric text) with a number pattern, dates (and date text) with a VB6 date pattern.</summary>
        Public Function FormatFS(ByVal v As Object, ByVal psFmt As String) As String
            If TypeOf v Is String Then
                If IsNumeric(v) Then
                    v = CDbl(v)
                ElseIf IsDate(v) Then
                    v = CDate(v)
                Else
                    ' Text that is neither a number nor a date comes back unchanged in this stub,
                    ' while VB6 Format still applies the string codes @, &, < and > to it ("abc"
                    ' with ">" gives "ABC" there).
                    Return CStr(v)
                End If
            End If
            ' Named date formats such as Short Date or Long Time are not recognised here and go
            ' through the letter-by-letter mapping, while VB6 Format expands them.
            If TypeOf v Is Date Then Return CDate(v).ToString(DateFmtVB6(psFmt))
            ' The pattern goes straight to .NET custom numeric formatting, so VB6 named formats
            ' such as Standard, Percent or Currency are not expanded the way VB6 Format expands
            ' them.
            Return CDbl(v).ToString(psFmt)
        End Function

        ''' <summary>VB6 date pattern to .NET: letters in any case, m after h is minutes, h is 24-hour, n minutes.</summary>
        Private Function DateFmtVB6(ByVal psFmt As String) As String
            Dim sb As New Text.StringBuilder
            Dim lbAfterH = False
            Dim i = 0
            Do While i < psFmt.Length
                Dim c = Char.ToLower(psFmt(i))
                Dim n = 1
                Do While i + n < psFmt.Length AndAlso Char.ToLower(psFmt(i + n)) = c
                    n += 1
                Loop
                Select Case c
                    ' A lone y gives a two-digit year in this stub, while in VB6 Format y is the
                    ' day of the year.
                    Case "y"c
                        sb.Append(If(n > 2, "yyyy", "yy"))
                    ' Runs longer than four d's are cut to dddd (full weekday name), while VB6
                    ' Format gives the short date for ddddd and the long date for dddddd.
                    Case "d"c
                        sb.Append("d"c, Math.Min(n, 4))
                    Case "h"c
                        ' h always gives a 24-hour hour here; VB6 Format uses the 12-hour clock
                        ' when the pattern holds AM/PM, which this stub does not recognise (its M
                        ' becomes a month or minute code and the A and P stay literal).
                        sb.Append("H"c, Math.Min(n, 2))
                    Case "m"c
                        sb.Append(If(lbAfterH, "m"c, "M"c), Math.Min(n, If(lbAfterH, 2, 4)))
                    Case "n"c
                        sb.Append("m"c, Math.Min(n, 2))
                    Case "s"c
                        sb.Append("s"c, Math.Min(n, 2))
                    ' Every other character is escaped as a literal, so / and : are printed as
                    ' they are, not as the system's date and time separators that VB6 Format puts
                    ' there; VB6 codes such as w, ww, q and c are also printed as plain letters
                    ' here.
                    Case Else
                        For k = 1 To n
                            sb.Append("\"c).Append(psFmt(i))
                        Next
                End Select
                If Char.IsLetter(c) Then lbAfterH = (c = "h"c)
                i += n
            Loop
            Return sb.ToString()
        End Function

        ''' <summary>An amount rounded to the decimals of gAmtFmt.</summary>
        Public Function TrimAmtFS(ByVal v As Object) As Double
            Dim k = InStr(gAmtFmt, ".")
            Dim liDec = If(k = 0, 0, Len(gAmtFmt) - k)
            Return Math.Round(ValFS(v), liDec, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>The text right-aligned in piLen characters, filled with 0.</summary>
        Public Function FixLenRightWith0(ByVal psText As String, ByVal piLen As Integer) As String
            Return Right(New String("0"c, piLen) & psText, piLen)
        End Function

        ''' <summary>A SQL string literal: 'text' with quotes doubled (N'...' when pbUnicode).</summary>
        Public Function QuotStr(ByVal psText As String, Optional ByVal pbUnicode As Boolean = False) As String
            Return If(pbUnicode, "N'", "'") & Replace(psText & "", "'", "''") & "'"
        End Function

        Public Function CVDate(ByVal v As Object) As Date
            Return CDate(v)
        End Function

        ''' <summary>The first piLen bytes as 2-digit hex, joined by psSep.</summary>
        Public Function HexDumpA(ByVal pBytes As Byte(), ByVal piLen As Integer, ByVal psSep As String) As String
            If pBytes Is Nothing Then Return ""
            Dim s(Math.Min(piLen, pBytes.Length) - 1) As String
            For i = 0 To s.Length - 1
                s(i) = pBytes(i).ToString("X2")
            Next
            Return String.Join(psSep, s)
        End Function

        ''' <summary>Bit piBit (0 = lowest) of the byte: 0 or 1.</summary>
        Public Function GetBit(ByVal pByte As Byte, ByVal piBit As Integer) As Integer
            Return (pByte >> piBit) And 1
        End Function

        ''' <summary>A colour written "&amp;Hxxxxxx" (VB6 BGR when pbOle, else RGB); the default for any other text.</summary>
        Public Function TranlateColor(ByVal psColor As Object, ByVal poDefault As Color, ByVal pbOle As Boolean) As Color
            Dim s = Trim(Str0(psColor))
            If Not s.StartsWith("&H", StringComparison.OrdinalIgnoreCase) Then Return poDefault
            Try
                Dim v = Convert.ToInt32(s.Substring(2).TrimEnd("&"c), 16)
                If pbOle Then Return ColorTranslator.FromOle(v)
                Return Color.FromArgb(v Or &HFF000000)
            Catch
                Return poDefault
            End Try
        End Function

        ''' <summary>The card scheme from the number's first digits; "" when not known.</summary>
        Public Function GetCreditCardType(ByVal psCardNo As String) As String
            Dim s = Trim(psCardNo & "")
            Select Case True
                Case s.StartsWith("4") : Return "VISA"
                Case s Like "5[1-5]*" : Return "MASTER"
                Case s.StartsWith("34"), s.StartsWith("37") : Return "AMEX"
                Case s.StartsWith("35") : Return "JCB"
                Case s.StartsWith("36"), s.StartsWith("38"), s.StartsWith("30") : Return "DINERS"
            End Select
            Return ""
        End Function

#End Region

#Region "Files and processes"

        ''' <summary>A Windows path as this system takes it: on Linux "\" is "/" and a drive letter is dropped (C:\APClient is /APClient).</summary>
        Public Function FSPath(ByVal psPath As String) As String
            If psPath Is Nothing OrElse IO.Path.DirectorySeparatorChar = "\"c Then Return psPath
            Dim s = psPath.Replace("\"c, "/"c)
            If s.Length >= 2 AndAlso s(1) = ":"c AndAlso Char.IsLetter(s(0)) Then s = s.Substring(2)
            Return s
        End Function

        Public Function DirExists(ByVal psDir As String) As Boolean
            Return IO.Directory.Exists(FSPath(psDir))
        End Function

        Public Function FileExists(ByVal psFile As String) As Boolean
            Return IO.File.Exists(FSPath(psFile))
        End Function

        Public Function AddBackslash(ByVal psPath As String, Optional ByVal psSep As String = "\") As String
            If psPath = "" OrElse psPath.EndsWith(psSep) Then Return psPath
            Return psPath & psSep
        End Function

        ''' <summary>Writes the text as the whole file (UTF-8 unless an encoding is given).</summary>
        Public Sub WriteText(ByVal psText As String, ByVal psFile As String, Optional ByVal poEncoding As Text.Encoding = Nothing)
            Dim p = FSPath(psFile)
            Try
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(p)))
                IO.File.WriteAllText(p, psText, If(poEncoding, New Text.UTF8Encoding(False)))
            Catch ex As Exception
                WriteLog("WriteText " & psFile & ": " & ex.Message)
            End Try
        End Sub

        ''' <summary>Starts a program (a bare name is looked for in App.Path); a missing one is logged.</summary>
        Public Sub StartProg(ByVal psExe As String, ByVal psArgs As String, ByVal piWinStyle As Integer)
            Dim p = FSPath(psExe)
            If Not IO.Path.IsPathRooted(p) Then p = IO.Path.Combine(App.Path, p)
            If Not IO.File.Exists(p) Then
                WriteLog("StartProg: not found " & p)
                Exit Sub
            End If
            Try
                Dim si As New Diagnostics.ProcessStartInfo(p, psArgs)
                si.UseShellExecute = False
                If piWinStyle = 0 Then si.WindowStyle = Diagnostics.ProcessWindowStyle.Hidden
                Diagnostics.Process.Start(si)
                WriteLog("StartProg: " & p & " " & psArgs)
            Catch ex As Exception
                WriteLog("StartProg " & p & ": " & ex.Message)
            End Try
        End Sub

        Public Sub KillProcessFS(ByVal psName As String)
            For Each p In Diagnostics.Process.GetProcessesByName(psName)
                Try
                    p.Kill()
                    WriteLog("KillProcess: " & psName & " " & p.Id)
                Catch ex As Exception
                    WriteLog("KillProcess " & psName & ": " & ex.Message)
                End Try
            Next
        End Sub

        ''' <summary>Whether a network printer answers on its raw port (host or host:port, port 9100 when not given).</summary>
        Public Function CheckNetPrinter(ByVal psIP As String, ByRef psMsg As String) As Boolean
            Dim lsHost = Trim(psIP)
            Dim liPort = 9100
            Dim k = InStrRev(lsHost, ":")
            If k > 0 Then
                liPort = CInt(Mid(lsHost, k + 1))
                lsHost = Left(lsHost, k - 1)
            End If
            Try
                Using c As New Net.Sockets.TcpClient
                    Dim ar = c.BeginConnect(lsHost, liPort, Nothing, Nothing)
                    If Not ar.AsyncWaitHandle.WaitOne(2000) Then
                        psMsg = psIP & ": no answer"
                        Return False
                    End If
                    c.EndConnect(ar)
                End Using
                psMsg = ""
                Return True
            Catch ex As Exception
                psMsg = psIP & ": " & ex.Message
                Return False
            End Try
        End Function

#End Region

#Region "UI"

        Public Sub DoEvents()
            Application.DoEvents()
        End Sub

        ''' <summary>Waits the seconds while the screen keeps working.</summary>
        Public Sub Pause(ByVal pdSeconds As Double)
            Dim sw = Diagnostics.Stopwatch.StartNew()
            Do While sw.Elapsed.TotalSeconds < pdSeconds
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
        End Sub

        ''' <summary>Puts the form's caption and its labels' and buttons' texts through _T.</summary>
        Public Sub initCaption(ByVal poForm As Form)
            poForm.Text = _T(poForm.Text, poForm.Name)
            CaptionOf(poForm.Controls, poForm.Name)
        End Sub

        Private Sub CaptionOf(ByVal poCtls As Control.ControlCollection, ByVal psForm As String)
            For Each c As Control In poCtls
                If TypeOf c Is Label OrElse TypeOf c Is ButtonBase OrElse TypeOf c Is GroupBox Then
                    Dim s = _T(c.Text, psForm)
                    If s <> c.Text Then c.Text = s
                End If
                CaptionOf(c.Controls, psForm)
            Next
        End Sub

        Public Sub CCenterForm(ByVal poForm As Form)
            Dim wa = Screen.PrimaryScreen.WorkingArea
            poForm.StartPosition = FormStartPosition.Manual
            poForm.Location = New Point(wa.Left + (wa.Width - poForm.Width) \ 2, wa.Top + (wa.Height - poForm.Height) \ 2)
        End Sub

        Public Sub RBottomForm(ByVal poForm As Form)
            Dim wa = Screen.PrimaryScreen.WorkingArea
            poForm.StartPosition = FormStartPosition.Manual
            poForm.Location = New Point(wa.Right - poForm.Width, wa.Bottom - poForm.Height)
        End Sub

        ''' <summary>Shows the message in the label (and keeps it piSeconds before going on).</summary>
        Public Sub DisplblMsg(ByVal poLabel As Control, ByVal psMsg As String, ByVal piSeconds As Integer)
            poLabel.Text = psMsg
            poLabel.Visible = True
            poLabel.Refresh()
            If piSeconds > 0 Then Pause(piSeconds)
        End Sub

        ''' <summary>Flashes the control piTimes (back colour to highlight and back), without holding the screen.</summary>
        Public Sub FlashControl(ByVal poCtl As Control, ByVal piTimes As Integer)
            Dim lcBack = poCtl.BackColor
            Dim liTick = 0
            Dim t As New Timer With {.Interval = 150}
            AddHandler t.Tick, Sub()
                                   liTick += 1
                                   poCtl.BackColor = If(liTick Mod 2 = 1, SystemColors.Highlight, lcBack)
                                   If liTick >= piTimes * 2 Then
                                       t.Stop()
                                       t.Dispose()
                                   End If
                               End Sub
            t.Start()
        End Sub

#End Region

    End Module

End Namespace
