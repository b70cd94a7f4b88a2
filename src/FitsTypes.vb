' Typed record wrappers over FitsData. Each class passes a fixed table name to the FitsData
' constructor, optionally with a FitsConnection or a FitsRS. Every Item-backed property reads and
' writes the base Item indexer under a literal field key, the same key in getter and setter. Text
' fields come back as stored. Numeric fields are parsed with Val (ValFS for ORDERI.Qty) and then
' narrowed to the property type. Date fields are reformatted through gCalendar, and each has a
' Get... function that returns the raw text; ORDERI also carries auto-properties, including three
' PriceObj slots, that never pass through Item.
Imports System
#Region "--- MENUITEM ---"

''' <summary>
''' Record bound to the MENUITEM table name, with prices, stock and kitchen fields all kept in the
''' base record under their own keys.
''' </summary>
Public Class MENUITEM
    Inherits FitsData
    ''' <summary>
    ''' The parameterless form gives FitsData only the table name, and the other two add a
    ''' connection or a FitsRS. Every form fixes the table name to MENUITEM, so these constructors
    ''' cannot point the instance at another table.
    ''' </summary>
    Public Sub New()
        MyBase.New("MENUITEM")
    End Sub
    Public Sub New(pCnt As FitsConnection)
        MyBase.New("MENUITEM", pCnt)
    End Sub
    Public Sub New(ByVal pRS As FitsRS)
        MyBase.New("MENUITEM", pRS)
    End Sub

    ''' <summary>
    ''' Val parses the stored value as a Double, which is then narrowed to Integer by implicit
    ''' conversion with half-to-even rounding. A stored '3.5' reads as 4, '2.5' as 2, and an empty
    ''' or non-numeric value as 0. A value beyond Integer range, such as '3000000000', throws
    ''' OverflowException.
    ''' </summary>
    Public Property TypeNo() As Integer
        Set(ByVal value As Integer)
            ' The setter hands the typed value to Item as is, and the getter re-parses whatever
            ' Item returns instead of keeping this value.
            Item("TypeNo") = value
        End Set
        Get
            Return Val(Item("TypeNo"))
        End Get
    End Property

    ''' <summary>
    ''' Same Val parse, narrowed to Long; Val stops at the first character it cannot use, so '105A'
    ''' reads as 105.
    ''' </summary>
    Public Property ItemNo() As Long
        Set(ByVal value As Long)
            Item("ItemNo") = value
        End Set
        Get
            Return Val(Item("ItemNo"))
        End Get
    End Property

    ''' <summary>
    ''' String fields return Item unchanged, with no trimming and no substitute for an empty value.
    ''' </summary>
    Public Property ItemName() As String
        Set(ByVal value As String)
            Item("ItemName") = value
        End Set
        Get
            Return Item("ItemName")
        End Get
    End Property


    Public Property ItemType() As String
        Set(ByVal value As String)
            Item("ItemType") = value
        End Set
        Get
            Return Item("ItemType")
        End Get
    End Property

    ''' <summary>
    ''' Val takes only a period as the decimal separator whatever the culture, so a stored '12,50'
    ''' reads as 12. The Double result then converts to Decimal, so digits beyond Double precision
    ''' are lost.
    ''' </summary>
    Public Property Price1() As Decimal
        Set(ByVal value As Decimal)
            Item("Price1") = value
        End Set
        Get
            Return Val(Item("Price1"))
        End Get
    End Property

    Public Property Price2() As Decimal
        Set(ByVal value As Decimal)
            Item("Price2") = value
        End Set
        Get
            Return Val(Item("Price2"))
        End Get
    End Property

    Public Property Price3() As Decimal
        Set(ByVal value As Decimal)
            Item("Price3") = value
        End Set
        Get
            Return Val(Item("Price3"))
        End Get
    End Property

    Public Property KPtype() As String
        Set(ByVal value As String)
            Item("KPtype") = value
        End Set
        Get
            Return Item("KPtype")
        End Get
    End Property

    Public Property OpenCode() As String
        Set(ByVal value As String)
            Item("OpenCode") = value
        End Set
        Get
            Return Item("OpenCode")
        End Get
    End Property

    ''' <summary>
    ''' Returned as stored; nothing here checks the value against the file system.
    ''' </summary>
    Public Property ImgFile() As String
        Set(ByVal value As String)
            Item("ImgFile") = value
        End Set
        Get
            Return Item("ImgFile")
        End Get
    End Property

    Public Property ItemCode() As String
        Set(ByVal value As String)
            Item("ItemCode") = value
        End Set
        Get
            Return Item("ItemCode")
        End Get
    End Property

    ''' <summary>
    ''' Long here, while ORDERI.AvailQty is a String auto-property outside Item, so moving the value
    ''' between the two classes relies on implicit conversion.
    ''' </summary>
    Public Property AvailQty() As Long
        Set(ByVal value As Long)
            Item("AvailQty") = value
        End Set
        Get
            Return Val(Item("AvailQty"))
        End Get
    End Property
    Public Property AvailTime() As String
        Set(ByVal value As String)
            Item("AvailTime") = value
        End Set
        Get
            Return Item("AvailTime")
        End Get
    End Property
    ''' <summary>
    ''' A Const, so it is read as MENUITEM.C_ITEMPRICEOFF without an instance; the D suffix keeps it
    ''' an exact Decimal 0.01 rather than a Double approximation.
    ''' </summary>
    Public Const C_ITEMPRICEOFF As Decimal = 0.01D

    Public Property CtrlFlag() As String
        Set(ByVal value As String)
            Item("CtrlFlag") = value
        End Set
        Get
            Return Item("CtrlFlag")
        End Get
    End Property

    ''' <summary>
    ''' Price4 and Price5 follow the same Val-then-Decimal path as Price1 to Price3, so an unset one
    ''' reads as 0.
    ''' </summary>
    Public Property Price4() As Decimal
        Set(ByVal value As Decimal)
            Item("Price4") = value
        End Set
        Get
            Return Val(Item("Price4"))
        End Get
    End Property

    Public Property Price5() As Decimal
        Set(ByVal value As Decimal)
            Item("Price5") = value
        End Set
        Get
            Return Val(Item("Price5"))
        End Get
    End Property
