Imports Model.Order.CaiWuOrder

Namespace BLL.Order

    ''' <summary>
    ''' Finance documents.
    ''' </summary>
    Public Class CaiWuOrder

        ''' <summary>
        ''' The customer's documents of one type, in date order.
        ''' </summary>
        Public Function getOrderInfoCollection_byCus(ByVal cVouchType As String, ByVal cCusCode As String) As OrderInfoCollection
            ' The rows come from OrderRows.getRows with an empty filter, so every row with this
            ' code and type is taken, sorted by dDate; a cVouchType of Nothing takes every type.
            Dim coll As OrderInfoCollection = getInfos(cVouchType, cCusCode)
            ' The code is looked up as a customer (bType False); when no customer has it, cus is
            ' Nothing and each document gets only the code.
            Dim cus As Model.Base.CustomerVendor.Info = New Base.CustomerVendor().getInfo(False, cCusCode)
            For Each info As OrderInfo In coll
                info.A09_cCusCode = cCusCode
                ' On a single-line If, both statements after Then depend on the condition, so name
                ' and abbreviation are set together or not at all.
                If cus IsNot Nothing Then info.A10_cCusName = cus.A04_cDWName : info.A11_cCusAbbName = cus.A05_cDWAbbName
            Next
            Return coll
        End Function

        Public Function getOrderInfoCollection_byVen(ByVal cVouchType As String, ByVal cVenCode As String) As OrderInfoCollection
            Dim coll As OrderInfoCollection = getInfos(cVouchType, cVenCode)
            ' The same lookup as a supplier (bType True), so a customer with the same code is not
            ' matched.
            Dim ven As Model.Base.CustomerVendor.Info = New Base.CustomerVendor().getInfo(True, cVenCode)
            For Each info As OrderInfo In coll
                info.A17_cVenCode = cVenCode
                If ven IsNot Nothing Then info.A18_cVenName = ven.A04_cDWName : info.A19_cVenAbbName = ven.A05_cDWAbbName
            Next
            Return coll
        End Function

        ''' <summary>
        ''' Copies the fields that both lookups share; the unit's code and names are left for the
        ''' caller to fill.
        ''' </summary>
        Private Function getInfos(ByVal cVouchType As String, ByVal cDWCode As String) As OrderInfoCollection
            Dim coll As New OrderInfoCollection
            For Each r As DataRow In OrderRows.getRows("CaiWuOrder", "", cDWCode, cVouchType)
                coll.Add(New OrderInfo With {.A01_cCode = r("cCode"), .A02_cVouchType = r("cVouchType"), _
                    .A04_dDate = r("dDate"), .A31_iMoney = r("iMoney"), .A32_cMemo = r("cMemo"), _
                    .A33_cMaker = r("cMaker"), .A34_cChecker = r("cChecker")})
            Next
            Return coll
        End Function

    End Class

End Namespace
