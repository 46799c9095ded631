Imports Model.Constant

Namespace OrderView.Orders

    Public Class Create

        ''' <summary>
        ''' A read-only form showing one document from the data file.
        ''' </summary>
        Public Shared Function CreateOrderForm(ByVal cVouchType As String, ByVal cCode As String) As Form
            Dim row As DataRow = Nothing
            ' Both tables are scanned in full and each match overwrites the last. If a type and
            ' code pair occurred more than once, the last row read wins, and CaiWuOrder is read
            ' after CommonOrder.
            For Each table As String In {"CommonOrder", "CaiWuOrder"}
                For Each r As DataRow In DAL.DataFile.Table(table).Rows
                    If r("cVouchType") = cVouchType And r("cCode") = cCode Then row = r
                Next
            Next
            ' Without a matching row no form is built, and the caller gets an ArgumentException.
            If row Is Nothing Then Throw New ArgumentException("没有找到单据 " & cCode)
            Dim bType As Boolean = VouchType.isVendorOrder(cVouchType)
            ' bType selects both the supplier or customer lookup and the label. When no unit is
            ' found, the field shows the code followed by a space.
            Dim unit As Model.Base.CustomerVendor.Info = New BLL.Base.CustomerVendor().getInfo(bType, row("cDWCode"))
            Dim frm As New Form With {.Text = VouchType.getOrderName(cVouchType) & " " & cCode, _
                .ClientSize = New Size(360, 250), .StartPosition = FormStartPosition.CenterParent}
            Dim panel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
            ' Each pair is a caption and a value. Dates print as yyyy-MM-dd and amounts with two
            ' decimals, so 1200.5 shows as 1200.50.
            Dim fields As String(,) = { _
                {"单据类型", VouchType.getOrderName(cVouchType)}, {"单据号", cCode}, _
                {"单据日期", CDate(row("dDate")).ToString("yyyy-MM-dd")}, _
                {IIf(bType, "供应商", "客户"), row("cDWCode") & " " & If(unit Is Nothing, "", unit.A04_cDWName)}, _
                {"金额", CDbl(row("iMoney")).ToString("0.00")}, {"摘要", row("cMemo")}, _
                {"制单人", row("cMaker")}, {"审核人", row("cChecker")}}
            For i As Integer = 0 To fields.GetLength(0) - 1
                panel.Controls.Add(New Label With {.Text = fields(i, 0), .AutoSize = True, .Anchor = AnchorStyles.Left})
                ' Text boxes are named txt0 to txt7 by their pair's position, so the amount is
                ' always txt4, which FormTests reads by that name.
                panel.Controls.Add(New TextBox With {.Name = "txt" & i, .Text = fields(i, 1), .ReadOnly = True, .Width = 240})
            Next
            frm.Controls.Add(panel)
            Return frm
        End Function

    End Class

End Namespace
