' Stand-in for the ADO library (ADODB): a connection, recordsets and fields over Mono's
' System.Data.Odbc. Only the members the program and FitsAPI call.
' PROVIDER=SQLOLEDB strings name SQL Server, which can't be had here: they are served from the
' SQLite file ..\DB\<INITIAL CATALOG>.db, relative to the working directory (EXE\).

Namespace ADODB

    Public Class Connection
        Private mCnn As Odbc.OdbcConnection
        Private mTrans As Odbc.OdbcTransaction

        Public Property ConnectionTimeout As Integer = 15

        ''' <summary>1 (adStateOpen) when open, 0 when closed.</summary>
        Public ReadOnly Property State As Integer
            Get
                If mCnn IsNot Nothing AndAlso mCnn.State = ConnectionState.Open Then Return 1
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Only the connection string is taken here, while ADO's Open also accepts user ID,
        ''' password and options arguments.
        ''' </summary>
        Public Sub Open(ByVal ConnectionString As String)
            mCnn = New Odbc.OdbcConnection(OdbcString(ConnectionString))
            mCnn.ConnectionTimeout = ConnectionTimeout
            mCnn.Open()
        End Sub

        ''' <summary>The ODBC form of an ADO connection string.</summary>
        Friend Shared Function OdbcString(ByVal psCntStr As String) As String
            Dim lsOut As String = ""
            Dim lsCatalog As String = ""
            Dim lbOleDb As Boolean = False
            For Each lsPart As String In psCntStr.Split(";"c)
                Dim k As Integer = lsPart.IndexOf("="c)
                If k < 0 Then Continue For
                Dim lsKey As String = lsPart.Substring(0, k).Trim().ToUpperInvariant()
                Dim lsVal As String = lsPart.Substring(k + 1).Trim()
                Select Case lsKey
                    Case "PROVIDER"
                        lbOleDb = lsVal.ToUpperInvariant().StartsWith("SQLOLEDB")
                    Case "INITIAL CATALOG"
                        lsCatalog = lsVal
                    Case "DATABASE"
                        lsPart = lsPart.Substring(0, k + 1) & lsVal.Replace("\", "/")
                End Select
                lsOut &= lsPart & ";"
            Next
            If lbOleDb Then lsOut = "DRIVER=SQLite3 ODBC Driver;Database=../DB/" & lsCatalog & ".db;"
            Return lsOut & "NoCreat=1;"
        End Function

        ''' <summary>
        ''' Execute takes only the command text; ADO's RecordsAffected and Options arguments are not
        ''' accepted here.
        ''' </summary>
        Public Function Execute(ByVal CommandText As String) As Recordset
            Return Run(CommandText)
        End Function

        ''' <summary>Runs SQL with ? placeholders bound in order to paValues (Nothing/DBNull gives NULL).</summary>
        Friend Function Run(ByVal psSQL As String, ByVal ParamArray paValues() As Object) As Recordset
            Using lCmd As New Odbc.OdbcCommand(psSQL, mCnn, mTrans)
                For Each lv As Object In paValues
                    Dim lp As Odbc.OdbcParameter = lCmd.Parameters.Add("", Odbc.OdbcType.NVarChar, 4000)
                    If lv Is Nothing OrElse IsDBNull(lv) Then
                        lp.Value = DBNull.Value
                    Else
                        lp.Value = Convert.ToString(lv, Globalization.CultureInfo.InvariantCulture)
                    End If
                Next
                Using lRd As Odbc.OdbcDataReader = lCmd.ExecuteReader()
                    Return New Recordset(lRd)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' ADO's BeginTrans returns the new nesting level; this one returns nothing and keeps a
        ''' single transaction in mTrans.
        ''' </summary>
        Public Sub BeginTrans()
            mTrans = mCnn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            mTrans.Commit()
            mTrans = Nothing
        End Sub

        Public Sub RollbackTrans()
            mTrans.Rollback()
            mTrans = Nothing
        End Sub

        Public Sub Close()
            mCnn.Close()
        End Sub
    End Class

    ''' <summary>All rows of a result, read at once; a statement without rows gives EOF.</summary>
    Public Class Recordset
        Friend ReadOnly Names As New List(Of String)
        Friend ReadOnly Rows As New List(Of Object())
        Friend Pos As Integer
        Friend ReadOnly RecordsAffected As Integer

        Friend Sub New(ByVal pRd As Odbc.OdbcDataReader)
            For i As Integer = 0 To pRd.FieldCount - 1
                Names.Add(pRd.GetName(i))
            Next
            While pRd.Read()
                Dim lRow(pRd.FieldCount - 1) As Object
                pRd.GetValues(lRow)
                Rows.Add(lRow)
            End While
            RecordsAffected = pRd.RecordsAffected
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Pos >= Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Past the last row, MoveNext here only increments Pos, whereas ADO raises an error when
        ''' EOF is already true.
        ''' </summary>
        Public Sub MoveNext()
            Pos += 1
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        ''' <summary>The column number of a name (any case) or number; -1 when absent.</summary>
        Friend Function Ordinal(ByVal Index As Object) As Integer
            If TypeOf Index Is String Then
                Return Names.FindIndex(Function(s) String.Equals(s, CStr(Index), StringComparison.OrdinalIgnoreCase))
            End If
            Return CInt(Index)
        End Function
    End Class

    Public Class Fields
        Private ReadOnly mRs As Recordset

        Friend Sub New(ByVal pRs As Recordset)
            mRs = pRs
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim k As Integer = mRs.Ordinal(Index)
                If k < 0 OrElse k >= mRs.Names.Count Then
                    Throw New IndexOutOfRangeException("Item cannot be found in the collection: " & CStr(Index))
                End If
                Return New Field(mRs.Rows(mRs.Pos)(k))
            End Get
        End Property
    End Class

    Public Class Field
        ''' <summary>
        ''' Value is read-only in this stub, unlike ADO, where a field's value can be assigned.
        ''' </summary>
        Public ReadOnly Property Value As Object

        Friend Sub New(ByVal pValue As Object)
            Value = pValue
        End Sub
    End Class

End Namespace
