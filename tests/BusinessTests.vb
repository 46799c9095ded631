Imports Model.Constant

Public Class BusinessTests
    ''' <summary>
    ''' One instance serves every test. Each test calls NewFile first, so it starts from an empty
    ''' data file of its own.
    ''' </summary>
    Private ReadOnly bll As New BLL.Base.CustomerVendor

    <Fact>
    Sub PeriodSumsIncludeBothEndsAndBeforeMeansBeforeTheStart()
        NewFile()
        Unit(False, "C1", "", 0)
        Doc(VouchType.A05_销售发票, "C1", "2026-10-31", 1)
        Doc(VouchType.A05_销售发票, "C1", "2026-11-01", 10)
        Doc(VouchType.A17_其它应收单, "C1", "2026-11-30", 100)
        Doc(VouchType.A05_销售发票, "C1", "2026-12-01", 1000)
        Doc(VouchType.A19_收款单, "C1", "2026-10-31", 2)
        Doc(VouchType.A19_收款单, "C1", "2026-11-30", 20)
        ' Period sums include both end dates: 10 on 11-01 plus 100 on 11-30 gives 110. The 1 dated
        ' 10-31 and the 1000 dated 12-01 fall outside. Given only a start date, YS sums what lies
        ' before it, here 1.
        Assert.Equal(110, bll.YS("C1", #11/1/2026#, #11/30/2026#))
        Assert.Equal(1, bll.YS("C1", #11/1/2026#))
        ' Receipts follow the same rule: 20 falls inside the period and 2 falls before it.
        Assert.Equal(20, bll.SK("C1", #11/1/2026#, #11/30/2026#))
        Assert.Equal(2, bll.SK("C1", #11/1/2026#))
    End Sub

    <Fact>
    Sub TheOptionChoosesTheSourceDocumentType()
        NewFile()
        Unit(False, "C1", "", 0)
        Unit(True, "V1", "", 0)
        Doc(VouchType.A05_销售发票, "C1", "2026-11-01", 10)
        Doc(VouchType.A04_发货单, "C1", "2026-11-01", 30)
        Doc(VouchType.A02_采购发票, "V1", "2026-11-01", 5)
        Doc(VouchType.A06_采购入库单, "V1", "2026-11-01", 7)
        ' With no option set, sales invoices (10) and purchase invoices (5) are the sources. The
        ' delivery note and purchase receipt count only once the options name their type codes.
        Assert.Equal(10, bll.YS("C1", #11/1/2026#, #11/30/2026#))
        Assert.Equal(5, bll.YF("V1", #11/1/2026#, #11/30/2026#))
        SetOption("YSSourceOrder", VouchType.A04_发货单)
        SetOption("YFSourceOrder", VouchType.A06_采购入库单)
        Assert.Equal(30, bll.YS("C1", #11/1/2026#, #11/30/2026#))
        Assert.Equal(7, bll.YF("V1", #11/1/2026#, #11/30/2026#))
    End Sub

    <Fact>
    Sub BalanceIsOpeningPlusOwedLessPaid()
        NewFile()
        ' The code X1 exists both as a customer and as a supplier, each with its own opening
        ' balance.
        Unit(False, "X1", "", 1000)
        Unit(True, "X1", "", 300)
        Doc(VouchType.A05_销售发票, "X1", "2026-11-01", 500)
        Doc(VouchType.A19_收款单, "X1", "2026-11-02", 200)
        Doc(VouchType.A05_销售发票, "X1", "2026-12-01", 50)
        Doc(VouchType.A02_采购发票, "X1", "2026-11-01", 40)
        Doc(VouchType.A18_其它应付单, "X1", "2026-11-01", 4)
        Doc(VouchType.A20_付款单, "X1", "2026-11-03", 100)
        Assert.Equal(1000, bll.BeginBalance(False, "X1"))
        ' Customer: 1000 + 500 - 200 = 1300 up to 12-01, because the 50 invoice dated 12-01 is
        ' left out there but counted when no date is given (1350). Supplier: 300 + 40 + 4 - 100 =
        ' 244.
        Assert.Equal(1300, bll.Balance(False, "X1", #12/1/2026#))
        Assert.Equal(1350, bll.Balance(False, "X1"))
        Assert.Equal(244, bll.Balance(True, "X1"))
    End Sub

    <Fact>
    Sub OpeningBalanceChangesOnlyWithoutDocuments()
        NewFile()
        Unit(False, "C1", "", 0)
        Unit(True, "C1", "", 0)
        Doc(VouchType.A20_付款单, "C1", "2026-11-01", 1)
        ' Only documents of the unit's own side count, so a payment against supplier C1 leaves
        ' customer C1 changeable. A delivery note then locks it.
        Assert.True(bll.CanChangeBalance(False, "C1"))
        Assert.False(bll.CanChangeBalance(True, "C1"))
        Doc(VouchType.A04_发货单, "C1", "2026-11-01", 1)
        Assert.False(bll.CanChangeBalance(False, "C1"))
    End Sub

    <Fact>
    Sub UpdateInfoSurvivesAReload()
        NewFile()
        Unit(False, "C1", "", 0)
        Dim info As Model.Base.CustomerVendor.Info = bll.getCustomers()(0)
        info.A18_iBalance = 123.45
        bll.UpdateInfo(info)
        ' Setting FileName again is this test's reload, so the check reads what UpdateInfo saved
        ' rather than the row already in memory.
        DAL.DataFile.FileName = DAL.DataFile.FileName
        Assert.Equal(123.45, bll.getCustomers()(0).A18_iBalance)
    End Sub

    <Fact>
    Sub UnitsComeInCodeOrderWithTheirClassName()
        NewFile()
        ' Class code 01 exists in both trees. The customer's class name must come from the
        ' customer tree, giving 华东 rather than 原料.
        DAL.DataFile.Table("GradeBase").Rows.Add(CInt(GradeBaseType.A02_客户分类), "01", "华东")
        DAL.DataFile.Table("GradeBase").Rows.Add(CInt(GradeBaseType.A03_供应商分类), "01", "原料")
        Unit(False, "C2", "01", 0)
        Unit(True, "V1", "01", 0)
        Unit(False, "C1", "01", 0)
        Dim coll As Model.Base.CustomerVendor.InfoCollection = bll.getCustomers()
        ' Customers come sorted by code, and the supplier V1 is left out.
        Assert.Equal({"C1", "C2"}, coll.Select(Function(i) i.A03_cDWCode))
        Assert.Equal("华东", coll(0).A07_cDWCName)
    End Sub

    <Fact>
    Sub ACodeRangeWithOneEmptyBound()
        NewFile()
        For Each c As String In {"C1", "C2", "C3"}
            Unit(False, c, "", 0)
        Next
        Dim coll As Model.Base.CustomerVendor.InfoCollection = bll.getCustomers()
        Dim q As New Common.Queryer()
        q.Append("A03_cDWCode", ">=", "C2", True)
        ' The empty upper bound leaves the range open above, so C2 and C3 pass and C1 is dropped.
        q.Append("A03_cDWCode", "<=", "", True)
        Common.ListHelper.Filter(coll, q.Filter)
        Assert.Equal({"C2", "C3"}, coll.Select(Function(i) i.A03_cDWCode))
    End Sub

End Class
