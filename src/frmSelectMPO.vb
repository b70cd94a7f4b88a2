' A modal pick-list dialog fills its grid from a recordset, an SQL query, string rows or data
' objects, shows itself with ShowDialog, and then reports what the user chose. The choice comes
' back in one of three ways: PickCode and PickDscp (the first two columns of the current row),
' SelectedRows (rows tagged "S" during multi-select), or a key read from a configured column.
' mvCancel is set True before each dialog opens and only cmdOK clears it, so closing by any other
' path counts as a cancel. Multi-select click toggling is active only while the SQL-based PickList
' runs.
Imports ADODB
Imports System.Windows.Forms.MouseEventArgs
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid

Public Class frmSelectMPO
    ''' <summary>
    ''' Created in the constructor around fgList; the loaders re-create it only if it has become
    ''' Nothing.
    ''' </summary>
    Private _grid As FitsGrid = Nothing
    ''' <summary>
    ''' Filled by cmdOK from column index _selectCol or column name _selectName, and returned by the
    ''' recordset ShowSelect; both selectors persist until the next ShowList, ShowSelect or ShowForm
    ''' call resets them.
    ''' </summary>
    Private _selectKey As String = ""
    Private _selectCol As Integer = -1
    Private _selectName As String = ""
    ''' <summary>
    ''' Untyped; holds columns 0 and 1 of the row confirmed with OK, and is cleared at the start of
    ''' each pick and by the exit button.
    ''' </summary>
    Public PickCode
    Public PickDscp
    Private mvCancel
    ''' <summary>
    ''' Rows the user tagged "S", rebuilt only after a confirmed PickList.
    ''' </summary>
    Private mSelectedRows As New List(Of Integer)

    Public Sub New()
        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        _grid = New FitsGrid(fgList)
    End Sub

    ReadOnly Property SelectedRows As List(Of Integer)
        Get
            Return mSelectedRows
        End Get
    End Property
    ''' <summary>
    ''' Default property, so form(r, c) reads grid cell (r, c) directly.
    ''' </summary>
    Default ReadOnly Property Item(piRow As Integer, piCol As Integer) As String
        Get
            Return _grid(piRow, piCol)
        End Get
    End Property

    Private mbMultiple As Boolean = False
    ''' <summary>
    ''' Reuses whatever the grid already holds; because mbMultiple is False, clicks do not toggle
    ''' tags, so only rows tagged by an earlier multi-select are collected.
    ''' </summary>
    Function PickList(Optional ByVal psTitle As String = "") As Boolean
        'list pick no change   2011/11/15 ++++
        'return selectRows

        On Error GoTo L1
        Dim liRow As Integer
        Dim lsMsg As String = ""
        mSelectedRows.Clear()
        mbMultiple = False

        PickCode = ""
        PickDscp = ""
        _grid.AutoSize(0)
        _grid.Row = 0
        If psTitle = "" Then
            psTitle = _T("資料選擇視窗")
        End If
        Me.Text = _T(psTitle)
        Me.WindowState = FormWindowState.Normal

        CCenterForm(Me)

        ' Must be set before ShowDialog; only cmdOK_Click resets it to False.
        mvCancel = True
        DoEvents()
        Me.ShowDialog()
        If mvCancel = True Then GoTo L0
        ' Starts at 1 because row 0 is the header row.
        For liRow = 1 To _grid.LastRow
            If _grid.RowData(liRow) = "S" Then
                mSelectedRows.Add(liRow)
            End If
        Next
        PickList = True
L0:
        mbMultiple = False
        Exit Function
L1:
        ErrorProc("frmSelect_PickRST")
        Resume Next
    End Function
    Function PickList(ByRef psSQL As String, psHead As String, Optional ByVal psTitle As String = "", Optional pbSingleButton As Boolean = False) As Boolean
        'list pick no change   2011/11/15 ++++
        'psSQL複數, psHead=欄位抬頭字串,  return selectRows

        PickList = False
        On Error GoTo L1
        Dim lRS As FitsRS

        Dim liRow As Integer
        Dim lsMsg As String = ""
        mSelectedRows.Clear()
        ' Enables fgList_Click toggling for this dialog only; L0 turns it off again on every exit
        ' path.
        mbMultiple = True

        PickCode = ""
        PickDscp = ""

        If IsNothing(_grid) Then _grid = New FitsGrid(fgList)
        _grid.FormatString = psHead
        ' Keeps only the header row, discarding rows from a previous use before the recordset is
        ' loaded.
        _grid.Rows = 1
        _grid.FixedCols = 0

        lRS = goFC.Execute(psSQL)
        ' An empty or missing result shows a message and returns False without opening the dialog.
        If lRS Is Nothing OrElse lRS.EOF Then
            lsMsg = _T("查不到資料")
            frmMsg.ShowMsg(lsMsg)
            GoTo L0
        End If

        _grid.LoadRecordSet(lRS)

        _grid.AutoSize(0)
        _grid.Row = 0
        If psTitle = "" Then
            psTitle = _T("資料選擇視窗")
        End If
        Me.Text = _T(psTitle)

        ' Hiding OK leaves only the exit button, so mvCancel stays True and the call returns
        ' False.
        If pbSingleButton Then
            cmdOK.Visible = False
        Else
            cmdOK.Visible = True
        End If
        Me.WindowState = FormWindowState.Normal

        CCenterForm(Me)

        mvCancel = True
        DoEvents()
        Me.ShowDialog()
        If mvCancel = True Then GoTo L0
        For liRow = 1 To _grid.LastRow
            If _grid.RowData(liRow) = "S" Then
                mSelectedRows.Add(liRow)
            End If
        Next
        PickList = True
L0:
        mbMultiple = False
        Exit Function
L1:
        ErrorProc("frmSelect_PickRST_SQL")
        Resume Next
    End Function

    Function PickRST(ByRef pRST As FitsRS, psHead As String, Optional ByVal psTitle As String = "", Optional ByVal pbSingleButton As Boolean = False, Optional piRowHeight As Integer = 0) As Boolean
        'psRST=select data, psHead=欄位抬頭字串, 
        'psTitle=fmSelect_PickRST caption, 
        'pbSingleButton=true時, 只留[取消]	

        PickRST = False
        On Error GoTo L1

        PickCode = ""
        PickDscp = ""

        If IsNothing(_grid) Then _grid = New FitsGrid(fgList)
        _grid.FormatString = psHead
        _grid.Rows = 1
        _grid.FixedCols = 0

        ' Applied only when positive; otherwise the grid's current minimum height is kept.
        If piRowHeight > 0 Then _grid.Grid.RowHeightMin = piRowHeight

        _grid.LoadRecordSet(pRST)
        _grid.AutoSize(0)
        _grid.Row = 0
        If psTitle = "" Then
            psTitle = _T("資料選擇視窗")
        End If
        Me.Text = _T(psTitle)

        If pbSingleButton Then
            cmdOK.Visible = False
        Else
            cmdOK.Visible = True
        End If
        Me.WindowState = FormWindowState.Normal
        CCenterForm(Me)
        mvCancel = True
        DoEvents()
        Me.ShowDialog()
        ' Unlike PickList, this leaves SelectedRows and mbMultiple untouched.
        If mvCancel = True Then Exit Function
        PickRST = True
L0:
        Exit Function
L1:
        ErrorProc("frmSelect_PickRST")
        Resume Next
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error GoTo L1
        Dim lsMsg As String = ""
        Dim lsValue As String = ""


        Dim row As Integer = _grid.Row
        ' Row 0 is the header, so a dialog still sitting on its initial Row = 0 asks the user to
        ' choose a data row.
        If row < 1 OrElse row > _grid.LastRow Then
            lsMsg = "請選擇一筆資料, 或按[取消]"
            frmSure.ShowMsg(lsMsg)
            GoTo L0
        End If
        mvCancel = False
        PickCode = _grid(row, 0)
        PickDscp = _grid(row, 1)

        ' Both blocks can run. For example, ShowSelect(List) sets _selectCol = 0 and _selectName =
        ' "", so the key comes from column 0, DialogResult becomes OK, and then Hide runs as well.
        If _selectCol >= 0 Then
            _selectKey = _grid(row, _selectCol)
            Me.DialogResult = DialogResult.OK
        End If

        If _selectName <> "" Then
            ' Looks the column up by name; ShowSelect(FitsRS) supplies it as psReturnFieldName.
            _selectKey = _grid(row, _selectName)
            Me.DialogResult = DialogResult.OK
        Else
            ' Ends the modal loop without setting DialogResult; PickList and PickRST rely on
            ' mvCancel rather than the dialog result.
            Me.Hide()
        End If

L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdOK_Click")
        Resume L0
    End Sub
    ''' <summary>
    ''' Leaves mvCancel True, so any pending PickList or PickRST returns False.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        PickCode = ""
        PickDscp = ""
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Display only: OK is hidden and the exit button is relabelled, so the user can only leave.
    ''' </summary>
    Sub ShowList(ByVal pData As List(Of String), psFieldTitles As String, Optional psTitle As String = "")
        'no select	2011/11/15++++

        _grid.FormatString = psFieldTitles
        _grid.Rows = 1
        _grid.FixedCols = 0
        If psTitle = "" Then psTitle = "資料選擇視窗"
        Me.Text = _T(psTitle)
        _selectCol = 0
        _selectName = ""
        cmdOK.Visible = False
        cmdExit.Text = _T("離開")
        For i As Integer = 0 To pData.Count - 1
            _grid.AddRow(pData(i))
        Next
        _grid.AutoSize(0)
        _grid.Row = 0
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each data object becomes one grid row, and a cell is copied only where its column has a name
    ''' in psFieldNames. Because the rows follow the header, selecting the third item returns
    ''' piIndex = 3, which is pData(2).
    ''' </summary>
    Function ShowSelect(ByRef piIndex As Integer, ByVal pData As List(Of FitsData), psFieldTitles As String, psFieldNames As String, Optional psTitle As String = "", Optional pbReturn As Boolean = True) As Boolean
        _grid.FormatString = psFieldTitles
        _grid.ColNames = psFieldNames
        _grid.Rows = 1
        _grid.FixedCols = 0

        If psTitle = "" Then
            psTitle = "資料選擇視窗"
        End If
        Me.Text = _T(psTitle)

        _selectCol = 0
        _selectName = ""

        If pbReturn = False Then
            cmdOK.Visible = False
        Else
            cmdOK.Visible = True
        End If

        For i As Integer = 0 To pData.Count - 1
            _grid.AddRow("")

            For k As Integer = 0 To _grid.LastCol
                Dim lsName = _grid.ColumnName(k)
                If lsName <> "" Then
                    ' LastRow is the row AddRow just appended.
                    _grid(_grid.LastRow, k) = pData(i)(lsName)
                End If
            Next
        Next i

        _grid.AutoSize(0, -1)
        _grid.Row = 0

        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            piIndex = _grid.Row
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Without psReturnFieldName the OK button is hidden, so the dialog can only be cancelled and
    ''' the call returns False.
    ''' </summary>
    Function ShowSelect(ByRef psKey As String, ByVal pData As FitsRS, psFieldTitles As String, Optional psTitle As String = "", Optional ByVal psReturnFieldName As String = "") As Boolean
        'select and return this select key value[ex: SCM_SUP.SUP_CODE]
        'psTitle[select window title], psReturnFieldName[return field name, ex SCM_SUP.SUP_CODE]

        On Error GoTo L1
        Dim lsMsg As String = ""
        Dim lsValue As String = ""

        _grid.FormatString = psFieldTitles
        _grid.Rows = 1
        _grid.FixedCols = 0

        If psTitle = "" Then
            psTitle = "資料選擇視窗"
        End If

        Me.Text = _T(psTitle)
        _selectCol = -1
        _selectName = psReturnFieldName
        If _selectName = "" Then
            cmdOK.Visible = False
        Else
            cmdOK.Visible = True
        End If
        _grid.LoadRecordSet(pData)
        _grid.AutoSize(0)
        _grid.Row = 0
        ' DialogResult OK is set only by cmdOK when a return column is configured.
        If (Me.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            psKey = _selectKey
            Return True
        Else
            Return False
        End If
L0:
        On Error Resume Next
        Exit Function
L1:
        ErrorProc("ShowSelect")
        Resume Next
    End Function
    ''' <summary>
    ''' Runs the query and delegates to the recordset overload; any exception is logged and reported
    ''' as False.
    ''' </summary>
    Function ShowSelect(ByRef psKey As String, ByVal psSQL As String, psFieldTitles As String, Optional psTitle As String = "", Optional ByVal psReturnFieldName As String = "") As Boolean
        Try
            Dim lRST = goFC.Execute(psSQL)
            Return ShowSelect(psKey, lRST, psFieldTitles, psTitle, psReturnFieldName)
        Catch ex As Exception
            WriteErr(ex, "fmSelect.ShowSelect(sql)")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the current grid contents unchanged; both selectors are cleared, so cmdOK only hides
    ''' the form.
    ''' </summary>
    Function ShowForm(Optional psTitle As String = "") As Boolean
        If psTitle = "" Then
            psTitle = _T("資料瀏覽視窗")
        End If
        Me.Text = _T(psTitle)
        _selectCol = -1
        _selectName = ""

        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub fmSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Private Sub fgList_Click(sender As Object, e As System.EventArgs) Handles fgList.Click
        On Error GoTo L1
        ' Toggling applies only while the SQL-based PickList is showing.
        If mbMultiple = False Then Exit Sub
        Dim liRow As Integer = _grid.Row
        If liRow < 1 OrElse liRow > _grid.LastRow Then GoTo L0
        Dim lsTemp As String
        lsTemp = _grid.RowData(liRow)
        ' RowData "S" marks a row as selected. Clicking a tagged row restores the pale yellow
        ' background and clears the tag; clicking an untagged row turns it PowderBlue and tags it.
        If lsTemp = "S" Then '  color use for data select
            _grid.SetRowBackColor(liRow, Color.FromArgb(255, 255, 192))
            lsTemp = ""
        Else
            _grid.SetRowBackColor(liRow, Color.PowderBlue)
            lsTemp = "S"
        End If

        _grid.RowData(liRow) = lsTemp
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("frmSelect.fgList_Click")
        Resume Next
    End Sub

End Class