End Class
#End Region

#Region "--- MENUNOTE ---"

''' <summary>
''' Record bound to the MENUNOTE table name, with the same three constructor forms as MENUITEM.
''' TypeNo and ListNo are its only numeric fields, and both go through Val.
''' </summary>
Public Class MENUNOTE
    Inherits FitsData
    Public Sub New()
        MyBase.New("MENUNOTE")
    End Sub
    Public Sub New(pCnt As FitsConnection)
        MyBase.New("MENUNOTE", pCnt)
    End Sub
    Public Sub New(ByVal pRS As FitsRS)
        MyBase.New("MENUNOTE", pRS)
    End Sub

    Public Property TypeNo() As Integer
        Set(ByVal value As Integer)
            Item("TypeNo") = value
        End Set
        Get
            Return Val(Item("TypeNo"))
        End Get
    End Property

    Public Property ListNo() As Long
        Set(ByVal value As Long)
            Item("ListNo") = value
        End Set
        Get
            Return Val(Item("ListNo"))
        End Get
    End Property

    Public Property ItemNote() As String
        Set(ByVal value As String)
            Item("ItemNote") = value
        End Set
        Get
            Return Item("ItemNote")
        End Get
    End Property
End Class

#End Region

#Region "--- MENUTYPE ---"

''' <summary>
''' Record bound to MENUTYPE. The three PriceNCap fields are plain strings, and nothing in this code
''' ties them to MENUITEM's Price1 to Price3.
''' </summary>
Public Class MENUTYPE
    Inherits FitsData
    Public Sub New()
        MyBase.New("MENUTYPE")
    End Sub
    Public Sub New(pCnt As FitsConnection)
        MyBase.New("MENUTYPE", pCnt)
    End Sub
    Public Sub New(ByVal pRS As FitsRS)
        MyBase.New("MENUTYPE", pRS)
    End Sub

    Public Property TypeNo() As Integer
        Set(ByVal value As Integer)
            Item("TypeNo") = value
        End Set
        Get
            Return Val(Item("TypeNo"))
        End Get
    End Property

    Public Property TypeName() As String
        Set(ByVal value As String)
            Item("TypeName") = value
        End Set
        Get
            Return Item("TypeName")
        End Get
    End Property

    Public Property Price1Cap() As String
        Set(ByVal value As String)
            Item("Price1Cap") = value
        End Set
        Get
            Return Item("Price1Cap")
        End Get
    End Property

    Public Property Price2Cap() As String
        Set(ByVal value As String)
            Item("Price2Cap") = value
        End Set
        Get
            Return Item("Price2Cap")
        End Get
    End Property

    Public Property Price3Cap() As String
        Set(ByVal value As String)
            Item("Price3Cap") = value
        End Set
        Get
            Return Item("Price3Cap")
        End Get
    End Property

    ''' <summary>
    ''' Integer here but Decimal on OCHECK. A stored '12.5' reads as 12 on MENUTYPE after
    ''' half-to-even rounding, and as 12.5 on OCHECK.
    ''' </summary>
    Public Property Discount() As Integer
        Set(ByVal value As Integer)
            Item("Discount") = value
        End Set
        Get
            Return Val(Item("Discount"))
        End Get
    End Property


