Imports System.Drawing.Printing

''' <summary>
''' The forms' toolbars, the print preview, the export, the code lookup and the document view.
''' </summary>
Public Class ToolbarTests

    ''' <summary>
    ''' The pages the preview dialog's document prints.
    ''' </summary>
    Private Shared Function Pages(ByVal preview As Form) As Integer
        ' Swapping in a PreviewPrintController makes Print render each page in memory instead of
        ' sending it to a printer, so the length of GetPreviewPageInfo is the number of pages the
        ' document produced.
        Dim doc As PrintDocument = CType(preview, PrintPreviewDialog).Document
        Dim controller As New PreviewPrintController
        doc.PrintController = controller
        doc.Print()
        Return controller.GetPreviewPageInfo().Length
    End Function

    <Fact>
    Sub PrintPreviewRunsOverAsManyPagesAsTheRowsNeed()
        ' Builds a one-column table of 200 rows so that the printout has to spill over several
        ' pages.
        Dim dt As New DataTable
        dt.Columns.Add("编码")
        For i As Integer = 1 To 200
            dt.Rows.Add(i)
        Next
        Dim counts As New List(Of Integer)
        ' Counts the preview's pages, then closes the preview so that the next Begin can open a
        ' fresh one; Answer recognises the preview by its type name, PrintPreviewDialog.
        Dim count As Action(Of Form) = Sub(p)
                                           counts.Add(Pages(p))
                                           p.Close()
                                       End Sub
        Answer("PrintPreviewDialog", count, Sub() Print.Preview.Begin("r", Nothing, dt))
        ' Reuses the same table with a single row, so the only difference between the two runs is
        ' the row count.
        dt.Rows.Clear()
        dt.Rows.Add(1)
        Answer("PrintPreviewDialog", count, Sub() Print.Preview.Begin("r", Nothing, dt))
        ' Only a lower bound is checked for 200 rows, because the exact page count depends on page
        ' size and row height; the count is passed as the failure message.
        Assert.True(counts(0) >= 4, counts(0).ToString)
        Assert.Equal(1, counts(1))
    End Sub

    <Fact>
    Sub PrintPreviewOfAForm()
        UseSample()
        ' Open answers the form's query dialog with an empty code range and December 2026, so the
        ' grid is filled before the toolbar is clicked.
        Dim f As Form = Open(Forms.A02应收帐簿, Query("", "", "2026-12-01", "2026-12-31"))
        Dim name As String = Nothing
        Answer("PrintPreviewDialog", Sub(p)
                                    name = CType(p, PrintPreviewDialog).Document.DocumentName
                                    p.Close()
                                End Sub, Sub() Click(f, "T01_PrintPreview"))
        Assert.Equal("CusVenReport.frmSum_False", name)
        f.Close()
    End Sub

    <Fact>
    Sub ExportWritesTheGridAsCsv()
        UseSample()
        ' A GUID name keeps each run's export from colliding with an earlier file in the temp
        ' folder.
        Dim csv As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".csv")
        Dim f As Form = Open(Forms.A01客户期初余额)
        Dim tv As TreeView = Find(f, "TV")
        tv.SelectedNode = tv.Nodes(0).Nodes(1)
        Answer("Save As", Sub(d)
                              ' Types the target path into the Save As dialog's editable file-name
                              ' box and presses Save, the same way a user would.
                              d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = csv
                              d.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                          End Sub, Sub() Click(f, "T02_Export"))
        Dim lines As String() = IO.File.ReadAllLines(csv)
        ' The first three bytes must equal the UTF-8 preamble, so the file is written with a
        ' byte-order mark.
        Assert.Equal(Text.Encoding.UTF8.GetPreamble(), IO.File.ReadAllBytes(csv).Take(3).ToArray)
        Assert.Equal("ID,类型,编码,名称,简称,分类编码,分类名称,期初余额,信用等级,客户自定义项2,客户自定义项3", lines(0))
        Assert.Equal("0,False,合计,,,,,200,,,", lines(3))
        f.Close()
    End Sub

    <Fact>
    Sub ColumnSettingsAndSavedLayoutComeBack()
        UseSample()
        Dim f As Form = Open(Forms.A02应收帐簿, Query("", "", "2026-12-01", "2026-12-31"))
        Answer("设置表格", Sub(d)
                           ' Unchecking the first entry in the column list is what hides 客户编码, as
                           ' the next assertion checks.
                           d.Controls.OfType(Of CheckedListBox).First.SetItemChecked(0, False)
                           CType(Find(d, "btnOK"), Button).PerformClick()
                       End Sub, Sub() Click(f, "TDefine1"))
        Assert.False(Grid(f).Columns("客户编码").Visible)
        ' The width is set directly on the grid, and TDefine2 then saves the layout.
        Grid(f).Columns("余额").Width = 123
        Click(f, "TDefine2")
        f.Close()
        DAL.DataFile.FileName = DAL.DataFile.FileName
        ' Reopened without a query, so Open simply closes the query dialog; the hidden column and
        ' the 123 width must come back from the saved settings.
        f = Open(Forms.A02应收帐簿)
        Assert.False(Grid(f).Columns("客户编码").Visible)
        Assert.Equal(123, Grid(f).Columns("余额").Width)
        f.Close()
    End Sub

    <Fact>
    Sub RefreshExitAndNoData()
        UseSample()
        Dim f As Form = Open(Forms.A03客户往来明细帐)
        Dim msg As Boolean
        ' With no query run, exporting raises a 提示 message; the flag records that it appeared.
        Answer("提示", Sub(m)
                         msg = True
                         m.Close()
                     End Sub, Sub() Click(f, "T02_Export"))
        Assert.True(msg)
        f.Close()
        f = Open(Forms.A02应收帐簿, Query("C003", "C003", "2026-12-01", "2026-12-31"))
        Assert.Equal(0, Grid(f).RowCount)
        ' A 收款单 of 10 for C003, dated inside the queried range, must appear after Refresh as a
        ' balance of -10.
        Data.Doc(Model.Constant.VouchType.A19_收款单, "C003", "2026-12-05", 10)
        Click(f, "T20_Refresh")
        Assert.Equal("-10", Cell(Grid(f), 0, "余额"))
        Click(f, "T21_Exit")
        ' Exit leaves the form hidden.
        Assert.False(f.Visible)
    End Sub

    <Fact>
    Sub FilterAsksAgainAndTheLookupFillsTheCode()
        UseSample()
        Dim f As Form = Open(Forms.A03客户往来明细帐, Query("C001", "", "2026-12-01", "2026-12-31"))
        ' Nested Answers: inside the filter's query dialog, clearing the code and double-clicking
        ' near the right edge of the box opens 选择客户; DoubleClick keeps pumping messages until the
        ' box is filled or ten seconds pass.
        Answer("查询", Sub(q)
                         Dim box As System.Windows.Forms.Control = Find(q, "txtDWCode1")
                         box.Text = ""
                         Answer("选择客户", Sub(c)
                                              Dim g As DataGridView = Grid(c)
                                              g.CurrentCell = g.Rows(1).Cells(0)
                                              CType(Find(c, "btnOK"), Button).PerformClick()
                                          End Sub, Sub() DoubleClick(box, New Drawing.Point(box.Width - 10, box.Height \ 2), Function() box.Text <> ""))
                         CType(Find(q, "btnOK"), Button).PerformClick()
                     End Sub, Sub() Click(f, "T13_Filter"))
        Assert.Equal("C002", Cell(Grid(f), 1, "客户编码"))
        f.Close()
    End Sub

    <Fact>
    Sub TheDocumentViewShowsTradeAndFinanceDocuments()
        UseSample()
        ' "02" and "19" select the trade and finance document views; the text boxes txt0 to txt7
        ' are read in index order.
        Dim trade As Form = OrderView.Orders.Create.CreateOrderForm("02", "CG0001")
        Assert.Equal({"采购发票", "CG0001", "2026-11-08", "V001 宝山钢材厂", "5000.00", "采购钢材", "赵六", "李四"}, _
                     Enumerable.Range(0, 8).Select(Function(i) Find(trade, "txt" & i).Text))
        Dim finance As Form = OrderView.Orders.Create.CreateOrderForm("19", "SK0001")
        ' Only txt0, txt3 and txt4 are checked on the finance view.
        Assert.Equal({"收款单", "C001 上海百货有限公司", "2500.00"}, {Find(finance, "txt0").Text, Find(finance, "txt3").Text, Find(finance, "txt4").Text})
    End Sub

End Class
