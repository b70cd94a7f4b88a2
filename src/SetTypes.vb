''' <summary>
''' One choice on a set-meal level (OrderItem), as fmSetAuto and S1Set/S1LV use it.
''' </summary>
Public Interface ISetItem
    ReadOnly Property ItemType As String
    Property Price As Decimal
    ReadOnly Property Price2 As Decimal
    ReadOnly Property ItemCode As String
    Property Remark As String
    ReadOnly Property ItemName As String
    ReadOnly Property ItemNo As Integer
    Property Qty As Integer
    Property Color As Color
    ReadOnly Property KPType As String
    ReadOnly Property CtrlFlag As String
    ReadOnly Property Amt As Decimal
    Property ItemNote As String
    ReadOnly Property LVITem As S1LV
    Sub AddOrderTmp(ByVal psTypeNo As String, ByVal piSetQty As Integer, ByRef pGrid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
End Interface

''' <summary>
''' A level's quantity against its limit (S1LV.CheckQty): below, at, or over it.
''' </summary>
Public Enum CompareResult
    small
    equal
    big
End Enum

#Region "--- TBLINFO ---"

''' <summary>
''' Typed view of one TBLINFO row.
''' </summary>
Public Class TBLINFO
    Inherits FitsData
    Public Sub New()
        MyBase.New("TBLINFO")
    End Sub

    Public Property AreaNo() As Integer
        Set(ByVal value As Integer)
            Item("AreaNo") = value
        End Set
        Get
            Return Val(Item("AreaNo"))
        End Get
    End Property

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

    Public Property TblType() As String
        Set(ByVal value As String)
            Item("TblType") = value
        End Set
        Get
            Return Item("TblType")
        End Get
    End Property

End Class

#End Region
