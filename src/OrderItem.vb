''' <summary>
''' Holds one orderable item's values, such as name, code, type, prices, remark, note and quantity,
''' given at construction or set later, and exposes them through ISetItem. The Qty setter refuses
''' positive quantities when the type text starts with "-" and shows a message instead. AddOrderTmp
''' then writes the item as tab-separated rows into an order grid. That step can change _itemType
''' and _qty, so reading them afterwards returns the adjusted values.
''' </summary>
Public Class OrderItem
    Implements ISetItem


    Private _LVItem As S1LV

    Dim _itemName As String = ""
    Dim _qty As Integer = 0, _itemNo As Integer = 0, _kpType As String = "", _itemType As String = ""
    Dim _itemCode As String = "", _price As String = "", _price2 As String = "", _color As Color, _remark As String = ""
    Dim _ctrlFlag As String = ""
    Dim _autoQty As Boolean
    Public Property InitQty As Integer
    Dim _itemNote As String = ""

    Public Property AutoQty As Boolean
        Get
            Return _autoQty
        End Get
        Set(value As Boolean)
            _autoQty = value
        End Set
    End Property

    Public Sub New(ByVal piItemNo As Integer, ByVal psItemName As String, ByVal psItemType As String, ByVal psKPType As String, ByVal psItemCode As String, ByVal psPrice As String, ByVal psPrice2 As String, ByVal psRemark As String, ByVal psCtrlFlag As String, ByRef pLVItem As S1LV)
        _itemCode = psItemCode : _itemName = psItemName : _itemNo = piItemNo : _itemType = psItemType : _kpType = psKPType : _price = psPrice : _price2 = psPrice2 : _remark = psRemark
        _LVItem = pLVItem : _ctrlFlag = psCtrlFlag
    End Sub
    Public ReadOnly Property ItemType As String Implements ISetItem.ItemType
        Get
            Return _itemType
        End Get
    End Property

    ''' <summary>
    ''' _price is a string, so it is converted to a number implicitly before multiplying; for
    ''' example, price "30" with quantity 2 gives 60.
    ''' </summary>
    Public ReadOnly Property Amt As Decimal Implements ISetItem.Amt
        Get
            Return _price * _qty
        End Get
    End Property
    Public Property Price As Decimal Implements ISetItem.Price
        Get
            Return _price
        End Get
        Set(value As Decimal)
            _price = value
        End Set
    End Property
    Public ReadOnly Property Price2 As Decimal Implements ISetItem.Price2
        Get
            Return _price2
        End Get

    End Property

    Public ReadOnly Property ItemCode As String Implements ISetItem.ItemCode
        Get
            Return _itemCode
        End Get
    End Property
    Public Property Remark As String Implements ISetItem.Remark
        Get
            Return _remark
        End Get
        Set(value As String)
            _remark = value
        End Set
    End Property

    ''' <summary>
    ''' Not part of ISetItem, and always False for this class.
    ''' </summary>
    Public ReadOnly Property IsGroup As Boolean
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property ItemName As String Implements ISetItem.ItemName
        Get
            Return _itemName
        End Get
    End Property

    Public ReadOnly Property ItemNo As Integer Implements ISetItem.ItemNo
        Get
            Return _itemNo
        End Get
    End Property

    Public Property Qty As Integer Implements ISetItem.Qty
        Get
            Return _qty
        End Get
        Set(value As Integer)
            ' Only positive values are blocked for types starting with "-". Zero or negative
            ' values are still stored, so a suspended item can be cleared. When a value is
            ' blocked, _qty keeps its old value.
            If value > 0 AndAlso Left(_kpType, 1) = "-" Then
                Dim sMsg As String = "本品項已暫停出售..."
                frmSure.ShowMsg(sMsg, "", "N", "", "")
            Else
                _qty = value
            End If
        End Set
    End Property

    Public Property Color() As Color Implements ISetItem.Color
        Get
            Return _color
        End Get
        Set(value As Color)
            _color = value
        End Set
    End Property
    Public ReadOnly Property KPType As String Implements ISetItem.KPType
        Get
            Return _kpType
        End Get
    End Property
    Public ReadOnly Property CtrlFlag As String Implements ISetItem.CtrlFlag
        Get
            Return _ctrlFlag
        End Get
    End Property

    Public ReadOnly Property LVITem() As S1LV Implements ISetItem.LVITem
        Get
            Return _LVItem
        End Get
    End Property

    Public Sub AddOrderTmp(ByVal psTypeNo As String, ByVal piSetQty As Integer, ByRef pGrid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic) Implements ISetItem.AddOrderTmp
        Dim lnSeq, lnOrgQty As Integer
        ' The grid Tag holds the first row of this order. Column FGTMP_ListNo numbers rows from it.
        Dim lnFromRow As Integer = CInt(ValFS(pGrid.Tag))
        ' The comparison ignores case. Any type other than S2 or SX is overwritten with "S2" in
        ' the field itself, so ItemType reports "S2" from then on.
        Select Case _itemType.ToUpper
            Case "S2", "SX"
            Case Else
                _itemType = "S2"
        End Select
        lnOrgQty = 0
        ' A quantity above 1 is split into single-quantity rows. For example, qty 3 gives lnOrgQty
        ' 2 and _qty 1, so three rows of quantity 1 are added and _qty stays 1 afterwards.
        If LeftFS(_itemName, 2) = _T("稍後", "") And _qty > 1 Then
            lnOrgQty = _qty - 1
            _qty = 1
        End If
        Dim lsLine As String
        ' The list number is the grid's row count before adding, minus the order's first row. For
        ' example, 5 rows with lnFromRow 2 gives 3, and the new row lands at index 5.
        lsLine = CStr(pGrid.Rows - lnFromRow)
        lsLine &= vbTab & _itemName
        lsLine &= vbTab & _T("(附)", "")
        lsLine &= vbTab & CStr(_qty)
        lsLine &= vbTab & CStr(_qty * _price)
        lsLine &= vbTab & _price
        lsLine &= vbTab & "1"
        lsLine &= vbTab & _itemType
        lsLine &= vbTab & psTypeNo
        lsLine &= vbTab & _kpType
        lsLine &= vbTab & _itemNote
        ' The doubled tab leaves one empty column between the note and the remark.
        lsLine &= vbTab & vbTab & _remark
        lsLine &= vbTab
        lsLine &= vbTab & _itemCode
        lsLine &= vbTab & _ctrlFlag
        lsLine &= vbTab & _price
        lsLine &= vbTab & _price2
        lsLine &= vbTab & "0.01"
        lsLine &= vbTab & _T("(附)", "")
        ' The extra label column is filled only when the second price converts to a nonzero
        ' number.
        If ValFS(_price2) <> 0 Then
            lsLine &= vbTab & _T("原價", "")
        Else
            lsLine &= vbTab
        End If
        lsLine &= vbTab
        pGrid.AddItem(lsLine)
        ' Each copy reuses lsLine, which still carries the first row's number, so the list-number
        ' cell is rewritten. Continuing the example, the first copy sits at index 6 and gets 6 − 2
        ' = 4.
        For lnSeq = 1 To lnOrgQty
            pGrid.AddItem(lsLine)
            pGrid.Item(pGrid.Rows - 1, fmList.FGTMP_ListNo) = pGrid.Rows - 1 - lnFromRow
        Next
    End Sub

    Public Property ItemNote As String Implements ISetItem.ItemNote
        Get
            Return _itemNote
        End Get
        Set(value As String)
            _itemNote = value
        End Set
    End Property
End Class