End Class

#End Region

#Region "--- OCHECK ---"

''' <summary>
''' Record bound to OCHECK, holding amounts, payment parts, customer counts and station identifiers.
''' Every Decimal amount reads back through Val, so an empty or unparsable field shows as 0 instead
''' of raising an error.
''' </summary>
Public Class OCHECK
    Inherits FitsData
    Public Sub New()
        MyBase.New("OCHECK")
    End Sub
    Public Sub New(pCnt As FitsConnection)
        MyBase.New("OCHECK", pCnt)
    End Sub
    Public Sub New(ByVal pRS As FitsRS)
        MyBase.New("OCHECK", pRS)
    End Sub

    ''' <summary>
    ''' The getter reformats instead of returning raw text. Empty yields '', a value IsDate rejects
    ''' also yields '', and otherwise CVDate parses it under the current culture and Format renders
    ''' it with the gCalendar pattern. The setter stores the value as given, so a read after a set
    ''' can return a different string; GetOPDate gives the stored form.
    ''' </summary>
    Public Property OPDate() As String
        Set(ByVal value As String)
            Item("OPDate") = value
        End Set
        Get
            Dim lv As String = Item("OPDate")
            If lv = "" Then Return ""
            If Not IsDate(lv) Then Return ""
            Return Format(CVDate(lv), gCalendar)
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored text without validation or reformatting, so an unparsable value comes
    ''' back as is rather than as ''.
    ''' </summary>
    Function GetOPDate() As String
        Return Item("OPDate")
    End Function

    ''' <summary>
    ''' Same empty, IsDate and gCalendar path as OPDate; GetCheckDate below gives the unformatted
    ''' value.
    ''' </summary>
    Public Property CheckDate() As String
        Set(ByVal value As String)
            Item("CheckDate") = value
        End Set
        Get
            Dim lv As String = Item("CheckDate")
            If lv = "" Then Return ""
            If Not IsDate(lv) Then Return ""
            Return Format(CVDate(lv), gCalendar)
        End Get
    End Property
    Function GetCheckDate() As String
        Return Item("CheckDate")
    End Function

    Public Property ShiftID() As String
        Set(ByVal value As String)
            Item("ShiftID") = value
        End Set
        Get
            Return Item("ShiftID")
        End Get
    End Property

    Public Property ShiftName() As String
        Set(ByVal value As String)
            Item("ShiftName") = value
        End Set
        Get
            Return Item("ShiftName")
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

    ''' <summary>
    ''' Plain string, unlike the date fields: returned as stored, with no IsDate check and no
    ''' formatting.
    ''' </summary>
    Public Property BillTime() As String
        Set(ByVal value As String)
            Item("BillTime") = value
        End Set
        Get
            Return Item("BillTime")
        End Get
    End Property


    ''' <summary>
    ''' OrderAmt, Service, Discount, Tax and CheckAmt are each parsed on their own. Nothing in this
    ''' class computes one from the others, so setting one never updates another.
    ''' </summary>
    Public Property OrderAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("OrderAmt") = value
        End Set
        Get
            Return Val(Item("OrderAmt"))
        End Get
    End Property

    Public Property Service() As Decimal
        Set(ByVal value As Decimal)
            Item("Service") = value
        End Set
        Get
            Return Val(Item("Service"))
        End Get
    End Property

    Public Property Discount() As Decimal
        Set(ByVal value As Decimal)
            Item("Discount") = value
        End Set
        Get
            Return Val(Item("Discount"))
        End Get
    End Property

    Public Property Tax() As Decimal
        Set(ByVal value As Decimal)
            Item("Tax") = value
        End Set
        Get
            Return Val(Item("Tax"))
        End Get
    End Property

    Public Property CheckAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("CheckAmt") = value
        End Set
        Get
            Return Val(Item("CheckAmt"))
        End Get
    End Property

    Public Property CashAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("CashAmt") = value
        End Set
        Get
            Return Val(Item("CashAmt"))
        End Get
    End Property

    Public Property PayType() As String
        Set(ByVal value As String)
            Item("PayType") = value
        End Set
        Get
            Return Item("PayType")
        End Get
    End Property

    Public Property CustNo() As String
        Set(ByVal value As String)
            Item("CustNo") = value
        End Set
        Get
            Return Item("CustNo")
        End Get
    End Property

    Public Property VIPNO() As String
        Set(ByVal value As String)
            Item("VIPNO") = value
        End Set
        Get
            Return Item("VIPNO")
        End Get
    End Property

    ''' <summary>
    ''' Integer, while CustCount01 to CustCount04 are Long. The getter does not sum the four counts,
    ''' so CustTotal holds only what was stored.
    ''' </summary>
    Public Property CustTotal() As Integer
        Set(ByVal value As Integer)
            Item("CustTotal") = value
        End Set
        Get
            Return Val(Item("CustTotal"))
        End Get
    End Property

    Public Property CustCount01() As Long
        Set(ByVal value As Long)
            Item("CustCount01") = value
        End Set
        Get
            Return Val(Item("CustCount01"))
        End Get
    End Property

    Public Property CustCount02() As Long
        Set(ByVal value As Long)
            Item("CustCount02") = value
        End Set
        Get
            Return Val(Item("CustCount02"))
        End Get
    End Property

    Public Property CustCount03() As Long
        Set(ByVal value As Long)
            Item("CustCount03") = value
        End Set
        Get
            Return Val(Item("CustCount03"))
        End Get
    End Property

    Public Property CustCount04() As Long
        Set(ByVal value As Long)
            Item("CustCount04") = value
        End Set
        Get
            Return Val(Item("CustCount04"))
        End Get
    End Property

    Public Property ServID() As String
        Set(ByVal value As String)
            Item("ServID") = value
        End Set
        Get
            Return Item("ServID")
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

    ''' <summary>
    ''' Plain string with no meaning applied here; every other getter returns its stored value
    ''' whatever DelMark holds.
    ''' </summary>
    Public Property DelMark() As String
        Set(ByVal value As String)
            Item("DelMark") = value
        End Set
        Get
            Return Item("DelMark")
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

    Public Property RoomAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("RoomAmt") = value
        End Set
        Get
            Return Val(Item("RoomAmt"))
        End Get
    End Property


    Public Property MiscAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("MiscAmt") = value
        End Set
        Get
            Return Val(Item("MiscAmt"))
        End Get
    End Property


    Public Property DeductAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("DeductAmt") = value
        End Set
        Get
            Return Val(Item("DeductAmt"))
        End Get
    End Property


    ''' <summary>
    ''' PayAmt1 to PayAmt4 are four independent numeric fields read through Val, so an unset one
    ''' reads as 0.
    ''' </summary>
    Public Property PayAmt1() As Decimal
        Set(ByVal value As Decimal)
            Item("PayAmt1") = value
        End Set
        Get
            Return Val(Item("PayAmt1"))
        End Get
    End Property


    Public Property PayAmt2() As Decimal
        Set(ByVal value As Decimal)
            Item("PayAmt2") = value
        End Set
        Get
            Return Val(Item("PayAmt2"))
        End Get
    End Property


    Public Property PayAmt3() As Decimal
        Set(ByVal value As Decimal)
            Item("PayAmt3") = value
        End Set
        Get
            Return Val(Item("PayAmt3"))
        End Get
    End Property


    Public Property PayAmt4() As Decimal
        Set(ByVal value As Decimal)
            Item("PayAmt4") = value
        End Set
        Get
            Return Val(Item("PayAmt4"))
        End Get
    End Property


    Public Property DOAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("DOAmt") = value
        End Set
        Get
            Return Val(Item("DOAmt"))
        End Get
    End Property


    ''' <summary>
    ''' Read like the other amounts; the class does not subtract PrePayAmt or DeductAmt from
    ''' CheckAmt or from any other field.
    ''' </summary>
    Public Property PrePayAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("PrePayAmt") = value
        End Set
        Get
            Return Val(Item("PrePayAmt"))
        End Get
    End Property


End Class

#End Region

#Region "--- ORDERH ---"

''' <summary>
''' Record bound to ORDERH with the same three constructors. It repeats several OCHECK and ORDERI
''' keys, such as CheckNo, BillTime, POSID and StoreID, as separate properties under its own table
''' name.
''' </summary>
Public Class ORDERH
    Inherits FitsData
    Public Sub New()
        MyBase.New("ORDERH")
    End Sub
    Public Sub New(pCnt As FitsConnection)
        MyBase.New("ORDERH", pCnt)
    End Sub
    Public Sub New(ByVal pRS As FitsRS)
        MyBase.New("ORDERH", pRS)
    End Sub

    Public Property OPDate() As String
        Set(ByVal value As String)
            Item("OPDate") = value
        End Set
        Get
            Dim lv As String = Item("OPDate")
            If lv = "" Then Return ""
            If Not IsDate(lv) Then Return ""
            Return Format(CVDate(lv), gCalendar)
        End Get
    End Property
    Function GetOPDate() As String
        Return Item("OPDate")
    End Function

    Public Property OrderPID() As String
        Set(ByVal value As String)
            Item("OrderPID") = value
        End Set
        Get
            Return Item("OrderPID")
        End Get
    End Property

    ''' <summary>
    ''' Formatted like OPDate, returning '' for empty or non-date text; GetOrderDate returns the
    ''' stored text.
    ''' </summary>
    Public Property OrderDate() As String
        Set(ByVal value As String)
            Item("OrderDate") = value
        End Set
        Get
            Dim lv As String = Item("OrderDate")
            If lv = "" Then Return ""
            If Not IsDate(lv) Then Return ""
            Return Format(CVDate(lv), gCalendar)
        End Get
    End Property
    Function GetOrderDate() As String
        Return Item("OrderDate")
    End Function

    Public Property AreaNo() As Integer
        Set(ByVal value As Integer)
            Item("AreaNo") = value
        End Set
        Get
            Return Val(Item("AreaNo"))
        End Get
    End Property

    ''' <summary>
    ''' AreaNo, TblNo and TblSeq are Integers read through Val, so a stored '12B' reads as 12 and a
    ''' non-numeric value as 0.
    ''' </summary>
    Public Property TblNo() As Integer
        Set(ByVal value As Integer)
            Item("TblNo") = value
        End Set
        Get
            Return Val(Item("TblNo"))
        End Get
    End Property

    Public Property TblName() As String
        Set(ByVal value As String)
            Item("TblName") = value
        End Set
        Get
            Return Item("TblName")
        End Get
    End Property

    Public Property TblSeq() As Integer
        Set(ByVal value As Integer)
            Item("TblSeq") = value
        End Set
        Get
            Return Val(Item("TblSeq"))
        End Get
    End Property


    Public Property OrderAmt() As Decimal
        Set(ByVal value As Decimal)
            Item("OrderAmt") = value
        End Set
        Get
            Return Val(Item("OrderAmt"))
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

    Public Property BillTime() As String
        Set(ByVal value As String)
            Item("BillTime") = value
        End Set
        Get
            Return Item("BillTime")
        End Get
    End Property


    Public Property CustTotal() As Integer
        Set(ByVal value As Integer)
            Item("CustTotal") = value
        End Set
        Get
            Return Val(Item("CustTotal"))
        End Get
    End Property

    Public Property CustCount01() As Long
        Set(ByVal value As Long)
            Item("CustCount01") = value
        End Set
        Get
            Return Val(Item("CustCount01"))
        End Get
    End Property

    Public Property CustCount02() As Long
        Set(ByVal value As Long)
            Item("CustCount02") = value
        End Set
        Get
            Return Val(Item("CustCount02"))
        End Get
    End Property

    Public Property CustCount03() As Long
        Set(ByVal value As Long)
            Item("CustCount03") = value
        End Set
        Get
            Return Val(Item("CustCount03"))
        End Get
    End Property

    Public Property CustCount04() As Long
        Set(ByVal value As Long)
            Item("CustCount04") = value
        End Set
        Get
            Return Val(Item("CustCount04"))
        End Get
    End Property


    Public Property ServID() As String
        Set(ByVal value As String)
            Item("ServID") = value
        End Set
        Get
            Return Item("ServID")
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

    Public Property StoreID() As String
        Set(ByVal value As String)
            Item("StoreID") = value
        End Set
        Get
            Return Item("StoreID")
        End Get
    End Property

