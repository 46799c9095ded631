Public Class FormTests

    <Fact>
    Sub ReceivableLedger()
        UseSample()
        Dim f As Form = Open(Forms.A02应收帐簿, Query("", "", "2026-12-01", "2026-12-31"))
        Dim g As DataGridView = Grid(f)
        Assert.Equal("C001", Cell(g, 0, "客户编码"))
        Assert.Equal("1500", Cell(g, 0, "期初"))
        Assert.Equal("1350.5", Cell(g, 0, "应收"))
        Assert.Equal("1000", Cell(g, 0, "收款"))
        Assert.Equal("1850.5", Cell(g, 0, "余额"))
        f.Close()
    End Sub

End Class
