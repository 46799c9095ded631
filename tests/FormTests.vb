''' <summary>
''' Drives the application's forms end to end against the sample data file and reads each resulting
''' grid by its column captions. A form may take a query handler that fills in a unit code and a
''' period. Ledger grids end in a 合计 total row. Double-clicking a row opens a detail ledger or a
''' document form, which Answer waits for by its title, inspects and closes. Balance forms are
''' driven through their TV class tree, where selecting a node fills the grid. Edits to opening
''' balances are checked both in the grid and in the saved file.
''' </summary>
Public Class FormTests

    <Fact>
    Sub ReceivableLedgerAndItsDetail()
        UseSample()
        Dim f As Form = Open(Forms.A02应收帐簿, Query("", "", "2026-12-01", "2026-12-31"))
        Dim g As DataGridView = Grid(f)
        Assert.Equal({"C001", "C002", "C004", "合计"}, Column(g, "客户编码"))
        ' The row for C001 reads 1500 opening + 1350.5 owed - 1000 received = 1850.5. The total
        ' row sums the same way: 2200 + 2150.5 - 1300 = 3050.5.
        Assert.Equal({"1500", "1350.5", "1000", "1850.5"}, {Cell(g, 0, "期初"), Cell(g, 0, "应收"), Cell(g, 0, "收款"), Cell(g, 0, "余额")})
        Assert.Equal({"2200", "2150.5", "1300", "3050.5"}, {Cell(g, 3, "期初"), Cell(g, 3, "应收"), Cell(g, 3, "收款"), Cell(g, 3, "余额")})
        Dim closing As String = Nothing
        ' The detail ledger opened from row 0 must close on the same 1850.5. DoubleClickCell stops
        ' waiting once closing is set.
        Answer("客户往来明细帐", Sub(d)
                                closing = Cell(Grid(d), Grid(d).RowCount - 1, "余额")
                                d.Close()
                            End Sub, Sub() DoubleClickCell(g, 0, Function() closing IsNot Nothing))
        Assert.Equal("1850.5", closing)
        f.Close()
    End Sub

    <Fact>
    Sub PayableLedger()
        UseSample()
        Dim f As Form = Open(Forms.A06应付帐簿, Query("V002", "", "2026-12-01", "2026-12-31"))
        Dim g As DataGridView = Grid(f)
        Assert.Equal({"V002", "合计"}, Column(g, "供应商编码"))
        ' 300 opening + 600 owed - 500 paid = 400.
        Assert.Equal({"300", "600", "500", "400"}, {Cell(g, 0, "期初"), Cell(g, 0, "应付"), Cell(g, 0, "付款"), Cell(g, 0, "余额")})
        f.Close()
    End Sub

    <Fact>
    Sub CustomerDetailLedgerAndADocument()
        UseSample()
        Dim f As Form = Open(Forms.A03客户往来明细帐, Query("C001", "", "2026-12-01", "2026-12-31"))
        Dim g As DataGridView = Grid(f)
        Assert.Equal({"期初余额", "其它应收单", "销售发票", "收款单", "合计"}, Column(g, "单据类型"))
        ' The running balance moves from 1500 to 1650 (+150), then 2850.5 (+1200.5), then 1850.5
        ' (-1000). The total row repeats the closing balance.
        Assert.Equal({"1500", "1650", "2850.5", "1850.5", "1850.5"}, Column(g, "余额"))
        ' The opening row carries 4000 owed and 2500 received, and their difference equals the
        ' 1500 opening.
        Assert.Equal({"4000", "2500"}, {Cell(g, 0, "应收"), Cell(g, 0, "收款")})
        Assert.Equal({"1350.5", "1000"}, {Cell(g, 4, "应收"), Cell(g, 4, "收款")})
        Dim shown As String = Nothing
        Answer("销售发票 XS0002", Sub(d)
                                    shown = Find(d, "txt4").Text
                                    d.Close()
                                End Sub, Sub() DoubleClickCell(g, 2, Function() shown IsNot Nothing))
        ' txt4 holds the amount, formatted with two decimals.
        Assert.Equal("1200.50", shown)
        f.Close()
    End Sub

    <Fact>
    Sub VendorDetailLedger()
        UseSample()
        Dim f As Form = Open(Forms.A07供应商往来明细帐, Query("V001", "", "2026-11-01", "2026-11-30"))
        Dim g As DataGridView = Grid(f)
        Assert.Equal({"期初余额", "采购发票", "其它应付单", "付款单", "合计"}, Column(g, "单据类型"))
        ' 2000 + 5000 = 7000, + 200 = 7200, - 4000 = 3200.
        Assert.Equal({"2000", "7000", "7200", "3200", "3200"}, Column(g, "余额"))
        f.Close()
    End Sub

    <Fact>
    Sub OpeningBalancesAreEditedAndSaved()
        Dim file As String = UseSample()
        Dim f As Form = Open(Forms.A01客户期初余额)
        Dim tv As TreeView = Find(f, "TV")
        Assert.Equal("[0102]江苏", tv.Nodes(0).Nodes(0).Nodes(1).Text)
        tv.SelectedNode = tv.Nodes(0).Nodes(0)
        Dim g As DataGridView = Grid(f)
        Assert.Equal({"C001", "C002", "合计"}, Column(g, "编码"))
        tv.SelectedNode = tv.Nodes(0).Nodes(1)
        Assert.Equal({"C003", "C004", "合计"}, Column(g, "编码"))
        ' The total row reads 200 before the edit and 250 after C004 is set to 250, which puts
        ' C003 at 0.
        Assert.Equal("200", Cell(g, 2, "期初余额"))
        Assert.Contains("信用等级", g.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
        Edit(g, 1, "250")
        Assert.Equal("250", Cell(g, 2, "期初余额"))
        ' The file already holds the new value, so the edit is saved as soon as it is made.
        Assert.Contains("<iBalance>250</iBalance>", IO.File.ReadAllText(file))
        tv.SelectedNode = tv.Nodes(0)
        Assert.Equal("C001", Cell(g, 0, "编码"))
        ' The edit to C001, which has documents, is refused, and so is the edit to the total row.
        Assert.False(Edit(g, 0, "1"))
        Assert.False(Edit(g, g.RowCount - 1, "1"))
        f.Close()
    End Sub

    <Fact>
    Sub SupplierOpeningBalances()
        UseSample()
        Dim f As Form = Open(Forms.A05供应商期初余额)
        Dim tv As TreeView = Find(f, "TV")
        tv.SelectedNode = tv.Nodes(0)
        Assert.Equal({"V001", "V002", "合计"}, Column(Grid(f), "编码"))
        Assert.Equal("2300", Cell(Grid(f), 2, "期初余额"))
        f.Close()
    End Sub

    <Fact>
    Sub CustomerClosingBalances()
        UseSample()
        Dim f As Form = Open(Forms.A04客户余额)
        Dim tv As TreeView = Find(f, "TV")
        tv.SelectedNode = tv.Nodes(0)
        Dim g As DataGridView = Grid(f)
        ' C001's 1850.5 and the 3050.5 total match the receivable ledger.
        Assert.Equal({"1850.5", "1000", "0", "200", "3050.5"}, Column(g, "期末余额"))
        Assert.False(Edit(g, 3, "1"))
        f.Close()
    End Sub

    <Fact>
    Sub SupplierClosingBalances()
        UseSample()
        Dim f As Form = Open(Forms.A08供应商余额)
        Dim tv As TreeView = Find(f, "TV")
        tv.SelectedNode = tv.Nodes(0).Nodes(0)
        Assert.Equal({"3200", "3200"}, Column(Grid(f), "期末余额"))
        f.Close()
    End Sub

    <Fact>
    Sub TheQueryDialogRequiresAPeriodAndTheDetailsCode()
        UseSample()
        Dim msgs As New List(Of Boolean)
        ' Builds a query handler that submits the given start date. It records whether the query
        ' dialog was still visible when the 提示 message appeared, then closes both.
        Dim withMessage As Func(Of String, Action(Of Form)) = _
            Function(date1) Sub(q)
                                Answer("提示", Sub(m)
                                                 msgs.Add(q.Visible)
                                                 m.Close()
                                             End Sub, Sub() Query("", "", date1, "2026-12-31")(q))
                                q.Close()
                            End Sub
        Dim f As Form = Open(Forms.A02应收帐簿, withMessage(""))
        f.Close()
        f = Open(Forms.A03客户往来明细帐, withMessage("2026-12-01"))
        ' Both queries show a message while the dialog stays open: one for the empty start date,
        ' and one for the detail ledger's empty unit code. The detail ledger then shows no rows.
        Assert.Equal({True, True}, msgs)
        Assert.Equal(0, Grid(f).RowCount)
        f.Close()
    End Sub

End Class
