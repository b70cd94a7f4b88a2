' Rules of the FitsVBUtility and HurcoCRC replacements that the program rests on.
' They change the globals gINIFile and gWorkDir: run alone.
Public Class UtilityTests

    Private Shared Function TempIni() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "avm03_" & Guid.NewGuid().ToString("N") & ".ini")
    End Function

    <Fact>
    Public Sub Ini_RoundTripAndMissingKeys()
        Dim f = TempIni()
        Try
            Assert.Equal("", getIni(f, "PARAM", "AVM"))               'no file
            putIni(f, "PARAM", "AVM", "N")
            putIni(f, "PORT", "COM6", "127.0.0.1:7006")
            putIni(f, "PARAM", "AVMTEST", "Y")                          'new key in an existing section
            putIni(f, "PARAM", "AVM", "Y")                              'replaced in place
            Assert.Equal("Y", getIni(f, "param", "avm"))
            Assert.Equal("Y", getIni(f, "PARAM", "AVMTEST"))
            Assert.Equal("127.0.0.1:7006", getIni(f, "PORT", "COM6"))
            Assert.Equal("", getIni(f, "PARAM", "COM6"))                'key of another section
            Assert.Equal("", getIni(f, "NONE", "AVM"))
            Assert.Single(Array.FindAll(IO.File.ReadAllLines(f), Function(s) s.StartsWith("AVM=")))
            gINIFile = f                                                'the 1-, 2- and 3-argument forms read gINIFile
            putIni("PARAM", "MenuJPG", "C:\Image")
            Assert.Equal("C:\Image", getIni("MenuJPG"))
            Assert.Equal("Y", getIni("PARAM", "AVM"))
        Finally
            IO.File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub FormatFS_FollowsVB6Patterns()
        Dim d = New Date(2026, 3, 5, 14, 7, 9)
        Assert.Equal("202603", FormatFS(d, "YYYYMM"))
        Assert.Equal("14:07:09", FormatFS(d, "HH:mm:SS"))
        Assert.Equal("1407", FormatFS(CStr(d), "hhmm"))                 'date text, 24-hour clock
        Assert.Equal("0012", FormatFS("12", "0000"))
        Assert.Equal("1,234", FormatFS(1234, "#,##0"))
    End Sub

    <Fact>
    Public Sub CRC_MatchesTheHardCodedFrames()
        Dim crc = New HurcoCRC.CRC16CCITT(HurcoCRC.CRC16CCITT.InitialCRCValue.NonZero1)
        Assert.Equal(New Byte() {&H12, &H2}, crc.ComputeCheckSumBytes(New Byte() {&H80, &H1, &H7}))
        Assert.Equal(New Byte() {&H6, &H2}, crc.ComputeCheckSumBytes(New Byte() {&H80, &H1, &H1}))
        Assert.Equal(New Byte() {&H3F, &H82}, crc.ComputeCheckSumBytes(New Byte() {&H80, &H1, &HA}))
        Assert.Equal(New Byte() {&H35, &H82}, crc.ComputeCheckSumBytes(New Byte() {&H80, &H1, &H9}))
    End Sub

    <Fact>
    Public Sub Port_ExchangesBytesOverTcpAndTimesOut()
        Dim f = TempIni()
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Try
            gINIFile = f
            putIni("PORT", "COM6", "127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port)
            Dim h As IntPtr
            Assert.True(PortOpen("COM6", h, 115200, 0, 300, 8))
            Using s = l.AcceptSocket()
                Assert.True(PortPut(h, New Byte() {&H5A, &H80, &H1, &H7, &H12, &H2}))
                Dim got(5) As Byte
                Assert.Equal(6, s.Receive(got))
                Assert.Equal("5A 80 01 07 12 02", HexDumpA(got, 10, " "))
                s.Send(New Byte() {&H5A, &H80, &H1})                     'a short answer
                Dim buf(10) As Byte, n As Integer
                Dim sw = Diagnostics.Stopwatch.StartNew()
                Assert.True(PortRead(h, buf, 6, n))
                Assert.Equal(3, n)
                Assert.InRange(sw.ElapsedMilliseconds, 250, 2000)        'waited for the rest up to the timeout
                s.Send(New Byte() {&HF0, &H1, &H2, &H3, &H4, &H5, &H6})
                Assert.True(PortRead(h, buf, 6, n))
                Assert.Equal(6, n)
                Assert.Equal("F0 01 02 03 04 05", HexDumpA(buf, 6, " "))
            End Using
            Assert.True(PortClose(h))
            Assert.True(PortClose(IntPtr.Zero))                          'never opened
            Assert.False(PortOpen("COM9", h, 9600, 0, 300, 8))           'no [PORT] entry
            l.Stop()
            Assert.False(PortOpen("COM6", h, 115200, 0, 300, 8))         'nobody listening
        Finally
            l.Stop()
            IO.File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub ConnectADO_OpensOrReportsTheDataSource()
        Dim cnn As ADODB.Connection = Nothing
        Assert.True(ConnectADO(TestCntStr(NewTestDb()), cnn, 5))
        Assert.Equal(1, cnn.State)
        Dim lsBad = "/nonexistent_" & Guid.NewGuid().ToString("N") & "/BKSQL.db"
        Assert.False(ConnectADO(TestCntStr(lsBad), cnn, 5))
        Assert.Equal(lsBad, gDS)
    End Sub

    <Fact>
    Public Sub WriteLog_WorksWithAWindowsDrivePath()
        Dim d = "C:\AVM03Test" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim lsWorkDir = gWorkDir
        Try
            gWorkDir = d
            WriteLog("first")
            WriteLog("second", "other.log")
            Assert.True(DirExists(d))
            Dim logs = IO.Directory.GetFiles(FSPath(d), App.EXEName & "_*.log")
            Assert.Matches("^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d first$", Assert.Single(IO.File.ReadAllLines(Assert.Single(logs))))
            Assert.True(FileExists(d & "\other.log"))
        Finally
            gWorkDir = lsWorkDir
            If DirExists(d) Then IO.Directory.Delete(FSPath(d), True)
        End Try
    End Sub

End Class
