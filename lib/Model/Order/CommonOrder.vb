Namespace Model.Order.CommonOrder

    ''' <summary>
    ''' A trade document: sales invoice, delivery note, purchase invoice or purchase receipt.
    ''' </summary>
    Public Class OrderInfo
        ''' <summary>
        ''' A02_cCode is unique only together with A03_cVouchType. The same code may occur again
        ''' under another document type.
        ''' </summary>
        Public Property A02_cCode As String = ""
        Public Property A03_cVouchType As String = ""
        Public Property A08_dDate As Date
        Public Property A13_cCusCode As String = ""
        Public Property A14_cCusName As String = ""
        Public Property A15_cCusAbbName As String = ""
        Public Property A21_cVenCode As String = ""
        Public Property A22_cVenName As String = ""
        Public Property A23_cVenAbbName As String = ""
        Public Property A41_cMemo As String = ""
        Public Property A42_cMaker As String = ""
        Public Property A43_cChecker As String = ""
        Public Property A58_iMoney As Double

        ''' <summary>
        ''' This class is empty too, so the column-renaming helpers find no pairs in PN and leave
        ''' names unchanged.
        ''' </summary>
        Public Class PropertyName
        End Class
        Public Shared ReadOnly PN As New PropertyName
    End Class

    Public Class OrderInfoCollection
        Inherits List(Of OrderInfo)
    End Class

End Namespace
