' Jobs through the program's own code: the start (as a process), browsing the menu's pages,
' clearing the order, the required flavour, the staff exit behind the login, the pre-order
' pickup.
Public Class JobTests

    Public Sub New()
        ' Each test gets its own database, because a new instance is created per test. The
        ' My.Forms instances are shared between tests, though, so the tests reset their grids
        ' themselves.
        FitsDB.goFC = New FitsConnection(TestCntStr(NewTestDb()))
        gOPDate = Format(Now, "yyyy/MM/dd")
        FitsDB.goFC.Query("INSERT INTO MENUTYPE (TypeNo, TypeName, Remark, Discount) VALUES (1, 'N', '', 0)")
        ' Beef costs 100 at the first price. Its notes are Egg, whose Remark is 10, and Spicy.
        FitsDB.goFC.Query("INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, ItemType, Price1, Price2, Price3, KPType, ItemCode, AvailQty, AvailTime, CtrlFlag, Remark, OpenCode) " &
                          "VALUES (1, 1, 'Beef', '', 100, 0.01, 0.01, '', 'A1', 0, '', '', '', '')")
        FitsDB.goFC.Query("INSERT INTO MENUNOTE (TypeNo, ListNo, ItemNote, Remark) VALUES (1, 1, 'Egg', '10'), (1, 2, 'Spicy', '')")
    End Sub

    Private Shared Sub OrderBeef()
        ' Whatever dialog appears while ordering is answered by tapping its cmdOK.
        Answering(Sub(f) Tap(f.Controls.Find("cmdOK", True)(0)),
                  Sub() AVM03.My.MyProject.Forms.fmList.AddOrderTmp(1, "Beef", AVM03.My.MyProject.Forms.fmAVM03.fgTmp))
    End Sub

    <Fact>
    Public Sub Start_ReachesWelcomeAfterItsStartUpWork()
        Dim lsTmp = IO.Path.Combine(IO.Path.GetTempPath(), "avm03_" & Guid.NewGuid().ToString("N"))
        ' The program runs from an EXE folder, with its INI placed in a DAT folder beside it.
        Dim lsExe = IO.Path.Combine(lsTmp, "EXE"), lsIni = IO.Path.Combine(lsTmp, "DAT", "AP7.ini")
        IO.Directory.CreateDirectory(lsExe) : IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(lsIni))
        For Each f In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            Dim n = IO.Path.GetFileName(f)
            ' Only the program, the stub library, the System assemblies and the images are copied
            ' into the run folder.
            If n.StartsWith("AVM03.exe") OrElse n = "stubs.dll" OrElse n.StartsWith("System.") OrElse n.EndsWith(".jpg") Then IO.File.Copy(f, IO.Path.Combine(lsExe, n))
        Next
        ' every port of the settings at a loopback port nobody listens on
        IO.File.WriteAllText(lsIni, Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(IO.Path.Combine(SchemaDir, "..", "DAT", "AP7.ini")),
            "127\.0\.0\.1:\d+", Function(m)
                                     ' A free port is taken and released at once. Every port
                                     ' address in the INI then points where nothing is listening.
                                     Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                                     l.Start()
                                     Dim n = CType(l.LocalEndpoint, Net.IPEndPoint).Port
                                     l.Stop()
                                     Return "127.0.0.1:" & n
                                 End Function))
        ' Both databases the program opens are created under the run's own DB folder.
        Dim oFC As New FitsConnection(TestCntStr(NewTestDb("BKSQL", IO.Path.Combine(lsTmp, "DB"))))
        NewTestDb("BK35MENU", IO.Path.Combine(lsTmp, "DB"))
        ' One check is 91 days old and one is from today. The start-up cleanup should remove only
        ' the old one.
        oFC.Query("INSERT INTO OCHECK (CheckNo, CheckDate) VALUES ('old', ?), ('new', ?)", Format(Now.AddDays(-91), "yyyy/MM/dd"), Format(Now, "yyyy/MM/dd"))
        ' the program's own registry default (work dir C:\APClient): a HOME of its own keeps other runs' settings out
        Dim lsLog = "/APClient/AVM03_" & Format(Now, "yyyyMMdd") & ".log"
        ' The log file may already hold earlier runs, so only the bytes after its current length
        ' are read.
        Dim lnFrom = If(IO.File.Exists(lsLog), New IO.FileInfo(lsLog).Length, 0L), lsNew = ""
        Dim oPSI As New Diagnostics.ProcessStartInfo("mono", "AVM03.exe") With {.WorkingDirectory = lsExe, .UseShellExecute = False}
        ' MONO_IOMAP=all makes the runtime lenient about path case and separators.
        oPSI.EnvironmentVariables("MONO_IOMAP") = "all" : oPSI.EnvironmentVariables("HOME") = lsTmp
        Dim oP = Diagnostics.Process.Start(oPSI)
        Try
            Dim sw = Diagnostics.Stopwatch.StartNew()
            ' The run counts as done when the log shows the AP7Path line for this EXE folder and a
            ' later AVM_ClearTxnData line.
            Dim fDone = Function() lsNew.Contains("AP7Path=>" & lsExe) AndAlso lsNew.IndexOf("AVM_ClearTxnData:", lsNew.IndexOf("AP7Path=>" & lsExe)) > 0
            ' The loop polls every 100 ms and stops on success, when the process exits, or after
            ' 30 s.
            Do Until fDone() OrElse oP.HasExited OrElse sw.ElapsedMilliseconds > 30000
                Threading.Thread.Sleep(100)
                If IO.File.Exists(lsLog) Then
                    ' ReadWrite sharing is needed because the running program keeps the log open
                    ' for writing.
                    Using s As New IO.FileStream(lsLog, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                        s.Position = lnFrom
                        lsNew = New IO.StreamReader(s).ReadToEnd()
                    End Using
                End If
            Loop
            Assert.False(oP.HasExited)                                          'up, at the welcome screen
            Assert.Contains("IDMENU connect OK", lsNew)
            Assert.True(fDone())                                                'this run logged its clearing after the welcome screen
            ' Start-up writes AVM=Y into the INI as a line of its own.
            Assert.Contains(vbLf & "AVM=Y", IO.File.ReadAllText(lsIni))
            Assert.Equal(Format(Now, "yyyy/MM/dd"), oFC.Param("OPDate", ""))
            Assert.Equal("Y", oFC.Param("UseAVM", ""))
            ' After start-up, TBLINFO holds exactly tables 88 and 99.
            Assert.Equal("88,99", oFC.Execute("SELECT group_concat(TblNo) AS t FROM (SELECT TblNo FROM TBLINFO ORDER BY TblNo)", 0)("t") & "")
            Assert.Equal("new", oFC.Execute("SELECT group_concat(CheckNo) AS c FROM OCHECK", 0)("c") & "")   'older than 90 days: gone
        Finally
            ' The process is killed if it is still up, and waited on, so that its files are
            ' released before the delete.
            If Not oP.HasExited Then oP.Kill()
            oP.WaitForExit()
            Try
                IO.Directory.Delete(lsTmp, True)
            Catch ex As IO.IOException                                          'a file the killed run still wrote: the temp tree stays
            End Try
        End Try
    End Sub

    <Fact>
    Public Sub ClearAll_EmptiesBothGridsAndTheTotal()
        Dim oMenu = AVM03.My.MyProject.Forms.fmAVM03, oList = AVM03.My.MyProject.Forms.fmList
        ' Rows = 1 leaves only each grid's header row, clearing anything an earlier test left on
        ' the shared forms.
        oList.fgTmp.Rows = 1 : oMenu.fgTmp.Rows = 1
        OrderBeef()
        ' Adding through fmList also puts the row on the menu form's grid.
        Assert.Equal(2, oMenu.fgTmp.Rows)
        Assert.Equal(100, oList.getTotal())
        ' A table is chosen first so that the test can show clearing resets it.
        AVM03.bmAVM.msTblNo = "88"
        oMenu.Show()
        Tap(oMenu.cmdClearAll)
        Assert.Equal(1, oMenu.fgTmp.Rows)
        Assert.Equal(1, oList.fgTmp.Rows)
        Assert.Equal(0, oList.getTotal())
        Assert.Equal("", oList.lblSubTotal.Text)
        Assert.Equal("", AVM03.bmAVM.msTblNo)                                   'the next customer picks again
        Assert.False(oMenu.Visible)
        Assert.True(AVM03.My.MyProject.Forms.fmWelcome.Visible)
    End Sub

    <Fact>
    Public Sub ItemNote_RequiredFlavourLandsOnTheRowWithoutCharge()
        Dim oList = AVM03.My.MyProject.Forms.fmList
        oList.fgTmp.Rows = 1
        ' With CtrlFlag AN, adding Beef brings up a button pick of its notes as well as fmItem.
        FitsDB.goFC.Query("UPDATE MENUITEM SET CtrlFlag = 'AN'")
        Answering(Sub(f)
                      ' fmItem is confirmed with OK. Any other form is taken to be the fmPickBtn
                      ' of notes.
                      If TypeOf f Is AVM03.fmItem Then Tap(CType(f, AVM03.fmItem).cmdOK) : Exit Sub
                      For Each c As Windows.Forms.Control In CType(f, AVM03.fmPickBtn).pnlBtn.Controls
                          If c.Text = "Egg" Then Tap(c)                                   'the note whose Remark is 10
                      Next
                  End Sub, Sub() oList.AddOrderTmp(1, "Beef", AVM03.My.MyProject.Forms.fmAVM03.fgTmp))
        Assert.Equal("Egg", oList.fgTmp(1, AVM03.fmList.FGTMP_ItemNote) & "")
        ' The price stays 100 even though Egg's Remark is 10, so the note adds no charge.
        Assert.Equal("100", oList.fgTmp(1, AVM03.fmList.FGTMP_Price) & "")
        Assert.Equal(100, oList.getTotal())

        ' These notes are under type 1001 with Remark Tea, which is the type and remark passed to
        ' ShowForm below.
        FitsDB.goFC.Query("INSERT INTO MENUNOTE (TypeNo, ListNo, ItemNote, Remark) VALUES (1001, 1, 'Ice', 'Tea'), (1001, 2, 'Iced', 'Tea')")
        Dim lsNote As String = "", lsAdd As String = ""
        Answering(Sub(f)
                      Dim lBoxes As Object = CType(f, AVM03.fmItemNote).plItem.Controls
                      ' Checking the second box clears the first, and the first is then unchecked
                      ' again, so only Iced is left.
                      lBoxes(0).Checked = True : lBoxes(1).Checked = True : lBoxes(0).Checked = False   'a note that starts the other cleared
                      Tap(CType(f, AVM03.fmItemNote).cmdOK)
                  End Sub, Sub() AVM03.My.MyProject.Forms.fmItemNote.ShowForm("1001", lsNote, lsAdd, "Tea"))    'as fmSetAuto asks for a set's item
        Assert.Equal("Iced", lsNote)
    End Sub

    <Fact>
    Public Sub StaffExit_AsksTheLoginAndRefusesAWrongPassword()
        ' The login checks the USERS table in the menu database, where user 01 has password 1234.
        goFC_IDMENU = New FitsConnection(TestCntStr(NewTestDb("BK35MENU")))
        goFC_IDMENU.Query("INSERT INTO USERS VALUES ('01', 'Boss', '1234')")
        Dim oW = AVM03.My.MyProject.Forms.fmWelcome, nAsked = 0
        Dim fAnswer = Sub(f As Windows.Forms.Form)
                          ' Password 9999 is wrong, so the login must not let the program exit.
                          nAsked += 1 : f.Controls.Find("txtUserID", True)(0).Text = "01" : f.Controls.Find("txtPasswd", True)(0).Text = "9999"
                          Tap(f.Controls.Find("cmdOK", True)(0))
                      End Sub
        Answering(fAnswer, Sub()
                               ' The taps end on the right corner, so a single left tap afterwards
                               ' completes right-then-left.
                               Tap(oW.lblExitL) : Tap(oW.lblExitL) : Tap(oW.lblExitR)   'corners in a wrong order
                           End Sub)
        Assert.Equal(0, nAsked)
        Answering(fAnswer, Sub() Tap(oW.lblExitL))                              'right corner then left: the login
        Assert.Equal(1, nAsked)                                                 'wrong password: still running
    End Sub

    <Fact>
    Public Sub Menu_TypesAndItemsTurnPages()
        Dim oMenu = AVM03.My.MyProject.Forms.fmAVM03
        Dim lFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' The private button lists give their sizes, so the data can be made one entry larger than
        ' each.
        Dim lTypes = CType(GetType(AVM03.fmAVM03).GetField("mTypeButtonList", lFlags).GetValue(oMenu), List(Of Windows.Forms.Button))
        Dim lItems = CType(GetType(AVM03.fmAVM03).GetField("mItemButtonList", lFlags).GetValue(oMenu), List(Of Windows.Forms.Button))
        ' Types 2 to Count + 1, together with type 1, give one type more than there are buttons.
        For t = 2 To lTypes.Count + 1
            FitsDB.goFC.Query("INSERT INTO MENUTYPE (TypeNo, TypeName, Remark, Discount) VALUES (?, ?, '', 0)", t, "T" & t)
        Next
        ' Beef plus items 2 to Count + 1 give type 1 one item more than there are item buttons.
        For n = 2 To lItems.Count + 1
            FitsDB.goFC.Query("INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, ItemType, Price1, Remark) VALUES (1, ?, ?, '', 10, '')", n, "I" & n)
        Next
        Dim lSeen As New List(Of String)
        oMenu.Show()
        ' Any message box is closed, so that it cannot block the steps.
        Answering(Sub(f) f.Close(), Sub()                                          'an error message closed
                                        GetType(AVM03.fmAVM03).GetMethod("DispMENUTYPE", lFlags).Invoke(oMenu, {""})   'as at the start
                                        ' The last type button holds the next-page text, and the
                                        ' first item button's Tag is Beef.
                                        lSeen.Add(lTypes(lTypes.Count - 1).Text & "," & lItems(0).Tag)
                                        Tap(lTypes(lTypes.Count - 1))
                                        lSeen.Add(lTypes(0).Text)
                                        ' Tapping the same button again turns back to the first
                                        ' page of types.
                                        Tap(lTypes(lTypes.Count - 1))
                                        lSeen.Add(lTypes(0).Text)
                                        Tap(oMenu.cmdNextPage)
                                        lSeen.Add(lItems(0).Tag)
                                    End Sub)
        Assert.Equal({"下一頁,Beef",                                               'one type more than buttons; the first type's items
                      "T" & lTypes.Count,                                         'the types that did not fit
                      "N",                                                        'back to the first page
                      "I" & lItems.Count + 1}, lSeen)                             'the items' next page
    End Sub

    <Fact>
    Public Sub PreOrder_PickedUpByItsNumberFillsTheOrder()
        ' Amount 230 = 2 × 100 for Beef + 30 for Tea.
        FitsDB.goFC.Query("INSERT INTO PO_H (OrderNo, ShipDate, Amt, PayType, UBNo) VALUES ('W-0007', ?, 230, '', '')", Format(Now, "yyyy/MM/dd"))
        FitsDB.goFC.Query("INSERT INTO PO_I (OrderNo, ListNo, TypeNo, ItemName, PriceType, PriceCap, ItemType, KPType, ItemCode, Qty, Price, Amt, Remark) VALUES " &
                          "('W-0007', 1, 1, 'Beef', '1', '', '', '', 'A1', 2, 100, 200, ''), ('W-0007', 2, 1, 'Tea', '1', '', '', '', 'A2', 1, 30, 30, 'Iced')")
        Dim oList = AVM03.My.MyProject.Forms.fmList, oW = AVM03.My.MyProject.Forms.fmWelcome
        oList.fgTmp.Rows = 1
        ' The pre-order flag is set only while ShowForm runs and is cleared afterwards, so other
        ' tests see it unset.
        AVM03.bmAVM.gsAVM_MPO = "Y"
        Try
            oW.ShowForm()
        Finally
            AVM03.bmAVM.gsAVM_MPO = ""
        End Try
        Assert.True(oW.cmdMPO_Pick2.Visible)
        Answering(Sub(f)
                      ' Typing only 7 is enough for the search to find order W-0007.
                      If TypeOf f Is AVM03.frmNumKey Then CType(f, AVM03.frmNumKey).txtKey.Text = "7" : Tap(CType(f, AVM03.frmNumKey).cmdOK) : Exit Sub
                      Tap(CType(f, AVM03.frmSure).cmdYes)                             'the order found: confirmed
                  End Sub, Sub() Tap(oW.cmdMPO_Pick2))
        ' The grid holds the header plus one row for each pre-order line.
        Assert.Equal(3, oList.fgTmp.Rows)
        Assert.Equal("Iced", oList.fgTmp(2, AVM03.fmList.FGTMP_ItemNote) & "")
        Assert.Equal(230, oList.getTotal())
    End Sub
End Class
