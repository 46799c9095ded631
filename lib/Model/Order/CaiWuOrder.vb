Namespace Model.Order.CaiWuOrder

    ''' <summary>
    ''' A finance document: other receivable, other payable, receipt or payment.
    ''' </summary>
    Public Class OrderInfo
        ''' <summary>
        ''' A01_cCode paired with A02_cVouchType picks out one document, since the order form
        ''' matches rows on both. Going by the test helper, this model holds the type codes from 17
        ''' upward.
        ''' </summary>
        Public Property A01_cCode As String = ""
        Public Property A02_cVouchType As String = ""
        Public Property A04_dDate As Date
        Public Property A09_cCusCode As String = ""
        Public Property A10_cCusName As String = ""
        Public Property A11_cCusAbbName As String = ""
        Public Property A17_cVenCode As String = ""
        Public Property A18_cVenName As String = ""
        Public Property A19_cVenAbbName As String = ""
        Public Property A31_iMoney As Double
        Public Property A32_cMemo As String = ""
        Public Property A33_cMaker As String = ""
        Public Property A34_cChecker As String = ""

        ''' <summary>
        ''' PropertyName declares no fields, so PropertyName.Pairs yields nothing for PN, and
        ''' renaming columns by it changes no column.
        ''' </summary>
        Public Class PropertyName
        End Class
        Public Shared ReadOnly PN As New PropertyName
    End Class

    Public Class OrderInfoCollection
        Inherits List(Of OrderInfo)

        ''' <summary>
        ''' Appends the other collection's documents.
        ''' </summary>
        Public Sub Merge(ByVal coll As OrderInfoCollection)
            ' Merge appends the other collection's items after this one's without checking for
            ' duplicates, so a document in both collections appears twice.
            AddRange(coll)
        End Sub
    End Class

End Namespace
