Namespace Model.Constant

    ''' <summary>
    ''' The kinds of class trees; the number is what the data file stores.
    ''' </summary>
    Public Enum GradeBaseType
        A02_客户分类 = 2
        A03_供应商分类 = 3
    End Enum

    ''' <summary>
    ''' Document type codes, as the data file stores them in cVouchType.
    ''' </summary>
    Public Class VouchType
        Public Const A02_采购发票 As String = "02"
        Public Const A04_发货单 As String = "04"
        Public Const A05_销售发票 As String = "05"
        Public Const A06_采购入库单 As String = "06"
        Public Const A17_其它应收单 As String = "17"
        Public Const A18_其它应付单 As String = "18"
        Public Const A19_收款单 As String = "19"
        Public Const A20_付款单 As String = "20"

        Public Shared Function getOrderName(ByVal cVouchType As String) As String
            Select Case cVouchType
                Case A02_采购发票 : Return "采购发票"
                Case A04_发货单 : Return "发货单"
                Case A05_销售发票 : Return "销售发票"
                Case A06_采购入库单 : Return "采购入库单"
                Case A17_其它应收单 : Return "其它应收单"
                Case A18_其它应付单 : Return "其它应付单"
                Case A19_收款单 : Return "收款单"
                Case A20_付款单 : Return "付款单"
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' True for the supplier side's documents, False for the customer side's.
        ''' </summary>
        Public Shared Function isVendorOrder(ByVal cVouchType As String) As Boolean
            Return cVouchType = A02_采购发票 Or cVouchType = A06_采购入库单 Or _
                cVouchType = A18_其它应付单 Or cVouchType = A20_付款单
        End Function
    End Class

End Namespace
