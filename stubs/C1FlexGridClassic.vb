' Replacement of the outside grid control C1FlexGridClassic:
' a WinForms control that keeps its cells (one fixed header row, optional fixed columns) and
' draws them, with the members and enums the designers and the code use.

Namespace C1.Win.C1FlexGrid
    Public Enum HighLightEnum
        Never
        Always
    End Enum

    Public Enum AutoSearchEnum
        None
        FromTop
    End Enum
End Namespace

Namespace C1.Win.C1FlexGrid.Classic
    Public Enum GridStyleSettings
        flexGridNone
        flexGridFlat
    End Enum

    Public Enum ExplorerBarSettings
        None
    End Enum

    Public Enum SelModeSettings
        flexSelectionByRow
        ListBox
    End Enum

    Public Enum CellPropertySettings
        flexcpBackColor
    End Enum

    Public Class C1FlexGridClassic
        Inherits Control
        Implements ComponentModel.ISupportInitialize

        Private Class GridRow
            Public Cells() As Object
            Public Back() As Color
            Public Data As Object
        End Class

        ''' <summary>
        ''' There is always exactly one fixed row here, whereas the real grid's FixedRows property
        ''' can be set; this stub offers no such property.
        ''' </summary>
        Private Const FIXED_ROWS As Integer = 1
        Private mRows As New List(Of GridRow)
        Private mCols As Integer
        Private mWidth As New List(Of Integer)
        Private mHidden As New List(Of Boolean)
        Private mRow As Integer = -1
        Private mTopRow As Integer = FIXED_ROWS
        Private WithEvents mScroll As New VScrollBar
        Private mScrollBars As Windows.Forms.ScrollBars = Windows.Forms.ScrollBars.Both

        Public Property FixedCols As Integer = 1
        Public Property ExtendLastCol As Boolean
        Public Property BackColorBkg As Color = SystemColors.AppWorkspace
        Public Property BackColorFixed As Color = SystemColors.Control
        Public Property BackColorAlternate As Color = Color.Empty
        Public Property ForeColorFixed As Color = SystemColors.ControlText
        Public Property ForeColorSel As Color = SystemColors.HighlightText
        Public Property GridColor As Color = SystemColors.ControlDark
        Public Property GridColorFixed As Color = SystemColors.ControlDark
        Public Property GridLines As GridStyleSettings = GridStyleSettings.flexGridFlat
        Public Property GridLinesFixed As GridStyleSettings = GridStyleSettings.flexGridFlat
        Public Property HighLight As HighLightEnum = HighLightEnum.Always
        ''' <summary>
        ''' StyleInfo, ExplorerBar, SelectionMode, AutoSearch, the node pictures, OutlineCol and
        ''' TreeColor are only stored here and nothing reads them, so setting them changes neither
        ''' drawing nor behaviour, unlike the real grid.
        ''' </summary>
        Public Property StyleInfo As String = ""
        Public Property ExplorerBar As ExplorerBarSettings
        Public Property SelectionMode As SelModeSettings
        Public Property AutoSearch As AutoSearchEnum
        Public Property NodeClosedPicture As Image
        Public Property NodeOpenPicture As Image
        Public Property OutlineCol As Integer = -1
        Public Property TreeColor As Color = Color.DarkGray
        Public Property RowHeightMin As Integer

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
            mScroll.Dock = DockStyle.Right
            mScroll.Visible = False
            Controls.Add(mScroll)
            Cols = 10
            Rows = 1
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
            UpdateView()
        End Sub

        ''' <summary>The designer's column layout; its first field is the column count.</summary>
        Public WriteOnly Property ColumnInfo As String
            Set(value As String)
                Dim n As Integer
                ' Only the first field is read; the widths, captions and other column settings the
                ' real grid takes from the rest of this string are ignored here.
                If Integer.TryParse(Split(value & "", ",")(0), n) Then Cols = n
            End Set
        End Property

        Public WriteOnly Property ScrollBars As ScrollBars
            Set(value As ScrollBars)
                mScrollBars = value
                UpdateView()
            End Set
        End Property

        Public Property Rows As Integer
            Get
                Return mRows.Count
            End Get
            Set(value As Integer)
                While mRows.Count > value
                    mRows.RemoveAt(mRows.Count - 1)
                End While
                While mRows.Count < value
                    mRows.Add(NewRow())
                End While
                UpdateView()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return mCols
            End Get
            Set(value As Integer)
                mCols = value
                For Each r In mRows
                    ReDim Preserve r.Cells(value - 1)
                    ReDim Preserve r.Back(value - 1)
                Next
                While mWidth.Count > value
                    mWidth.RemoveAt(value) : mHidden.RemoveAt(value)
                End While
                While mWidth.Count < value
                    mWidth.Add(-1) : mHidden.Add(False)
                End While
                Invalidate()
            End Set
        End Property

        ''' <summary>The current row; -1 when the grid holds no row.</summary>
        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(value As Integer)
                ' Setting Row raises no RowColChange or SelChange event here, unlike the real
                ' grid.
                mRow = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The first scrolling row shown under the fixed row.</summary>
        Public WriteOnly Property TopRow As Integer
            Set(value As Integer)
                mTopRow = value
                UpdateView()
            End Set
        End Property

        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Dim v = mRows(row).Cells(col)
                If v Is Nothing Then Return ""
                Return v
            End Get
            Set(value As Object)
                mRows(row).Cells(col) = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Per-row value kept with the row (moves with it on AddItem/RemoveItem).</summary>
        Public Property RowData(ByVal row As Integer) As Object
            Get
                Return mRows(row).Data
            End Get
            Set(value As Object)
                mRows(row).Data = value
            End Set
        End Property

        Public Property ColWidth(ByVal col As Integer) As Integer
            Get
                Return If(mWidth(col) < 0, 64, mWidth(col))
            End Get
            Set(value As Integer)
                mWidth(col) = value
                Invalidate()
            End Set
        End Property

        Public Property ColHidden(ByVal col As Integer) As Boolean
            Get
                Return mHidden(col)
            End Get
            Set(value As Boolean)
                mHidden(col) = value
                Invalidate()
            End Set
        End Property

        Public WriteOnly Property FontSize As Single
            Set(value As Single)
                Font = New Font(Font.FontFamily, value, Font.Style)
                UpdateView()
            End Set
        End Property

        ''' <summary>Only flexcpBackColor: sets the back colour of the range.</summary>
        Public WriteOnly Property Cell(ByVal setting As CellPropertySettings, ByVal row1 As Integer, ByVal col1 As Integer, Optional ByVal row2 As Integer = -1, Optional ByVal col2 As Integer = -1) As Object
            Set(value As Object)
                If row2 < 0 Then row2 = row1
                If col2 < 0 Then col2 = col1
                For r = row1 To row2
                    For c = col1 To col2
                        ' The setting argument is ignored, so every call sets the back colour and
                        ' value must be a Color; the real Cell property acts on whichever
                        ' CellPropertySettings member is passed.
                        mRows(r).Back(c) = CType(value, Color)
                    Next
                Next
                Invalidate()
            End Set
        End Property

        ''' <summary>Adds a row from tab-separated text, at the end or before row.</summary>
        Public Sub AddItem(ByVal item As String, Optional ByVal row As Integer = -1)
            Dim r = NewRow()
            Dim parts = Split(item & "", vbTab)
            For c = 0 To Math.Min(parts.Length, mCols) - 1
                r.Cells(c) = parts(c)
            Next
            If row < 0 Then mRows.Add(r) Else mRows.Insert(row, r)
            UpdateView()
        End Sub

        Public Sub RemoveItem(ByVal row As Integer)
            mRows.RemoveAt(row)
            UpdateView()
        End Sub

        Public Function RowIsVisible(ByVal row As Integer) As Boolean
            If row < FIXED_ROWS Then Return row >= 0 AndAlso row < Rows
            Return row >= mTopRow AndAlso row < mTopRow + PageRows()
        End Function

        Private Function NewRow() As GridRow
            Dim r As New GridRow
            ReDim r.Cells(mCols - 1)
            ReDim r.Back(mCols - 1)
            Return r
        End Function

        Private Function RowHeight() As Integer
            Return Math.Max(RowHeightMin, Font.Height + 4)
        End Function

        ''' <summary>How many scrolling rows fit under the fixed row.</summary>
        Private Function PageRows() As Integer
            Return Math.Max(1, (ClientSize.Height - RowHeight() * FIXED_ROWS) \ RowHeight())
        End Function

        ' Keeps Row and TopRow inside the rows and shows the scroll bar when rows overflow.
        Private Sub UpdateView()
            If mRow >= Rows Then mRow = Rows - 1
            Dim maxTop = Math.Max(FIXED_ROWS, Rows - PageRows())
            mTopRow = Math.Max(FIXED_ROWS, Math.Min(mTopRow, maxTop))
            ' Only a vertical bar exists in this stub, so columns wider than the control are cut
            ' off at the right edge instead of scrolling horizontally as in the real grid.
            Dim need = (mScrollBars And Windows.Forms.ScrollBars.Vertical) <> 0 AndAlso maxTop > FIXED_ROWS
            mScroll.Visible = need
            If need Then
                mScroll.Minimum = FIXED_ROWS
                mScroll.LargeChange = PageRows()
                mScroll.Maximum = Rows - 1
                mScroll.Value = mTopRow
            End If
            Invalidate()
        End Sub

        Private Sub mScroll_ValueChanged(sender As Object, e As EventArgs) Handles mScroll.ValueChanged
            If mScroll.Value <> mTopRow Then TopRow = mScroll.Value
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            UpdateView()
        End Sub

        ' The row under the mouse becomes Row before Click is raised.
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim h = RowHeight()
            If e.Y >= h * FIXED_ROWS Then
                Dim r = mTopRow + (e.Y - h * FIXED_ROWS) \ h
                If r < Rows Then Row = r
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            Dim h = RowHeight()
            Dim w = ClientSize.Width - If(mScroll.Visible, mScroll.Width, 0)
            g.Clear(BackColorBkg)
            Dim lastCol = -1
            For c = 0 To mCols - 1
                If Not mHidden(c) Then lastCol = c
            Next
            Dim y = 0
            Dim r = 0
            While r < Rows AndAlso y < ClientSize.Height
                If r = FIXED_ROWS Then r = mTopRow
                If r >= Rows Then Exit While
                Dim fixedRow = r < FIXED_ROWS
                Dim x = 0
                For c = 0 To mCols - 1
                    If mHidden(c) Then Continue For
                    Dim cw = ColWidth(c)
                    If c = lastCol AndAlso ExtendLastCol AndAlso x + cw < w Then cw = w - x
                    Dim rc As New Rectangle(x, y, cw, h)
                    Dim fixedCell = fixedRow OrElse c < FixedCols
                    Dim back = BackColor, fore = ForeColor
                    If fixedCell Then
                        back = BackColorFixed : fore = ForeColorFixed
                    ElseIf r = mRow AndAlso HighLight <> HighLightEnum.Never Then
                        back = SystemColors.Highlight : fore = ForeColorSel
                    ElseIf Not mRows(r).Back(c).IsEmpty Then
                        back = mRows(r).Back(c)
                    ElseIf Not BackColorAlternate.IsEmpty AndAlso (r - FIXED_ROWS) Mod 2 = 1 Then
                        back = BackColorAlternate
                    End If
                    Using b As New SolidBrush(back)
                        g.FillRectangle(b, rc)
                    End Using
                    Dim text = CStr(Item(r, c))
                    Dim flags = TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or
                        If(IsNumeric(text), TextFormatFlags.Right, TextFormatFlags.Left)
                    TextRenderer.DrawText(g, text, Font, Rectangle.Inflate(rc, -2, 0), fore, flags)
                    If If(fixedCell, GridLinesFixed, GridLines) <> GridStyleSettings.flexGridNone Then
                        Using p As New Pen(If(fixedCell, GridColorFixed, GridColor))
                            g.DrawRectangle(p, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
                        End Using
                    End If
                    x += cw
                Next
                y += h
                r += 1
            End While
        End Sub
    End Class
End Namespace
