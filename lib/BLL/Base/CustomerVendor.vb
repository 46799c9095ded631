Imports DAL
Imports Model.Base.CustomerVendor
Imports Model.Constant

Namespace BLL.Base

    ''' <summary>
    ''' Customers and suppliers and their balances. Receivable YS: the trade documents that
    ''' Variable.YSOption.YSSourceOrder picks plus other receivables; received SK: receipts.
    ''' Payable YF and paid FK likewise for suppliers.
    ''' </summary>
    Public Class CustomerVendor

        Public Function getCustomers() As InfoCollection
            Return getInfos(False)
        End Function

        Public Function getVendors() As InfoCollection
            Return getInfos(True)
        End Function

        ''' <summary>
        ''' All units of one kind in code order, each with its class name.
        ''' </summary>
        Private Function getInfos(ByVal bType As Boolean) As InfoCollection
            Dim classes As Model.Base.GradeBase.InfoCollection = New GradeBase().getInfoCollection( _
                IIf(bType, GradeBaseType.A03_供应商分类, GradeBaseType.A02_客户分类))
            Dim coll As New InfoCollection
            For Each r As DataRow In DataFile.Table("CustomerVendor").Select("", "cDWCode")
                If r("bType") <> bType Then Continue For
                Dim info As New Info With {.A01_Id = r("iId"), .A02_bType = bType, .A03_cDWCode = r("cDWCode"), _
                    .A04_cDWName = r("cDWName"), .A05_cDWAbbName = r("cDWAbbName"), .A06_cDWCCode = r("cDWCCode"), _
                    .A18_iBalance = r("iBalance"), .A19_cDef1_DW = r("cDef1"), .A20_cDef2_DW = r("cDef2"), .A21_cDef3_DW = r("cDef3")}
                Dim cls As Model.Base.GradeBase.Info = classes.Find(Function(c) c.A01_cCode = info.A06_cDWCCode)
                If cls IsNot Nothing Then info.A07_cDWCName = cls.A02_cName
                coll.Add(info)
            Next
            Return coll
        End Function

        ''' <summary>
        ''' One unit, or Nothing.
        ''' </summary>
        Friend Function getInfo(ByVal bType As Boolean, ByVal cDWCode As String) As Info
            Return getInfos(bType).Find(Function(i) i.A03_cDWCode = cDWCode)
        End Function

        Private Function getRow(ByVal bType As Boolean, ByVal cDWCode As String) As DataRow
            For Each r As DataRow In DataFile.Table("CustomerVendor").Rows
                If r("bType") = bType And r("cDWCode") = cDWCode Then Return r
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The stored opening balance.
        ''' </summary>
        Public Function BeginBalance(ByVal bType As Boolean, ByVal cDWCode As String) As Double
            Dim r As DataRow = getRow(bType, cDWCode)
            Return If(r Is Nothing, 0, r("iBalance"))
        End Function

        ''' <summary>
        ''' Opening balance plus receivable less received (supplier: payable less paid), over every
        ''' document.
        ''' </summary>
        Public Function Balance(ByVal bType As Boolean, ByVal cDWCode As String) As Double
            Return Balance(bType, cDWCode, Date.MaxValue)
        End Function

        ''' <summary>
        ''' The same over the documents dated before dDate.
        ''' </summary>
        Public Function Balance(ByVal bType As Boolean, ByVal cDWCode As String, ByVal dDate As Date) As Double
            If bType Then Return BeginBalance(bType, cDWCode) + YF(cDWCode, dDate) - FK(cDWCode, dDate)
            Return BeginBalance(bType, cDWCode) + YS(cDWCode, dDate) - SK(cDWCode, dDate)
        End Function

        ''' <summary>
        ''' An opening balance may change only while the unit has no document.
        ''' </summary>
        Public Function CanChangeBalance(ByVal bType As Boolean, ByVal cDWCode As String) As Boolean
            For Each name As String In {"CommonOrder", "CaiWuOrder"}
                For Each r As DataRow In DataFile.Table(name).Rows
                    If r("cDWCode") = cDWCode And VouchType.isVendorOrder(r("cVouchType")) = bType Then Return False
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' Saves the unit to the data file.
        ''' </summary>
        Public Sub UpdateInfo(ByVal info As Info)
            Dim r As DataRow = getRow(info.A02_bType, info.A03_cDWCode)
            r("cDWName") = info.A04_cDWName
            r("cDWAbbName") = info.A05_cDWAbbName
            r("cDWCCode") = info.A06_cDWCCode
            r("iBalance") = info.A18_iBalance
            r("cDef1") = info.A19_cDef1_DW
            r("cDef2") = info.A20_cDef2_DW
            r("cDef3") = info.A21_cDef3_DW
            DataFile.Save()
        End Sub

        ''' <summary>
        ''' Receivable dated dDate1 to dDate2, both inclusive.
        ''' </summary>
        Public Function YS(ByVal cDWCode As String, ByVal dDate1 As Date, ByVal dDate2 As Date) As Double
            Return Sum("CommonOrder", Variable.YSOption.YSSourceOrder, Nothing, cDWCode, dDate1, dDate2) + _
                Sum("CaiWuOrder", "", VouchType.A17_其它应收单, cDWCode, dDate1, dDate2)
        End Function

        ''' <summary>
        ''' Receivable dated before dDate.
        ''' </summary>
        Public Function YS(ByVal cDWCode As String, ByVal dDate As Date) As Double
            Return YS(cDWCode, Date.MinValue, dDate.AddTicks(-1))
        End Function

        Public Function SK(ByVal cDWCode As String, ByVal dDate1 As Date, ByVal dDate2 As Date) As Double
            Return Sum("CaiWuOrder", "", VouchType.A19_收款单, cDWCode, dDate1, dDate2)
        End Function

        Public Function SK(ByVal cDWCode As String, ByVal dDate As Date) As Double
            Return SK(cDWCode, Date.MinValue, dDate.AddTicks(-1))
        End Function

        Public Function YF(ByVal cDWCode As String, ByVal dDate1 As Date, ByVal dDate2 As Date) As Double
            Return Sum("CommonOrder", Variable.YFOption.YFSourceOrder, Nothing, cDWCode, dDate1, dDate2) + _
                Sum("CaiWuOrder", "", VouchType.A18_其它应付单, cDWCode, dDate1, dDate2)
        End Function

        Public Function YF(ByVal cDWCode As String, ByVal dDate As Date) As Double
            Return YF(cDWCode, Date.MinValue, dDate.AddTicks(-1))
        End Function

        Public Function FK(ByVal cDWCode As String, ByVal dDate1 As Date, ByVal dDate2 As Date) As Double
            Return Sum("CaiWuOrder", "", VouchType.A20_付款单, cDWCode, dDate1, dDate2)
        End Function

        Public Function FK(ByVal cDWCode As String, ByVal dDate As Date) As Double
            Return FK(cDWCode, Date.MinValue, dDate.AddTicks(-1))
        End Function

        ''' <summary>
        ''' The amounts of the unit's documents in one table (those OrderRows.getRows picks) dated
        ''' dDate1 to dDate2, both inclusive.
        ''' </summary>
        Private Function Sum(ByVal table As String, ByVal cSql As String, ByVal cVouchType As String, ByVal cDWCode As String, _
                             ByVal dDate1 As Date, ByVal dDate2 As Date) As Double
            Dim d As Double
            For Each r As DataRow In Order.OrderRows.getRows(table, cSql, cDWCode, cVouchType)
                If r("dDate") >= dDate1 And r("dDate") <= dDate2 Then d += r("iMoney")
            Next
            Return d
        End Function

    End Class

End Namespace
