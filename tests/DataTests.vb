''' <summary>The data layer (ADODB and FitsAPI stand-ins) against a database made from DB/BKSQL.sql.</summary>
Public Class DataTests
    Private ReadOnly mFC As New FitsConnection(TestCntStr(NewTestDb()))

    Private Function Count(ByVal psSQL As String) As Integer
        Return CInt(mFC.Execute(psSQL, 0)(0))
    End Function

    <Fact>
    Public Sub Execute_RunsGivenOrPresetSQL_LoopReadsNullAsEmpty()
        mFC.Execute("INSERT INTO TBLAREA (AreaNo, AreaName) VALUES (1, '內用')", 0)
        mFC.Execute("INSERT INTO TBLAREA (AreaNo) VALUES (2)")
        mFC.SQL = "SELECT AreaNo, AreaName FROM TBLAREA ORDER BY AreaNo"
        Dim lRs As FitsRS = mFC.Execute("", 0)
        Dim lGot As New List(Of String)
        While Not lRs.EOF
            Dim lsName As String = lRs!areaname
            lGot.Add(lRs(0) & ":" & lsName)
            lRs.MoveNext()
        End While
        Assert.Equal({"1:內用", "2:"}, lGot)
    End Sub

    <Fact>
    Public Sub QuotDate_ComparesWithStoredTextDates()
        mFC.Execute("INSERT INTO INVOICE (InvNo, OPDate) VALUES ('AB00000001', '2026/12/14')", 0)
        mFC.Execute("INSERT INTO INVOICE (InvNo, OPDate) VALUES ('AB00000002', '2026/12/15')", 0)
        Dim lRs = mFC.Execute("SELECT max(InvNo) AS MaxNo, count(*) AS N FROM INVOICE WHERE OPDate > " & mFC.QuotDate(#12/14/2026#), 0)
        Assert.Equal("AB00000002", lRs("MaxNo"))
        Assert.Equal(1, CInt(lRs("N")))
    End Sub

    <Fact>
    Public Sub FitsData_AddNewInsertsColumnsSet_EmptyDateAsNull_LoadsFromRecordset()
        Dim oI As New FitsData("ORDERI")
        oI("OPDate") = "" : oI("OrderPID") = "外帶-1" : oI("ListNo") = 1 : oI("Amt") = 35.5D : oI.Remark = "少冰"
        Assert.True(oI.AddNew(mFC))
        oI("OPDate") = "2026/12/15" : oI("ListNo") = 2
        Assert.True(oI.AddNew(mFC))

        Dim lRs = mFC.Execute("SELECT * FROM ORDERI WHERE OPDate IS NULL", 0)
        Dim oRow As New FitsData("ORDERI", lRs)
        Assert.Equal("外帶-1", oRow("OrderPID"))
        Assert.Equal(1, CInt(oRow("ListNo")))
        Assert.Equal(35.5, CDbl(oRow("Amt")))
        Assert.Equal("少冰", oRow.Remark)
        Assert.Equal("", oRow("ItemName"))
        lRs.MoveNext()
        Assert.True(lRs.EOF)

        Dim oBad As New FitsData("ORDERI")
        oBad("NoSuchColumn") = 1
        Assert.False(oBad.AddNew(mFC))
    End Sub

    <Fact>
    Public Sub Params_RoundTripAndDefault_CodesLookUp()
        Dim lsValue As String = "x"
        Assert.False(mFC.GetParamValue("OPDate", lsValue))
        Assert.Equal("none", mFC.Param("OPDate", "none"))
        mFC.SetParamValue("OPDate", "2026/12/15")
        mFC.SetParamValue("OPDate", "2026/12/16")
        Assert.Equal("2026/12/16", mFC.Param("OPDate", ""))
        Assert.True(GetParamValue("OPDate", lsValue, mFC))
        Assert.Equal("2026/12/16", lsValue)

        mFC.Execute("INSERT INTO CODES (CodeKind, CodeNo, CodeDscp) VALUES ('PayType', '2', 'LINE Pay')", 0)
        Dim lsDscp As String = ""
        Assert.True(mFC.GetCodeDscp("PayType", "2", lsDscp))
        Assert.Equal("LINE Pay", lsDscp)
        Assert.False(mFC.GetCodeDscp("PayType", "3", lsDscp))
    End Sub

    <Fact>
    Public Sub GetNextXXNo_CountsOnPerKeyAndDate()
        Dim liSeq As Integer, lsNo As String = ""
        Dim lGot As New List(Of Integer)
        For Each lsKey In {"CK 20261215", "CK 20261215", "9100 20261215", "CK 20261216", "CK 20261215"}
            Dim la = lsKey.Split(" "c)
            Assert.True(mFC.GetNextXXNo(la(0), la(1), liSeq, lsNo))
            lGot.Add(liSeq)
        Next
        Assert.Equal({1, 2, 1, 1, 3}, lGot)
    End Sub

    <Fact>
    Public Sub Transaction_RollbackLeavesNoRow_CommitKeepsIt()
        Dim oH As New FitsData("ORDERH")
        oH("OrderPID") = "A1-1"
        mFC.BeginTrans()
        Assert.True(oH.AddNew(mFC))
        mFC.RollbackTrans()
        Assert.Equal(0, Count("SELECT count(*) FROM ORDERH"))
        mFC.BeginTrans()
        oH.AddNew(mFC)
        mFC.CommitTrans()
        Assert.Equal(1, Count("SELECT count(*) FROM ORDERH"))
    End Sub

    <Fact>
    Public Sub ConnectionStrings_SQLOLEDBAndBackslashPath_ReachDBFolder()
        Dim lsRoot As String = IO.Path.Combine(IO.Path.GetTempPath(), "avm03_" & Guid.NewGuid().ToString("N"))
        Dim oFile As New FitsConnection(TestCntStr(NewTestDb("BKSQL", IO.Path.Combine(lsRoot, "DB"))))
        oFile.SetParamValue("Mark", "DB/BKSQL.db")
        IO.Directory.CreateDirectory(IO.Path.Combine(lsRoot, "EXE"))
        Dim lsOld As String = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = IO.Path.Combine(lsRoot, "EXE")
            For Each lsCnt In {"PROVIDER=SQLOLEDB;DATA SOURCE=(LOCAL);INITIAL CATALOG=BKSQL;USER ID=idsa;Password=x;",
                               "DRIVER=SQLite3 ODBC Driver;Database=..\DB\BKSQL.db;"}
                Dim oFC As New FitsConnection(lsCnt)
                Assert.True(oFC.IsOpen())
                Assert.Equal("DB/BKSQL.db", oFC.Param("Mark", ""))
            Next
        Finally
            Environment.CurrentDirectory = lsOld
        End Try
    End Sub
End Class
