' Shows a per-partner ledger summary for either customers or suppliers, chosen by the Boolean
' given to the constructor. Setting bType builds the matching query dialog and title, so it must
' happen before Load. Load prepares the toolbar and an empty grid, then shows the dialog and fills
' the grid only on OK. getCustomerData or getVendorData reads partners filtered by the dialog's
' code range, computes opening, period and closing figures per row, appends a totals row, hides
' all-zero rows and formats the numbers. The toolbar reruns, prints or exports the bound view, and
' double-clicking a partner opens its detail form for the same dates.
Imports Control
Imports Model
Imports BLL.Base
Imports BLL.Bills.Report
Imports Common
Imports Common.ConvertData
Imports Common.Debug
Imports DateTimeFormat


Friend Class frmSum

    ''' <summary>
    ''' Query dialog holding the code range and dates; it is replaced whenever bType is set and is
    ''' reused by Load, Filter, Refresh and double-click.
    ''' </summary>
    Private frmQuery As frmQuery
    Sub New(ByVal bType As Boolean)

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.bType = bType


    End Sub
    Private _bType As Boolean
    Private Property bType() As Boolean
        Get

            Return _bType
        End Get
        Set(ByVal value As Boolean)
            _bType = value
            ' Each assignment discards any previous dialog and its entries.
            frmQuery = New frmQuery(value)
            Me.Text = CStr(IIf(bType, "应付", "应收")) & "帐簿"
        End Set
    End Property

    Private Sub IniToolStrip()
        With Me.TS
            .T01_PrintPreview.Visible = True
            .T02_Export.Visible = True
            .T13_Filter.Visible = True
            .T20_Refresh.Visible = True
            .T21_Exit.Visible = True
            .TDefine1.Visible = True
            .TDefine1.Text = "设置表格"
            .TDefine2.Visible = True
            .TDefine2.Text = "保存格式"
        End With
    End Sub
    ''' <summary>
    ''' Builds the schema used both for the empty initial grid and for each data load; both column
    ''' sets end with 余额, and the three money columns before it are Double typed so Compute and the
    ''' row filter work numerically.
    ''' </summary>
    Private Function getTable() As DataTable
        Dim dt As New DataTable
        If Not bType Then
            dt.Columns.Add("客户编码")
            dt.Columns.Add("客户名称")
            dt.Columns.Add("客户简称")
            dt.Columns.Add("客户分类编码")
            dt.Columns.Add("客户分类名称")
            dt.Columns.Add("期初", GetType(Double))
            dt.Columns.Add("应收", GetType(Double))
            dt.Columns.Add("收款", GetType(Double))
        ElseIf bType Then
            dt.Columns.Add("供应商编码")
            dt.Columns.Add("供应商名称")
            dt.Columns.Add("供应商简称")
            dt.Columns.Add("供应商分类编码")
            dt.Columns.Add("供应商分类名称")
            dt.Columns.Add("期初", GetType(Double))
            dt.Columns.Add("应付", GetType(Double))
            dt.Columns.Add("付款", GetType(Double))
        End If
        dt.Columns.Add("余额", GetType(Double))
        Return dt
    End Function

    Private Sub IniDataGridViewColumn()
        dg1.Columns.Clear()
        dg1.DataSource = getTable()
        dg1.ReadOnly = True
        dg1.AllowUserToAddRows = False
        dg1.AllowUserToDeleteRows = False
        ' Columns were just generated from the empty schema; disabling auto-generation afterwards
        ' keeps them, with the saved layout, when ShowData rebinds a view with the same column
        ' names.
        dg1.AutoGenerateColumns = False
        ' The key is the type name plus "_True" or "_False", so customer and supplier layouts are
        ' stored separately; print preview and layout saving use the same key.
        Dim formID As String = Me.GetType.ToString & "_" & CStr(bType)
        DataGridSetting.DataGridSetting.Create.SettingDataGridView(formID, "dg1", dg1)
    End Sub

    Private Function getCustomerData() As DataTable
        Dim dt As DataTable = getTable
        Dim cus As New BLL.Base.CustomerVendor
        Dim fullinfos As Model.Base.CustomerVendor.InfoCollection = cus.getCustomers

        Dim Pn As Model.Base.CustomerVendor.Info.PropertyName = Model.Base.CustomerVendor.Info.PN
        Dim q As New Queryer()
        ' Keeps only partners whose code lies between the dialog's two codes.
        q.Append(Pn.A03_cDWCode, ">=", frmQuery.cDWCode1, True)
        q.Append(Pn.A03_cDWCode, "<=", frmQuery.cDWCode2, True)
        ListHelper.Filter(fullinfos, q.Filter)


        Dim dr As DataRow
        For Each fullinfo As Model.Base.CustomerVendor.Info In fullinfos
            dr = dt.NewRow
            dr("客户编码") = fullinfo.A03_cDWCode
            dr("客户名称") = fullinfo.A04_cDWName
            dr("客户简称") = fullinfo.A05_cDWAbbName
            dr("客户分类编码") = fullinfo.A06_cDWCCode
            dr("客户分类名称") = fullinfo.A07_cDWCName

            ' The opening figure is the balance at dDate1; the two period figures cover dDate1 to
            ' dDate2.
            dr("期初") = cus.Balance(fullinfo.A02_bType, fullinfo.A03_cDWCode, frmQuery.dDate1)
            dr("应收") = cus.YS(fullinfo.A03_cDWCode, frmQuery.dDate1, frmQuery.dDate2)
            dr("收款") = cus.SK(fullinfo.A03_cDWCode, frmQuery.dDate1, frmQuery.dDate2)
            ' Closing equals opening plus period 应收 minus period 收款, e.g. 100 + 50 − 30 = 120.
            dr("余额") = todbl(dr("期初")) + todbl(dr("应收")) - todbl(dr("收款"))
            dt.Rows.Add(dr)
        Next

        ' The totals row is built but not yet added, so each Compute sums only the partner rows;
        ' its code cell holds 合计, which the double-click handler uses to recognise it.
        dr = dt.NewRow
        dr("客户编码") = "合计"
        dr("期初") = dt.Compute("sum(期初)", "")
        dr("应收") = dt.Compute("sum(应收)", "")
        dr("收款") = dt.Compute("sum(收款)", "")
        dr("余额") = dt.Compute("sum(余额)", "")
        dt.Rows.Add(dr)
        ' Sums are taken before formatting, so the totals come from the raw figures rather than
        ' the formatted ones.
        DeleteEmptyRow(dt)
        FormatCustomerData(dt)
        Return dt
    End Function

    Private Sub FormatCustomerData(ByVal dt As DataTable)
        For Each dr As DataRow In dt.Rows
            Functions.FormatDataTableItem(dr, "期初")
            Functions.FormatDataTableItem(dr, "应收")
            Functions.FormatDataTableItem(dr, "收款")
            Functions.FormatDataTableItem(dr, "余额")
        Next
    End Sub

    ''' <summary>
    ''' Sets a filter on the table's DefaultView that hides rows whose four money columns are all
    ''' zero or null; ShowData binds that same view, so the filter applies to what is shown, printed
    ''' and exported. The totals row stays visible unless every total is zero.
    ''' </summary>
    Private Sub DeleteEmptyRow(ByVal dt As DataTable)
        Dim strRowFilter As String
        If Not bType Then
            strRowFilter = _
                "isNull(期初,0)<>0 or " & _
                "isNull(应收,0)<>0 or " & _
                "isNull(收款,0)<>0 or " & _
                "isNull(余额,0)<>0"
        ElseIf bType Then
            strRowFilter = _
                "isNull(期初,0)<>0 or " & _
                "isNull(应付,0)<>0 or " & _
                "isNull(付款,0)<>0 or " & _
                "isNull(余额,0)<>0"
        End If
        dt.DefaultView.RowFilter = strRowFilter
        dt = dt.DefaultView.ToTable
    End Sub

    ''' <summary>
    ''' Supplier counterpart of getCustomerData with the same steps, using YF and FK for the period
    ''' columns and the supplier column names.
    ''' </summary>
    Private Function getVendorData() As DataTable
        Dim dt As DataTable = getTable
        Dim ven As New BLL.Base.CustomerVendor
        Dim fullinfos As Model.Base.CustomerVendor.InfoCollection = ven.getVendors

        Dim Pn As Model.Base.CustomerVendor.Info.PropertyName = Model.Base.CustomerVendor.Info.PN
        Dim q As New Queryer()
        q.Append(Pn.A03_cDWCode, ">=", frmQuery.cDWCode1, True)
        q.Append(Pn.A03_cDWCode, "<=", frmQuery.cDWCode2, True)
        ListHelper.Filter(fullinfos, q.Filter)

        Dim dr As DataRow
        For Each fullinfo As Model.Base.CustomerVendor.Info In fullinfos
            dr = dt.NewRow
            dr("供应商编码") = fullinfo.A03_cDWCode
            dr("供应商名称") = fullinfo.A04_cDWName
            dr("供应商简称") = fullinfo.A05_cDWAbbName
            dr("供应商分类编码") = fullinfo.A06_cDWCCode
            dr("供应商分类名称") = fullinfo.A07_cDWCName
            dr("期初") = ven.Balance(fullinfo.A02_bType, fullinfo.A03_cDWCode, frmQuery.dDate1)
            dr("应付") = ven.YF(fullinfo.A03_cDWCode, frmQuery.dDate1, frmQuery.dDate2)
            dr("付款") = ven.FK(fullinfo.A03_cDWCode, frmQuery.dDate1, frmQuery.dDate2)
            dr("余额") = todbl(dr("期初")) + todbl(dr("应付")) - todbl(dr("付款"))
            dt.Rows.Add(dr)
        Next

        dr = dt.NewRow
        dr("供应商编码") = "合计"
        dr("期初") = dt.Compute("sum(期初)", "")
        dr("应付") = dt.Compute("sum(应付)", "")
        dr("付款") = dt.Compute("sum(付款)", "")
        dr("余额") = dt.Compute("sum(余额)", "")
        dt.Rows.Add(dr)
        DeleteEmptyRow(dt)
        FormatVenderData(dt)
        Return dt
    End Function

    Private Sub FormatVenderData(ByVal dt As DataTable)
        For Each dr As DataRow In dt.Rows
            Functions.FormatDataTableItem(dr, "期初")
            Functions.FormatDataTableItem(dr, "应付")
            Functions.FormatDataTableItem(dr, "付款")
            Functions.FormatDataTableItem(dr, "余额")
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the whole table on every call; a failure while loading is reported in a message and
    ''' leaves the previous view bound.
    ''' </summary>
    Private Sub ShowData()
        Try
            If Not bType Then
                dg1.DataSource = getCustomerData.DefaultView
            ElseIf bType Then
                dg1.DataSource = getVendorData.DefaultView
            End If
        Catch ex As Exception
            myMsg(ex.Message, "提示")
        End Try
    End Sub
    Private Sub frmSum_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IniToolStrip()
        IniDataGridViewColumn()

        ' Cancelling the first dialog leaves the grid bound to the empty schema.
        If frmQuery.ShowDialog() = Windows.Forms.DialogResult.OK Then ShowData()
    End Sub

    Private Sub TS_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TS.ItemClicked
        Select Case e.ClickedItem.Name
            Case TS.T01_PrintPreview.Name
                ' Print and export both use the bound DataView's ToTable, which copies only rows
                ' passing the zero-row filter, in view order.
                If dg1.RowCount = 0 Then myMsg("没有数据", "提示") : Exit Sub
                Try
                    Dim dt As DataTable = CType(dg1.DataSource, DataView).ToTable
                    Dim formID As String = Me.GetType.ToString & "_" & CStr(bType)
                    Print.Preview.Begin(formID, Nothing, dt)
                Catch ex As Exception
                    myMsg(ex.Message, "提示")
                End Try
            Case TS.T02_Export.Name
                If dg1.RowCount = 0 Then myMsg("没有数据", "提示") : Exit Sub
                Try
                    Dim dt As DataTable = CType(dg1.DataSource, DataView).ToTable
                    ExportExcel.DataToExcel.toExcel(dt)
                Catch ex As Exception
                    myMsg(ex.Message, "提示")
                End Try
            Case TS.T13_Filter.Name
                ' Reopens the same dialog instance; the data reloads only on OK.
                If frmQuery.ShowDialog = Windows.Forms.DialogResult.OK Then ShowData()
            Case TS.TDefine1.Name
                dg1.SettingColumns()
            Case TS.TDefine2.Name
                Dim formID As String = Me.GetType.ToString & "_" & CStr(bType)
                DataGridSetting.DataGridSetting.Create.SaveDataGridViewSetting(formID, "dg1", dg1)
            Case TS.T20_Refresh.Name
                ShowData()
            Case TS.T21_Exit.Name
                Me.Close()
            Case Else

        End Select
    End Sub
    Private Sub dg1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg1.CellDoubleClick
        ' Double-clicks on the header row give index -1 and are ignored.
        If e.RowIndex = -1 Then Exit Sub
        Dim uid As String
        Try
            Cursor = Cursors.WaitCursor
            With CType(dg1.DataSource, DataView).Item(e.RowIndex).Row
                If Not bType Then
                    uid = tostr(.Item("客户编码"), True)
                ElseIf bType Then
                    uid = tostr(.Item("供应商编码"), True)
                End If
                ' Exiting inside the Try still runs Finally, so the cursor is restored.
                If uid = "合计" Then Exit Sub
                ' The detail form gets the partner code and the same date range the summary used.
                Dim frm As New frmDetail(bType, uid, frmQuery.dDate1, frmQuery.dDate2)

                frm.ShowDialog()
                frm.Dispose()
            End With
        Catch ex As Exception
            myMsg(ex.Message, "提示")
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub
End Class
