' Stand-in for the FitsAPI data library: a connection with parameters, codes and counters kept in
' tables of the database (PARAM, CODES, NEXTNO in DB/BKSQL.sql), a read-only recordset, and a
' row object that inserts itself. Works over the ADODB stand-in.

Namespace FitsAPI

    Public Class FitsConnection
        Private ReadOnly mCnn As ADODB.Connection

        ''' <summary>The statement Execute("", 0) runs.</summary>
        Public Property SQL As String = ""

        ''' <summary>Opens its own connection; a failure leaves IsOpen False.</summary>
        Public Sub New(ByVal psCntStr As String)
            mCnn = New ADODB.Connection
            Try
                mCnn.Open(psCntStr)
            Catch ex As Exception
            End Try
        End Sub

        Public Sub New(ByVal pCnn As ADODB.Connection, ByVal psCntStr As String)
            mCnn = pCnn
        End Sub

        Public Shared Widening Operator CType(ByVal pFC As FitsConnection) As ADODB.Connection
            Return pFC.mCnn
        End Operator

        Public Function IsOpen() As Boolean
            Return mCnn.State = 1
        End Function

        ''' <summary>Runs psSQL as given, or SQL when psSQL is "".</summary>
        Public Function Execute(ByVal psSQL As String, Optional ByVal piOption As Integer = 0) As FitsRS
            If psSQL = "" Then psSQL = SQL
            Return New FitsRS(mCnn.Execute(psSQL))
        End Function

        Friend Function Run(ByVal psSQL As String, ByVal ParamArray paValues() As Object) As ADODB.Recordset
            Return mCnn.Run(psSQL, paValues)
        End Function

        ''' <summary>Runs psSQL with paValues bound to its ? marks.</summary>
        Public Function Query(ByVal psSQL As String, ByVal ParamArray paValues() As Object) As FitsRS
            Return New FitsRS(Run(psSQL, paValues))
        End Function

        Public Function Param(ByVal psName As String, ByVal psDefault As String) As String
            Dim lsValue As String = ""
            If GetParamValue(psName, lsValue) Then Return lsValue
            Return psDefault
        End Function

        ''' <summary>False when the parameter is not stored.</summary>
        Public Function GetParamValue(ByVal psName As String, ByRef psValue As String) As Boolean
            Dim lRs = Run("SELECT ParamValue FROM PARAM WHERE ParamName = ?", psName)
            If lRs.EOF Then Return False
            psValue = lRs(0).Value & ""
            Return True
        End Function

        Public Sub SetParamValue(ByVal psName As String, ByVal psValue As String)
            If Run("UPDATE PARAM SET ParamValue = ? WHERE ParamName = ?", psValue, psName).RecordsAffected = 0 Then
                Run("INSERT INTO PARAM (ParamName, ParamValue) VALUES (?, ?)", psName, psValue)
            End If
        End Sub

        ''' <summary>The description of code psCode of kind psKind (e.g. PayType "2"); False when none.</summary>
        Public Function GetCodeDscp(ByVal psKind As String, ByVal psCode As String, ByRef psDscp As String) As Boolean
            Dim lRs = Run("SELECT CodeDscp FROM CODES WHERE CodeKind = ? AND CodeNo = ?", psKind, psCode)
            If lRs.EOF Then Return False
            psDscp = lRs(0).Value & ""
            Return True
        End Function

        ''' <summary>
        ''' Takes the next number of counter psKey for the day psDateKey: 1 on a new day, then 2, 3...
        ''' piSeq gets the number, psNextNo the same as text.
        ''' </summary>
        Public Function GetNextXXNo(ByVal psKey As String, ByVal psDateKey As String, ByRef piSeq As Integer, ByRef psNextNo As String) As Boolean
            Try
                If Run("UPDATE NEXTNO SET LastNo = LastNo + 1 WHERE NoKey = ? AND NoDate = ?", psKey, psDateKey).RecordsAffected = 0 Then
                    Run("INSERT INTO NEXTNO (NoKey, NoDate, LastNo) VALUES (?, ?, 1)", psKey, psDateKey)
                End If
                Dim lRs = Run("SELECT LastNo FROM NEXTNO WHERE NoKey = ? AND NoDate = ?", psKey, psDateKey)
                piSeq = CInt(lRs(0).Value)
                psNextNo = CStr(piSeq)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>A date as an SQL text literal in the form the program stores dates ('yyyy/MM/dd').</summary>
        Public Function QuotDate(ByVal pdDate As Date) As String
            Return "'" & pdDate.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "'"
        End Function

        Public Sub BeginTrans()
            mCnn.BeginTrans()
        End Sub

        Public Sub CommitTrans()
            mCnn.CommitTrans()
        End Sub

        Public Sub RollbackTrans()
            mCnn.RollbackTrans()
        End Sub
    End Class

    ''' <summary>The rows of a query; a column reads "" when NULL.</summary>
    Public Class FitsRS
        Friend ReadOnly Rs As ADODB.Recordset

        Friend Sub New(ByVal pRs As ADODB.Recordset)
            Rs = pRs
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Rs.EOF
            End Get
        End Property

        Public Sub MoveNext()
            Rs.MoveNext()
        End Sub

        ''' <summary>The column by name or number, "" for NULL.</summary>
        Default Public ReadOnly Property Item(ByVal pCol As Object) As Object
            Get
                Dim lv As Object = Rs(pCol).Value
                If IsDBNull(lv) Then Return ""
                Return lv
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One row of a table: columns set through Item, inserted by AddNew. An empty value in a date
    ''' column (name ending in "Date") is stored as NULL.
    ''' </summary>
    Public Class FitsData
        Private ReadOnly mTable As String
        Private ReadOnly mCols As New List(Of String)
        Private ReadOnly mValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal psTable As String)
            mTable = psTable
        End Sub

        Public Sub New(ByVal psTable As String, ByVal pCnt As FitsConnection)
            mTable = psTable
        End Sub

        ''' <summary>Loads the current row of pRS.</summary>
        Public Sub New(ByVal psTable As String, ByVal pRS As FitsRS)
            mTable = psTable
            For i As Integer = 0 To pRS.Rs.Names.Count - 1
                Item(pRS.Rs.Names(i)) = pRS(i)
            Next
        End Sub

        ''' <summary>The column's value; "" when not set or NULL.</summary>
        Default Public Property Item(ByVal psCol As String) As Object
            Get
                Dim lv As Object = Nothing
                If mValues.TryGetValue(psCol, lv) Then Return lv
                Return ""
            End Get
            Set(ByVal value As Object)
                If Not mValues.ContainsKey(psCol) Then mCols.Add(psCol)
                mValues(psCol) = value
            End Set
        End Property

        Public Property Remark() As String
            Set(ByVal value As String)
                Item("Remark") = value
            End Set
            Get
                Return Item("Remark")
            End Get
        End Property

        Public Property UserID() As String
            Set(ByVal value As String)
                Item("UserID") = value
            End Set
            Get
                Return Item("UserID")
            End Get
        End Property

        ''' <summary>Inserts the columns set as a new row; False when the insert fails.</summary>
        Public Function AddNew(ByVal pCnt As FitsConnection) As Boolean
            Dim laValues(mCols.Count - 1) As Object
            Dim lsMarks As String = ""
            For i As Integer = 0 To mCols.Count - 1
                laValues(i) = mValues(mCols(i))
                If mCols(i).EndsWith("Date", StringComparison.OrdinalIgnoreCase) AndAlso (laValues(i) & "") = "" Then
                    laValues(i) = DBNull.Value
                End If
                lsMarks &= If(i = 0, "?", ", ?")
            Next
            Dim lsSQL As String = "INSERT INTO " & mTable & " (" & String.Join(", ", mCols) & ") VALUES (" & lsMarks & ")"
            Try
                pCnt.Run(lsSQL, laValues)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

    Public Module FitsDB
        Public goFC As FitsConnection

        ''' <summary>GetParamValue on pFC, or on goFC when pFC is Nothing.</summary>
        Public Function GetParamValue(ByVal psName As String, ByRef psValue As String, Optional ByVal pFC As FitsConnection = Nothing) As Boolean
            If pFC Is Nothing Then pFC = goFC
            Return pFC.GetParamValue(psName, psValue)
        End Function
    End Module

    Public Module bmADODB
        Public vSQL As String
    End Module

End Namespace
