#Region "--- INVOICE ---"

''' <summary>
''' Typed view of one INVOICE row (one issued invoice number). Remark and UserID come from
''' FitsData.
''' </summary>
Public Class INVOICE
    Inherits FitsData
    ''' <summary>
    ''' Each property below stores and reads its value through FitsData's Item under its own column
    ''' name. The setter and getter of a property must use the same key, or a written value would
    ''' not read back.
    ''' </summary>
    Public Sub New()
        ' Names the INVOICE row type to FitsData.
        MyBase.New("INVOICE")
    End Sub

    Public Property RNo() As Long
        Set(ByVal value As Long)
            Item("RNo") = value
        End Set
        Get
            ' Val reads only the leading number of the stored text, so an empty or non-numeric
            ' value gives 0, and "12abc" gives 12. The Double result is then converted to Long.
            Return Val(Item("RNo"))
        End Get
    End Property

    Public Property InvNo() As String
        Set(ByVal value As String)
            ' The number is stored as given. Any split into prefix and digits is left to the code
            ' that prints it.
            Item("InvNo") = value
        End Set
        Get
            Return Item("InvNo")
        End Get
    End Property

    Public Property CheckNo() As String
        Set(ByVal value As String)
            Item("CheckNo") = value
        End Set
        Get
            Return Item("CheckNo")
        End Get
    End Property

    Public Property InvDate() As String
        Set(ByVal value As String)
            Item("InvDate") = value
        End Set
        Get
            ' The date comes back as the stored text, with no parsing or formatting here.
            Return Item("InvDate")
        End Get
    End Property

    Public Property InvMonth() As String
        Set(ByVal value As String)
            Item("InvMonth") = value
        End Set
        Get
            Return Item("InvMonth")
        End Get
    End Property

    Public Property StoreID() As String
        Set(ByVal value As String)
            Item("StoreID") = value
        End Set
        Get
            Return Item("StoreID")
        End Get
    End Property

    Public Property POSID() As String
        Set(ByVal value As String)
            Item("POSID") = value
        End Set
        Get
            Return Item("POSID")
        End Get
    End Property

    Public Property BNo() As String
        Set(ByVal value As String)
            Item("BNo") = value
        End Set
        Get
            Return Item("BNo")
        End Get
    End Property

    ''' <summary>
    ''' Unlike the string properties, the numeric getters never hand back raw text.
    ''' </summary>
    Public Property SCharge() As Decimal
        Set(ByVal value As Decimal)
            Item("SCharge") = value
        End Set
        Get
            ' Val always takes "." as the decimal point, whatever the culture, so "12.50" gives
            ' 12.5. The value passes through Double before it becomes Decimal.
            Return Val(Item("SCharge"))
        End Get
    End Property

    Public Property InvAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("InvAmt") = value
        End Set
        Get
            ' An empty InvAmt reads as 0, the same as a zero amount.
            Return Val(Item("InvAmt"))
        End Get
    End Property

    Public Property InvType() As String
        Set(ByVal value As String)
            Item("InvType") = value
        End Set
        Get
            Return Item("InvType")
        End Get
    End Property

    Public Property CardType() As String
        Set(ByVal value As String)
            Item("CardType") = value
        End Set
        Get
            Return Item("CardType")
        End Get
    End Property
End Class

#End Region

#Region "--- InvE ---"

''' <summary>
''' Typed view of one INVE row: one line of an e-invoice (ListNo 0: a value named by LineType;
''' ListNo above 0: an item line). Remark comes from FitsData.
''' </summary>
Public Class InvE
    Inherits FitsData
    Public Sub New()
        ' Names the INVE row type to FitsData. Each of its properties maps to the column of the
        ' same name through Item.
        MyBase.New("INVE")
    End Sub

    Public Property POSID() As String
        Set(ByVal value As String)
            Item("POSID") = value
        End Set
        Get
            Return Item("POSID")
        End Get
    End Property

    Public Property OPDate() As String
        Set(ByVal value As String)
            Item("OPDate") = value
        End Set
        Get
            Return Item("OPDate")
        End Get
    End Property

    Public Property InvNo() As String
        Set(ByVal value As String)
            Item("InvNo") = value
        End Set
        Get
            Return Item("InvNo")
        End Get
    End Property

    Public Property StoreID() As String
        Set(ByVal value As String)
            Item("StoreID") = value
        End Set
        Get
            Return Item("StoreID")
        End Get
    End Property

    Public Property ListNo() As Integer
        Set(ByVal value As Integer)
            Item("ListNo") = value
        End Set
        Get
            ' An empty or non-numeric ListNo reads as 0 through Val, which is the ListNo of a
            ' value line.
            Return Val(Item("ListNo"))
        End Get
    End Property

    Public Property LineType() As String
        Set(ByVal value As String)
            Item("LineType") = value
        End Set
        Get
            Return Item("LineType")
        End Get
    End Property

    Public Property LineText() As String
        Set(ByVal value As String)
            Item("LineText") = value
        End Set
        Get
            ' The text is returned as stored. For an item line it is not split here.
            Return Item("LineText")
        End Get
    End Property
End Class

#End Region
