<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
''' <summary>
''' Shared test helper: fresh SQLite databases made from the schemas in DB\ (by the sqlite3 CLI),
''' and no test running beside another (they share the program's forms, globals and registry).
''' </summary>
Public Module TestDb
    ''' <summary>The repository's DB folder (the tests run from EXE\).</summary>
    Public ReadOnly Property SchemaDir As String =
        IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "DB"))

    ''' <summary>
    ''' Makes psDir/psSchema.db from DB/psSchema.sql (psDir "" = a new temp folder) and returns
    ''' its full path.
    ''' </summary>
    Public Function NewTestDb(Optional ByVal psSchema As String = "BKSQL", Optional ByVal psDir As String = "") As String
        If psDir = "" Then psDir = IO.Path.Combine(IO.Path.GetTempPath(), "avm03_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(psDir)
        Dim lsDb As String = IO.Path.Combine(psDir, psSchema & ".db")
        Dim lsSql As String = IO.Path.Combine(SchemaDir, psSchema & ".sql")
        Dim lP = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("sqlite3", """" & lsDb & """ "".read '" & lsSql & "'""") With {.UseShellExecute = False})
        lP.WaitForExit()
        If lP.ExitCode <> 0 Then Throw New InvalidOperationException("sqlite3 failed on " & lsSql)
        Return lsDb
    End Function

    ''' <summary>The program's connection string for a database file.</summary>
    Public Function TestCntStr(ByVal psDbPath As String) As String
        Return "DRIVER=SQLite3 ODBC Driver;Database=" & psDbPath & ";"
    End Function

    ' A click as the user makes it, also on controls the designer keeps hidden.
    Public Sub Tap(ByVal pCtl As Windows.Forms.Control)
        GetType(Windows.Forms.Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pCtl, {EventArgs.Empty})
    End Sub

    ' Runs pAct while a timer hands each modal dialog it opens (the one on top) to pAnswer, after
    ' the tick: Mono fires no tick while one runs, so a dialog that an answer opens is answered too.
    Public Sub Answering(ByVal pAnswer As Action(Of Windows.Forms.Form), ByVal pAct As Action)
        Dim t As New Windows.Forms.Timer With {.Interval = 200}
        Dim lbBusy As Boolean = False
        AddHandler t.Tick, Sub()
                               If lbBusy Then Exit Sub
                               For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms
                                   If f.Visible AndAlso f.Modal AndAlso f.Enabled Then
                                       lbBusy = True
                                       f.BeginInvoke(New Action(Sub()
                                                                    lbBusy = False
                                                                    pAnswer(f)
                                                                End Sub))
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            pAct()
        Finally
            t.Stop()
        End Try
    End Sub

End Module

