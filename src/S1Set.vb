Public Class S1Set
    Public Const AUTOSET_TYPE As Integer = 1101
    Private _list As List(Of S1LV)
    Private _displayList As List(Of S1LV)
    ''' <summary>
    ''' Starts at -1, before the first level, so NextLevel has to be called once before CurrentLevel
    ''' can index _displayList.
    ''' </summary>
    Private _currentLV As Integer = -1
    Private _typeNo As String = ""
    Private _itemName As String = ""
    Private _orderS2 As Boolean = False
    Private _itemType As String = ""
    Private _Qty As Integer = 0
    Public Property OrderS2() As Boolean
        Get
            Return _orderS2
        End Get
        Set(ByVal value As Boolean)
            _orderS2 = value
        End Set
    End Property
    Public ReadOnly Property ItemName() As String
        Get
            Return _itemName
        End Get
    End Property
    Public ReadOnly Property TypeNo() As String
        Get
            Return _typeNo
        End Get
    End Property

    Public ReadOnly Property ItemType() As String
        Get
            Return _itemType
        End Get
    End Property
    ''' <summary>
    ''' Loads one set from MENUITEM. The first query reads the set row's ctrlflag, a "/" list of
    ''' per-level limits such as "2/1". The second query finds the distinct CtrlFlag values of its
    ''' levels, sorted by CtrlFlag, and pairs the n-th level with the n-th limit. Each level builds
    ''' its own item list through S1LV. Every level goes into _list, but only levels with more than
    ''' one item go into _displayList, the list the level navigation walks.
    ''' </summary>
    Public Sub New(ByVal psTypeNo As String, ByVal psItemName As String)
        _list = New List(Of S1LV)
        _displayList = New List(Of S1LV)
        _typeNo = psTypeNo
        _itemName = psItemName
        goFC.SQL = "Select * from menuitem  " & _
                   "Where TypeNo = " & Val(psTypeNo) & "   AND itemname = " & _
                bmBase.QuotStr(psItemName, False)
        Dim rs As FitsRS = goFC.Execute("", 0)
        Dim psLimits As String = ""
        ' If no set row is found, psLimits stays empty. Split then yields one empty element whose
        ' Val is 0, and _itemType stays empty.
        If Not rs.EOF Then
            psLimits = rs("ctrlflag")
            _itemType = rs("ItemType")
        End If
        Dim pasLimitsArray() As String = Split(psLimits, "/")

        goFC.SQL = "SELECT CtrlFlag" & _
                   " ,count(*) as RecCnt " & _
                   " From MENUITEM " & _
                   " WHERE ( TypeNo = " & Val(psTypeNo) & _
                   "       OR TypeNo >= " & _
                    AUTOSET_TYPE & " )" & _
                   "    AND ItemType <> 'S1'" & _
                   "    AND ItemType <> 'SN'" & _
                   "    And ( CtrlFlag like 'LV%' or CtrlFlag = '' )" & _
                   "    AND ( Remark = " & bmBase.QuotStr(psItemName, False) & _
                   "       OR Remark IN ('V', 'X') ) group by CtrlFlag " & _
                   " order by CtrlFlag "
        rs = goFC.Execute("", 0)
        Dim liIdx As Integer = 0
        While Not rs.EOF
            Dim lsID As String = rs("CtrlFlag")
            Dim sl As New S1LV(lsID, Me)
            ' Levels beyond the end of the limits list get a limit of 0, which CheckQty treats as
            ' unlimited. For example, "2/1" with three levels gives limits 2, 1 and 0.
            If liIdx < pasLimitsArray.Count Then
                sl.LimitsCount = Val(pasLimitsArray(liIdx))
            Else
                sl.LimitsCount = 0
            End If
            _list.Add(sl)
            If sl.OrderItems.Count > 1 Then _displayList.Add(sl)
            liIdx += 1
            rs.MoveNext()
        End While
        ' Assigning through the property, not the field, runs the setter. That fills the
        ' single-item levels and scales the automatic items for one set.
        Qty = 1
    End Sub

    Public ReadOnly Property DisplayItems() As Integer
        Get
            Return _displayList.Count
        End Get
    End Property

    ''' <summary>
    ''' The return value is False once the last displayable level is reached, so the caller knows it
    ''' is on the final level. With three levels, starting from -1, the calls give 0 (True), 1
    ''' (True), then 2 (False). With no displayable levels, the index is set to -1 and the call
    ''' returns False.
    ''' </summary>
    Public Function NextLevel() As Boolean
        _currentLV += 1
        If _currentLV >= _displayList.Count - 1 Then
            _currentLV = _displayList.Count - 1
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The mirror of NextLevel: it returns False once level 0 is reached, and the index never goes
    ''' below 0.
    ''' </summary>
    Public Function PrevLevel() As Boolean
        _currentLV -= 1
        If _currentLV <= 0 Then
            _currentLV = 0
            Return False
        End If
        Return True
    End Function

    Public ReadOnly Property CurrentLevel() As S1LV
        Get
            Return _displayList(_currentLV)
        End Get
    End Property

    ''' <summary>
    ''' Rescales every level for a new set count. A level with a single item needs no choice, so
    ''' that item gets LimitsCount × Qty, with a limit of 0 counted as 1. For example, a limit of 2
    ''' and 3 sets gives 6. With OrderS2 that item is set to 0 instead.
    ''' </summary>
    Public Property Qty() As Integer
        Get
            Return _Qty
        End Get
        Set(ByVal value As Integer)
            _Qty = value
            For i As Integer = 0 To _list.Count - 1
                Dim sl As S1LV = _list(i)
                If sl.OrderItems.Count = 1 Then
                    If _orderS2 Then
                        sl.OrderItems(0).Qty = 0
                    Else
                        Dim li As Integer = sl.LimitsCount
                        If li = 0 Then li = 1
                        sl.OrderItems(0).Qty = li * Qty
                    End If
                End If
                For j As Integer = 0 To sl.OrderItems.Count - 1
                    ' Items already at zero stay at zero, so only selected automatic items of a
                    ' level with choices are rescaled from InitQty.
                    If sl.OrderItems(j).Qty = 0 Then Continue For
                    Dim item As OrderItem = CType(sl.OrderItems(j), OrderItem)
                    ' The level-size check keeps the single-item levels handled above from being
                    ' scaled a second time from InitQty.
                    If item.AutoQty And sl.OrderItems.Count > 1 Then
                        item.Qty = item.InitQty * Qty
                    End If
                Next
            Next
        End Set
    End Property

    ''' <summary>
    ''' Writes the set into the grid. The grid's last row must be the set row already added for this
    ''' set. With OrderS2 that row is removed and only the items are written. Otherwise the row gets
    ''' Qty and amount, then each level's items with a non-zero quantity are appended through
    ''' AddOrderTmp.
    ''' </summary>
    Public Sub OutputOrder(ByRef pGrid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
        Dim dTotalAmt As Decimal
        Dim dB As Decimal
        Dim dC As Decimal
        Const COL_Q = 3, COL_B As Integer = 4, COL_PRICE As Integer = 5
        ' The set row's index is captured before any rows are added. With OrderS2, dTotalAmt stays
        ' 0, so the index is never used after the row is removed.
        Dim pS1Row As Integer = pGrid.Rows - 1
        If _orderS2 Then
            pGrid.RemoveItem(pGrid.Rows - 1)
        Else
            ' The value in the set row's COL_PRICE column is used as the unit price and
            ' multiplied by the set quantity.
            dC = ValFS(CStr(pGrid(pGrid.Rows - 1, COL_PRICE)))
            dB = dC * Qty
            pGrid(pGrid.Rows - 1, COL_Q) = Qty
            pGrid(pGrid.Rows - 1, COL_B) = dB
        End If

        dTotalAmt = 0
        For i As Integer = 0 To _list.Count - 1
            Dim sl As S1LV = _list(i)
            If sl.OrderItems.Count = 1 Then
                If _orderS2 Then
                    sl.OrderItems(0).Qty = 0
                Else
                    ' The same single-item rule as the Qty setter, so quantities agree even if the
                    ' set count changed after selection.
                    Dim li As Integer = sl.LimitsCount
                    Debug.Print(sl.OrderItems(0).ItemName)
                    If li = 0 Then
                        sl.OrderItems(0).Qty = Qty
                    Else
                        sl.OrderItems(0).Qty = li * Qty
                    End If
                End If
            End If
            For j As Integer = 0 To sl.OrderItems.Count - 1
                If sl.OrderItems(j).Qty = 0 Then Continue For

                ' The amounts of A1 items are folded into the set row, and their own price is
                ' zeroed. For example, 2 sets at 150 with an A1 amount of 20 become 160 per
                ' set, 320 in all. Without a set row (OrderS2) they keep their own price.
                If sl.OrderItems(j).ItemType = "A1" And Not _orderS2 Then
                    dTotalAmt += sl.OrderItems(j).Amt
                    sl.OrderItems(j).Price = 0
                End If
                sl.OrderItems(j).AddOrderTmp(_typeNo, Qty, pGrid)
            Next
        Next
        ' dTotalAmt covers all sets, so dividing by Qty gives the extra unit price. The row amount
        ' is then recomputed from the quantity already written to COL_Q.
        If Not dTotalAmt = 0 Then
            dC = ValFS(CStr(pGrid(pS1Row, COL_PRICE))) + dTotalAmt / Qty
            pGrid(pS1Row, COL_PRICE) = dC
            pGrid(pS1Row, COL_B) = dC * ValFS(CStr(pGrid(pS1Row, COL_Q)))
        End If
    End Sub
End Class

''' <summary>
''' One level of a set: the menu items that share one CtrlFlag. Items are placed in fixed 30-slot
''' pages by their item number. The level also keeps the per-set limit that CheckQty enforces
''' against the parent's set count.
''' </summary>
Public Class S1LV
    Private _S1Item As S1Set
    Private _displayList As List(Of ISetItem)
    Private _limitsCount As Integer
    Private _lvID As String = ""
    ''' <summary>
    ''' Maps an item's relative ItemNo to its position in _displayList. The page indexer and
    ''' duplicate replacement both rely on it.
    ''' </summary>
    Private _map As Dictionary(Of Integer, Integer)
    Private _pages As Integer = 0
    Private _currentPage As Integer = 0
    Public Sub New(ByVal psLVID As String, ByVal psParent As S1Set)
        _lvID = psLVID
        _displayList = New List(Of ISetItem)
        _S1Item = psParent
        _map = New Dictionary(Of Integer, Integer)
        ' Selects items of this level that belong to the set's TypeNo or to any shared type at or
        ' above AUTOSET_TYPE. Remark must name this set or be "V" or "X". Rows are ordered by
        ' itemno, so the last element added holds the highest number.
        goFC.SQL = "SELECT *  " & _
                   " From MENUITEM " & _
                   " WHERE ( TypeNo = " & Val(_S1Item.TypeNo) & _
                   "       OR TypeNo >= " & _
                   S1Set.AUTOSET_TYPE & " ) " & _
                   "  AND ItemType <> 'S1'" & _
                   "    AND ItemType <> 'SN'" & _
                   "    AND CtrlFlag  = " & bmBase.QuotStr(psLVID, False) & _
                   "   AND ( Remark = " & bmBase.QuotStr(_S1Item.ItemName, False) & _
                   "       OR Remark IN ('V', 'X') ) Order by itemno "
        Dim rs As FitsRS = goFC.Execute("", 0)
        Dim iItemNo As Integer = 0, sItemType As String = "", liItemCode As String = ""
        Dim sItemName As String = "", sKPType As String = ""
        Dim sPrice1 As String = "", sRemark As String = "", sPrice2 As String = ""
        Dim iItemBase As Integer = -1, iQty As Integer = 0, sCtrlFlag As String = ""
        Dim liImgFile As String = ""
        Dim OI As OrderItem


        While Not rs.EOF
            iItemNo = Val(rs("ItemNo"))
            sItemType = rs("ItemType")
            liItemCode = rs("ItemCode")
            sItemName = rs("ItemName")
            sKPType = rs("KPType")
            sRemark = rs("Remark")
            sPrice1 = rs("Price1")
            sPrice2 = rs("Price2")
            liImgFile = rs("ImgFile")
            sCtrlFlag = rs("CtrlFlag")

            ' The base is the first item number rounded down to a multiple of 6, and all numbers
            ' are stored relative to it. For example, a first itemno of 14 gives base 12, so items
            ' 14 and 15 become 2 and 3.
            If iItemBase = -1 Then iItemBase = Int(iItemNo / 6) * 6
            iItemNo -= iItemBase

            OI = New OrderItem(iItemNo, sItemName, sItemType, sKPType, _
                              liItemCode, sPrice1, sPrice2, _S1Item.ItemName, _
                               sCtrlFlag, Me)
            iQty = 0
            ' Sets each item's default quantity per set. For option rows of a non-MM set, a Q
            ' digit, a number from 10 to 50, or QA to QF (10 to 15) gives a fixed automatic
            ' quantity. "-", empty, S3, Q0 and A1 start at 0. Any other type defaults to 1, unless
            ' the name ends in "-" or the type starts with "G".
            Select Case sRemark
                Case _S1Item.ItemName, "V"          '選項
                    Select Case _S1Item.ItemType
                        Case "MM"
                        Case Else
                            Select Case sItemType
                                Case "-", "", "S3", "Q0", "A1"

                                Case "Q1", "Q2", "Q3", "Q4", "Q5", "Q6", "Q7", "Q8", "Q9"
                                    iQty = Val(Right(sItemType, 1))
                                    OI.AutoQty = True
                                Case "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", _
                                    "20", "21", "22", "23", "24", "25", "26", "27", "28", "29"
                                    OI.AutoQty = True

                                    iQty = Val(sItemType)
                                Case "30", "31", "32", "33", "34", "35", "36", "37", "38", "39", _
                                        "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", _
                                        "50"
                                    OI.AutoQty = True
                                    iQty = Val(sItemType)
                                Case "QA"
                                    OI.AutoQty = True
                                    iQty = 10
                                Case "QB"
                                    OI.AutoQty = True
                                    iQty = 11
                                Case "QC"
                                    OI.AutoQty = True
                                    iQty = 12
                                Case "QD"
                                    OI.AutoQty = True

                                    iQty = 13
                                Case "QE"
                                    OI.AutoQty = True
                                    iQty = 14
                                Case "QF"
                                    OI.AutoQty = True
                                    iQty = 15
                                Case Else
                                    If Not (bmBase.RightFS(sItemName, 1) = "-") And _
                                       Not (bmBase.LeftFS(sItemType, 1) = "G") Then
                                        iQty = 1
                                        OI.AutoQty = True
                                    End If
                            End Select
                    End Select
                Case "F"         '附註
                    iQty = 1
                Case "X"         '不使用
            End Select
            ' InitQty keeps the per-set quantity so the Qty setter of S1Set can multiply it by a
            ' new set count.
            OI.Qty = iQty
            OI.InitQty = iQty
            ' An ImgFile beginning with "&" is converted by TranlateColor, with yellow as the
            ' fallback. Otherwise a one-letter ItemCode picks the color, and anything else is
            ' yellow.
            If bmBase.LeftFS(liImgFile, 1) = "&" Then
                OI.Color = bmBase.TranlateColor(liImgFile, Color.Yellow, True)
            Else
                Select Case liItemCode
                    Case "R"
                        OI.Color = Color.Red
                    Case "G"
                        OI.Color = Color.Green
                    Case "Y"
                        OI.Color = Color.Yellow
                    Case "B"
                        OI.Color = Color.Blue
                    Case "W"
                        OI.Color = Color.White
                    Case "C"
                        OI.Color = Color.Cyan
                    Case "M"
                        OI.Color = Color.Magenta
                    Case Else
                        OI.Color = Color.Yellow
                End Select
            End If
            ' When two rows share a relative ItemNo, such as one from the set's type and one from
            ' a shared type, the later row replaces the earlier one in the same slot. This keeps
            ' one entry per position.
            If _map.ContainsKey(OI.ItemNo) Then
                Dim iDisplayPos As Integer = _map(OI.ItemNo)
                _displayList(iDisplayPos) = OI
            Else
                _displayList.Add(OI)
                _map.Add(OI.ItemNo, _displayList.Count - 1)
            End If
            rs.MoveNext()
        End While
        ' The page count comes from the highest relative item number at 30 per page. For example,
        ' 31 gives 1 + 1 = 2 pages, while 30 gives 1.
        iItemNo = _displayList(_displayList.Count - 1).ItemNo
        _pages = Int(iItemNo / 30)
        If iItemNo Mod 30 > 0 Then _pages += 1
    End Sub

    Public ReadOnly Property Pages() As Integer
        Get
            Return _pages
        End Get
    End Property
    Public ReadOnly Property OrderItems() As List(Of ISetItem)
        Get
            Return _displayList
        End Get
    End Property
    ''' <summary>
    ''' piIndex is a 0-based slot on the current page, while item numbers start at 1. On page 1,
    ''' slot 4 maps to item 35. Slots with no item return Nothing.
    ''' </summary>
    Default Public ReadOnly Property Items(ByVal piIndex As Integer) As ISetItem
        Get
            Dim iRealItemNo As Integer = _currentPage * 30 + piIndex + 1
            If _map.ContainsKey(iRealItemNo) Then
                Return _displayList(_map(iRealItemNo))
            Else
                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Returns False once the last page is reached, and the index stays on that page.
    ''' </summary>
    Public Function NextPage() As Boolean
        _currentPage += 1
        If _currentPage >= _pages - 1 Then
            _currentPage = _pages - 1
            Return False
        End If
        Return True
    End Function
    Public Function PrevPage() As Boolean
        _currentPage -= 1
        If _currentPage <= 0 Then
            _currentPage = 0
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Resets to the first page and reports whether any further page exists to move to.
    ''' </summary>
    Public Function GotoFirstPage() As Boolean
        _currentPage = 0
        If _pages > 1 Then Return True
        Return False
    End Function

    Public Property LimitsCount() As Integer
        Get
            Return _limitsCount
        End Get
        Set(ByVal value As Integer)
            _limitsCount = value
        End Set
    End Property

    ''' <summary>
    ''' The total of all item quantities in this level, which CheckQty compares against the limit.
    ''' </summary>
    Public ReadOnly Property Qty() As Integer
        Get
            Dim iQty As Integer = 0
            For i As Integer = 0 To _displayList.Count - 1
                iQty += _displayList(i).Qty
            Next
            Return iQty
        End Get
    End Property
    ''' <summary>
    ''' Checks whether adding piAddQty keeps the level within LimitsCount × set count. For example,
    ''' a limit of 2 and 3 sets allows 6. Holding 5, adding 1 returns equal, while adding 2 returns
    ''' big and shows a message with the set count, the per-set limit and the requested total. A
    ''' limit of 0 always returns small.
    ''' </summary>
    Public Function CheckQty(ByVal piAddQty As Integer) As CompareResult
        If LimitsCount = 0 Then Return CompareResult.small
        Dim iNewQty As Integer = Qty + piAddQty
        Dim iTotalLimits As Integer = LimitsCount * _S1Item.Qty
        If iNewQty > iTotalLimits Then
            Dim lsMsg As String = ""
            lsMsg &= bmBase._T("輸入的數量不符", "") & vbNewLine
            lsMsg &= bmBase._T("您點的套餐共", "") & _S1Item.Qty & bmBase._T("份", "") & vbNewLine
            lsMsg &= bmBase._T("每份套餐可點的附餐為", "") & LimitsCount & bmBase._T("份", "") & vbNewLine
            lsMsg &= bmBase._T("您點的附餐為", "") & iNewQty & bmBase._T("份", "") & vbNewLine
            frmSure.ShowMsg(lsMsg, "", "N", "", "")
            Return CompareResult.big
        End If
        If iNewQty = iTotalLimits Then
            Return CompareResult.equal
        End If
        Return CompareResult.small
    End Function

End Class
