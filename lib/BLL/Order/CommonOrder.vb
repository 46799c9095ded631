Imports Model.Order.CommonOrder

Namespace BLL.Order

    ''' <summary>
    ''' Trade documents.
    ''' </summary>
    Public Class CommonOrder

        ''' <summary>
        ''' The customer's documents that the Select filter cSql picks, in date order.
        ''' </summary>
        Public Function getOrderInfoCollection_byCus(ByVal cSql As String, ByVal cCusCode As String) As OrderInfoCollection
            ' cSql goes to DataTable.Select as a filter expression, where an empty string keeps
            ' every row; no voucher type is passed, so the filter alone picks the kinds of
            ' document.
            Dim coll As OrderInfoCollection = getInfos(cSql, cCusCode)
            ' The code is looked up as a customer; when none matches, only the code is set on each
            ' document.
            Dim cus As Model.Base.CustomerVendor.Info = New Base.CustomerVendor().getInfo(False, cCusCode)
            For Each info As OrderInfo In coll
                info.A13_cCusCode = cCusCode
                ' Both assignments belong to the single-line If, so the names are set only when
                ' the customer was found.
                If cus IsNot Nothing Then info.A14_cCusName = cus.A04_cDWName : info.A15_cCusAbbName = cus.A05_cDWAbbName
            Next
            Return coll
        End Function

        Public Function getOrderInfoCollection_byVen(ByVal cSql As String, ByVal cVenCode As String) As OrderInfoCollection
            Dim coll As OrderInfoCollection = getInfos(cSql, cVenCode)
            ' The lookup is made as a supplier, so a customer sharing the code is ignored.
            Dim ven As Model.Base.CustomerVendor.Info = New Base.CustomerVendor().getInfo(True, cVenCode)
            For Each info As OrderInfo In coll
                info.A21_cVenCode = cVenCode
                If ven IsNot Nothing Then info.A22_cVenName = ven.A04_cDWName : info.A23_cVenAbbName = ven.A05_cDWAbbName
            Next
            Return coll
        End Function

        Private Function getInfos(ByVal cSql As String, ByVal cDWCode As String) As OrderInfoCollection
            Dim coll As New OrderInfoCollection
            For Each r As DataRow In OrderRows.getRows("CommonOrder", cSql, cDWCode)
                ' The values go into this model's own slots (A02, A03, A08, A41 to A43, A58),
                ' which differ from those of the finance document model.
                coll.Add(New OrderInfo With {.A02_cCode = r("cCode"), .A03_cVouchType = r("cVouchType"), _
                    .A08_dDate = r("dDate"), .A41_cMemo = r("cMemo"), .A42_cMaker = r("cMaker"), _
                    .A43_cChecker = r("cChecker"), .A58_iMoney = r("iMoney")})
            Next
            Return coll
        End Function

    End Class

End Namespace
