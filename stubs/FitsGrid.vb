' Replacement of the maker's grid wrapper FitsGrid (its caller is frmSelectMPO): loads
' a FitsRS into a C1FlexGridClassic (header from FormatString, one row a record) and reads and
' writes cells by row and column number or name.

Namespace FitsAPI
    Public Class FitsGrid
        Private ReadOnly mGrid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Private mNames As New List(Of String)

        Public Sub New(ByVal pGrid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
            mGrid = pGrid
        End Sub

        Public ReadOnly Property Grid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
            Get
                Return mGrid
            End Get
        End Property

        ''' <summary>Column titles separated by "|", each may start with an alignment mark (&lt; &gt; ^); sets Cols and row 0.</summary>
        Public WriteOnly Property FormatString As String
            Set(ByVal value As String)
                Dim titles = Split(value, "|")
                mGrid.Cols = titles.Length
                For k As Integer = 0 To titles.Length - 1
                    mGrid(0, k) = titles(k).TrimStart("<"c, ">"c, "^"c)
                Next
            End Set
        End Property

        ''' <summary>Column names separated by "|", used by Item(row, name) and ColumnName.</summary>
        Public WriteOnly Property ColNames As String
            Set(ByVal value As String)
                mNames = New List(Of String)(Split(value, "|"))
            End Set
        End Property

        Public Function ColumnName(ByVal k As Integer) As String
            If k < mNames.Count Then Return mNames(k)
            Return ""
        End Function

        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As String
            Get
                Return CStr(mGrid(row, col))
            End Get
            Set(ByVal value As String)
                mGrid(row, col) = value
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal name As String) As String
            Get
                Return Item(row, ColIndex(name))
            End Get
        End Property

        Private Function ColIndex(ByVal name As String) As Integer
            Dim k = mNames.FindIndex(Function(s) String.Equals(s, name, StringComparison.OrdinalIgnoreCase))
            If k < 0 Then Throw New ArgumentException("No column " & name)
            Return k
        End Function

        Public Property Row As Integer
            Get
                Return mGrid.Row
            End Get
            Set(ByVal value As Integer)
                mGrid.Row = value
            End Set
        End Property

        Public WriteOnly Property Rows As Integer
            Set(ByVal value As Integer)
                mGrid.Rows = value
            End Set
        End Property

        Public ReadOnly Property LastRow As Integer
            Get
                Return mGrid.Rows - 1
            End Get
        End Property

        Public ReadOnly Property LastCol As Integer
            Get
                Return mGrid.Cols - 1
            End Get
        End Property

        Public WriteOnly Property FixedCols As Integer
            Set(ByVal value As Integer)
                mGrid.FixedCols = value
            End Set
        End Property

        Public Property RowData(ByVal row As Integer) As Object
            Get
                Return mGrid.RowData(row)
            End Get
            Set(ByVal value As Object)
                mGrid.RowData(row) = value
            End Set
        End Property

        ''' <summary>Adds the records from the current one to the end, one row each; the field names become the column names.</summary>
        Public Sub LoadRecordSet(ByVal pRS As FitsRS)
            Dim names = pRS.Rs.Names
            mNames = New List(Of String)(names)
            If mGrid.Cols < names.Count Then mGrid.Cols = names.Count
            Do While Not pRS.EOF
                mGrid.AddItem("")
                For k As Integer = 0 To names.Count - 1
                    mGrid(mGrid.Rows - 1, k) = CStr(pRS(k))
                Next
                pRS.MoveNext()
            Loop
        End Sub

        Public Sub AddRow(ByVal psText As String)
            mGrid.AddItem(psText)
        End Sub

        Public Sub SetRowBackColor(ByVal row As Integer, ByVal pColor As Color)
            mGrid.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, row, 0, row, mGrid.Cols - 1) = pColor
        End Sub

        ''' <summary>Fits the widths of columns col1 to col2 (-1: the last) to their longest text.</summary>
        Public Sub AutoSize(ByVal col1 As Integer, Optional ByVal col2 As Integer = -1)
            If col2 < 0 Then col2 = mGrid.Cols - 1
            For c As Integer = col1 To col2
                Dim w As Integer = 0
                For r As Integer = 0 To mGrid.Rows - 1
                    w = Math.Max(w, TextRenderer.MeasureText(CStr(mGrid(r, c)), mGrid.Font).Width)
                Next
                mGrid.ColWidth(c) = w + 8
            Next
        End Sub
    End Class
End Namespace