End Class

#End Region

#Region "--- ORDERI ---"

''' <summary>
''' Record bound to ORDERI. Besides the Item-backed fields, it ends with auto-properties that are
''' held only on the object.
''' </summary>
Public Class ORDERI
    Inherits FitsData
    Public Sub New()
        MyBase.New("ORDERI")
    End Sub
    Public Sub New(pCnt As FitsConnection)
        MyBase.New("ORDERI", pCnt)
    End Sub
    Public Sub New(ByVal pRS As FitsRS)
        MyBase.New("ORDERI", pRS)
    End Sub

    Public Property OPDate() As String
        Set(ByVal value As String)
            Item("OPDate") = value
        End Set
        Get
            Dim lv As String = Item("OPDate")
            If lv = "" Then Return ""
            If Not IsDate(lv) Then Return ""
            Return Format(CVDate(lv), gCalendar)
        End Get
    End Property
    Function GetOPDate() As String
        Return Item("OPDate")
    End Function

    Public Property OrderPID() As String
        Set(ByVal value As String)
            Item("OrderPID") = value
        End Set
        Get
            Return Item("OrderPID")
        End Get
    End Property

    Public Property OrderDate() As String
        Set(ByVal value As String)
            Item("OrderDate") = value
        End Set
        Get
            Dim lv As String = Item("OrderDate")
            If lv = "" Then Return ""
            If Not IsDate(lv) Then Return ""
            Return Format(CVDate(lv), gCalendar)
        End Get
    End Property
    Function GetOrderDate() As String
        Return Item("OrderDate")
    End Function

    ''' <summary>
    ''' Plain string unlike OrderDate: it is returned as stored, with no IsDate check and no
    ''' formatting.
    ''' </summary>
    Public Property OrderTime() As String
        Set(ByVal value As String)
            Item("OrderTime") = value
        End Set
        Get
            Return Item("OrderTime")
        End Get
    End Property

    Public Property TblName() As String
        Set(ByVal value As String)
            Item("TblName") = value
        End Set
        Get
            Return Item("TblName")
        End Get
    End Property

    Public Property TblSeq() As Integer
        Set(ByVal value As Integer)
            Item("TblSeq") = value
        End Set
        Get
            Return Val(Item("TblSeq"))
        End Get
    End Property


    Public Property TypeNo() As Integer
        Set(ByVal value As Integer)
            Item("TypeNo") = value
        End Set
        Get
            Return Val(Item("TypeNo"))
        End Get
    End Property

    Public Property ListNo() As Long
        Set(ByVal value As Long)
            Item("ListNo") = value
        End Set
        Get
            Return Val(Item("ListNo"))
        End Get
    End Property


    Public Property ItemName() As String
        Set(ByVal value As String)
            Item("ItemName") = value
        End Set
        Get
            Return Item("ItemName")
        End Get
    End Property

    Public Property ItemType() As String
        Set(ByVal value As String)
            Item("ItemType") = value
        End Set
        Get
            Return Item("ItemType")
        End Get
    End Property


    ''' <summary>
    ''' Price and Amt are stored independently; nothing here multiplies Price by Qty, so Amt reads
    ''' only what was set.
    ''' </summary>
    Public Property Price() As Decimal
        Set(ByVal value As Decimal)
            Item("Price") = value
        End Set
        Get
            Return Val(Item("Price"))
        End Get
    End Property

    ''' <summary>
    ''' The only getter in these classes that parses with ValFS instead of Val; its result then
    ''' converts to Decimal like the other amounts.
    ''' </summary>
    Public Property Qty() As Decimal
        Set(ByVal value As Decimal)
            Item("Qty") = value
        End Set
        Get
            Return ValFS(Item("Qty"))
        End Get
    End Property

    Public Property Amt() As Decimal
        Set(ByVal value As Decimal)
            Item("Amt") = value
        End Set
        Get
            Return Val(Item("Amt"))
        End Get
    End Property

    Public Property PriceType() As String
        Set(ByVal value As String)
            Item("PriceType") = value
        End Set
        Get
            Return Item("PriceType")
        End Get
    End Property

    Public Property PriceCap() As String
        Set(ByVal value As String)
            Item("PriceCap") = value
        End Set
        Get
            Return Item("PriceCap")
        End Get
    End Property

    Public Property KPort() As String
        Set(ByVal value As String)
            Item("KPort") = value
        End Set
        Get
            Return Item("KPort")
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

    Public Property DelMark() As String
        Set(ByVal value As String)
            Item("DelMark") = value
        End Set
        Get
            Return Item("DelMark")
        End Get
    End Property

    Public Property KPMark() As String
        Set(ByVal value As String)
            Item("KPMark") = value
        End Set
        Get
            Return Item("KPMark")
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

    Public Property ItemCode() As String
        Set(ByVal value As String)
            Item("ItemCode") = value
        End Set
        Get
            Return Item("ItemCode")
        End Get
    End Property

    Public Property OrderUserID() As String
        Set(ByVal value As String)
            Item("OrderUserID") = value
        End Set
        Get
            Return Item("OrderUserID")
        End Get
    End Property

    Public Property RefCheckNo() As String
        Set(ByVal value As String)
            Item("RefCheckNo") = value
        End Set
        Get
            Return Item("RefCheckNo")
        End Get
    End Property

    Public Property KSMark() As String
        Set(ByVal value As String)
            Item("KSMark") = value
        End Set
        Get
            Return Item("KSMark")
        End Get
    End Property

    Public Property ServType() As String
        Set(ByVal value As String)
            Item("ServType") = value
        End Set
        Get
            Return Item("ServType")
        End Get
    End Property

    Public Property RefKPType() As String
        Set(ByVal value As String)
            Item("RefKPType") = value
        End Set
        Get
            Return Item("RefKPType")
        End Get
    End Property

    ''' <summary>
    ''' The auto-properties from here down do not go through Item, so they start as Nothing or '' on
    ''' every new instance whatever the record holds. Price1 to Price3 stay Nothing until assigned,
    ''' so a caller must check them before reading PriceCap or Price.
    ''' </summary>
    Public Property Price1() As PriceObj = Nothing
    Public Property Price2() As PriceObj = Nothing
    Public Property Price3() As PriceObj = Nothing
    Public Property CtrlFlag() As String = ""
    Public Property ItemRemark() As String = ""
    ''' <summary>
    ''' Has no initializer, so it starts as Nothing, unlike CtrlFlag and ItemRemark, which start as
    ''' ''. It is a String, not the Long used by MENUITEM.AvailQty.
    ''' </summary>
    Public Property AvailQty() As String

End Class
''' <summary>
''' Plain holder pairing a caption with a price, with no FitsData base and no table name. Price
''' defaults to 0 and PriceCap to Nothing.
''' </summary>
Public Class PriceObj
    Public Property PriceCap() As String
    Public Property Price() As Decimal
End Class

#End Region

#Region "--- TBLAREA ---"

''' <summary>
''' Record bound to TBLAREA. AreaNo uses the same Val parse and Integer narrowing as ORDERH.AreaNo,
''' under the same key name.
''' </summary>
Public Class TBLAREA
    Inherits FitsData
    Public Sub New()
        MyBase.New("TBLAREA")
    End Sub
    Public Sub New(pCnt As FitsConnection)
        MyBase.New("TBLAREA", pCnt)
    End Sub
    Public Sub New(ByVal pRS As FitsRS)
        MyBase.New("TBLAREA", pRS)
    End Sub

    Public Property AreaNo() As Integer
        Set(ByVal value As Integer)
            Item("AreaNo") = value
        End Set
        Get
            Return Val(Item("AreaNo"))
        End Get
    End Property

    Public Property AreaName() As String
        Set(ByVal value As String)
            Item("AreaName") = value
        End Set
        Get
            Return Item("AreaName")
        End Get
    End Property

End Class

#End Region
