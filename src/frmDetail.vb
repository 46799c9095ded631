' Shows a customer or supplier ledger for one trading unit over a date range, with opening
' balance, each document, a running balance and a total row. The Boolean passed to either
' constructor picks supplier mode (True) or customer mode (False). That flag sets the table
' columns, the data source, the window title and the layout and print key. A query form owned by
' this window holds the unit code and dates. The data methods read those criteria, merge business
' documents with finance documents and sort them by date before balances are computed.
Imports System
Imports System.Data
Imports System.Windows.Forms
Imports Common
Imports Common.ConvertData
Friend Class frmDetail

    ''' <summary>
    ''' Created again each time bType is set; its cDWCode1, dDate1 and dDate2 are the criteria read
    ''' by every data method, and the Filter button reopens this same instance so earlier input is
    ''' kept.
    ''' </summary>
    Private frmQuery As frmQuery


    ''' <summary>
    ''' Sets no criteria, so Load checks the query form's unit code to decide whether to ask for
    ''' criteria before loading.
    ''' </summary>
    Public Sub New(bType As Boolean)

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.bType = bType

    End Sub

    ''' <summary>
    ''' Pre-fills the query form so Load can show data at once without opening the dialog.
    ''' </summary>
    Public Sub New(ByVal bType As Boolean, ByVal cDWCode As String, ByVal dDate1 As Date, ByVal dDate2 As Date)
        InitializeComponent()
        ' Must come before the next three lines, because the bType setter is what creates
        ' frmQuery.
        Me.bType = bType
        Me.frmQuery.txtDWCode1.Text = cDWCode
        Me.frmQuery.txtDate1.Text = CStr(dDate1)
        Me.frmQuery.txtDate2.Text = CStr(dDate2)
    End Sub

  

    ''' <summary>
    ''' Setting the flag builds a new query form in the matching mode, hides its second unit-code
    ''' box so only one unit is queried, and retitles the window as a supplier or customer detail
    ''' ledger.
    ''' </summary>
    Private Property bType() As Boolean
        Get
            Return Me._bType
        End Get
        Set(value As Boolean)
            Me._bType = value
            Me.frmQuery = New frmQuery(value)
            Me.frmQuery.txtDWCode2.Visible = False
            ' Reads the getter, which already returns the new value because _bType was assigned
            ' first.
            Me.Text = IIf(bType, "供应商", "客户") & "往来明细帐"
        End Set
    End Property
    Private _bType As Boolean

    Private Sub IniToolStrip()
        Me.TS.T01_PrintPreview.Visible = True
        Me.TS.T02_Export.Visible = True
        Me.TS.T13_Filter.Visible = True
        Me.TS.T20_Refresh.Visible = True
        Me.TS.T21_Exit.Visible = True
        Me.TS.TDefine1.Visible = True : Me.TS.TDefine1.Text = "设置表格"
        Me.TS.TDefine2.Visible = True : Me.TS.TDefine2.Text = "保存格式"
    End Sub
    ''' <summary>
    ''' Builds the empty schema shared by both modes: seven document columns, then three unit
    ''' columns and two amount columns for the chosen side, then the balance column; every amount
    ''' column is Double.
    ''' </summary>
    Private Function getTable() As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("单据号", GetType(String))
        dt.Columns.Add("单据日期", GetType(Date))
        dt.Columns.Add("单据类型编码", GetType(String))
        dt.Columns.Add("单据类型", GetType(String))
        dt.Columns.Add("摘要", GetType(String))
        dt.Columns.Add("制单人", GetType(String))
        dt.Columns.Add("审核人", GetType(String))
        If Not bType Then
            dt.Columns.Add("客户编码", GetType(String))
            dt.Columns.Add("客户名称", GetType(String))
            dt.Columns.Add("客户简称", GetType(String))
            dt.Columns.Add("应收", GetType(Double))
            dt.Columns.Add("收款", GetType(Double))
        ElseIf bType Then
            dt.Columns.Add("供应商编码", GetType(String))
            dt.Columns.Add("供应商名称", GetType(String))
            dt.Columns.Add("供应商简称", GetType(String))
            dt.Columns.Add("应付", GetType(Double))
            dt.Columns.Add("付款", GetType(Double))
        End If
        dt.Columns.Add("余额", GetType(Double))
        Return dt
    End Function
    ''' <summary>
    ''' Binds an empty table first so the grid has its columns before the saved layout is applied.
    ''' </summary>
    Private Sub IniDataGridViewColumn()
        Me.dg1.Columns.Clear()
        Me.dg1.DataSource = getTable()

        Me.dg1.ReadOnly = True '只读
        Me.dg1.AllowUserToAddRows = False
        Me.dg1.AllowUserToDeleteRows = False
        Me.dg1.AutoGenerateColumns = False '禁止设计

        ' The key is the form type name plus "_True" or "_False", so supplier and customer layouts
        ' are stored apart; the Save Format button writes back under the same key.
        Dim cKey As String = Me.GetType().ToString & "_" & bType
        DataGridSetting.DataGridSetting.Create.SettingDataGridView(cKey, Me.dg1.Name, Me.dg1)

    End Sub

    ''' <summary>
    ''' Business documents come from the receivables source setting and fill only the receivable
    ''' amount. Finance documents of the other-receivable and receipt types are merged with them.
    ''' Both sets keep only dates with dDate1 ≤ date ≤ dDate2, inclusive at both ends.
    ''' </summary>
    Private Function getCustomerData() As DataTable
        Dim dt As DataTable = getTable()

        Dim bllOrder As New BLL.Order.CommonOrder
        Dim infos As Model.Order.CommonOrder.OrderInfoCollection
        With Model.Order.CommonOrder.OrderInfo.PN
            Dim cSql As String = Variable.YSOption.YSSourceOrder
            infos = bllOrder.getOrderInfoCollection_byCus(cSql, frmQuery.cDWCode1)
            Dim Infoss As New Model.Order.CommonOrder.OrderInfoCollection
            For Each info As Model.Order.CommonOrder.OrderInfo In infos
                If info.A08_dDate >= frmQuery.dDate1 And info.A08_dDate <= frmQuery.dDate2 Then
                    Infoss.Add(info)
                End If
            Next
            For Each info As Model.Order.CommonOrder.OrderInfo In Infoss
                Dim r As DataRow = dt.NewRow
                r("单据号") = info.A02_cCode
                r("单据日期") = info.A08_dDate
                r("单据类型编码") = info.A03_cVouchType
                r("单据类型") = Model.Constant.VouchType.getOrderName(info.A03_cVouchType)
                r("摘要") = info.A41_cMemo
                r("制单人") = info.A42_cMaker
                r("审核人") = info.A43_cChecker
                r("客户编码") = info.A13_cCusCode
                r("客户名称") = info.A14_cCusName
                r("客户简称") = info.A15_cCusAbbName
                r("应收") = info.A58_iMoney
                dt.Rows.Add(r)
            Next

        End With
        Dim bllOrder2 As New BLL.Order.CaiWuOrder
        Dim infos2 As Model.Order.CaiWuOrder.OrderInfoCollection
        With Model.Order.CaiWuOrder.OrderInfo.PN
            infos2 = bllOrder2.getOrderInfoCollection_byCus(Model.Constant.VouchType.A17_其它应收单, frmQuery.cDWCode1)
            infos2.Merge(bllOrder2.getOrderInfoCollection_byCus(Model.Constant.VouchType.A19_收款单, frmQuery.cDWCode1))
            Dim Infoss As New Model.Order.CaiWuOrder.OrderInfoCollection
            For Each info As Model.Order.CaiWuOrder.OrderInfo In infos2
                If (info.A04_dDate >= frmQuery.dDate1 And info.A04_dDate <= frmQuery.dDate2) Then
                    Infoss.Add(info)
                End If
            Next
            For Each info As Model.Order.CaiWuOrder.OrderInfo In Infoss
                Dim r As DataRow = dt.NewRow
                r("单据号") = info.A01_cCode
                r("单据日期") = info.A04_dDate
                r("单据类型编码") = info.A02_cVouchType
                r("单据类型") = Model.Constant.VouchType.getOrderName(info.A02_cVouchType)
                r("摘要") = info.A32_cMemo
                r("制单人") = info.A33_cMaker
                r("审核人") = info.A34_cChecker
                r("客户编码") = info.A09_cCusCode
                r("客户名称") = info.A10_cCusName
                r("客户简称") = info.A11_cCusAbbName
                ' Each finance row fills exactly one amount column: other-receivable documents add
                ' to what is owed, and receipts go to the received column.
                If info.A02_cVouchType = Model.Constant.VouchType.A17_其它应收单 Then
                    r("应收") = info.A31_iMoney
                Else
                    r("收款") = info.A31_iMoney
                End If
                dt.Rows.Add(r)
            Next
        End With

        ' ToTable copies the rows in view order into a new table, so the balance loop then walks
        ' documents by date and, within a date, by type code.
        dt.DefaultView.Sort = "单据日期,单据类型编码" : dt = dt.DefaultView.ToTable()
        ComputeCustomerBalance(dt)
        FormatCustomerData(dt)

        Return dt
    End Function

    ''' <summary>
    ''' Inserts an opening row at index 0, fills each later row's balance from the row above, and
    ''' appends a total row. Callers must pass the date-sorted table.
    ''' </summary>
    Private Sub ComputeCustomerBalance(ByVal dt As DataTable)
        Dim bll As New BLL.Base.CustomerVendor

        Dim startrow As DataRow = dt.NewRow
        startrow("单据类型") = "期初余额"
        ' The opening receivable is the unit's start balance plus what the YS call returns for
        ' dDate1. The opening received amount comes from SK for the same date.
        startrow("应收") = bll.BeginBalance(False, frmQuery.cDWCode1) + bll.YS(frmQuery.cDWCode1, frmQuery.dDate1)
        startrow("收款") = bll.SK(frmQuery.cDWCode1, frmQuery.dDate1)
        startrow("余额") = todbl(startrow("应收")) - todbl(startrow("收款"))
        dt.Rows.InsertAt(startrow, 0)

        ' The bound stops at Count − 2 because each pass writes row i + 1. With no documents only
        ' the opening row exists and the loop does not run. Example: opening 100, a receivable of
        ' 50 gives 150, then a receipt of 30 gives 120.
        For i As Integer = 0 To dt.Rows.Count - 2
            Dim prerow As DataRow = dt.Rows(i)
            Dim nextrow As DataRow = dt.Rows(i + 1)

            ' todbl wraps each cell because every detail row fills only one of the two amount
            ' columns and leaves the other empty.
            nextrow("余额") = todbl(prerow("余额")) + todbl(nextrow("应收")) - todbl(nextrow("收款"))

        Next

        startrow = dt.NewRow
        startrow("单据类型") = "合计"
        ' The filter leaves out the opening row so the totals cover only this period's documents.
        ' With no documents the sums come back empty.
        startrow("应收") = dt.Compute("sum(应收)", "单据类型<>'期初余额'")
        startrow("收款") = dt.Compute("sum(收款)", "单据类型<>'期初余额'")
        Dim prevrow As DataRow = dt.Rows(dt.Rows.Count - 1)
        ' The total's balance is the last running balance, which is the closing balance, rather
        ' than a sum.
        startrow("余额") = prevrow("余额")
        dt.Rows.Add(startrow)
    End Sub
    ''' <summary>
    ''' Runs only after the balances are computed, and touches every row, including the opening and
    ''' total rows.
    ''' </summary>
    Private Sub FormatCustomerData(ByVal dt As DataTable)
        For Each row As DataRow In dt.Rows
            FormatDataTableItem(row, "应收")
            FormatDataTableItem(row, "收款")
            FormatDataTableItem(row, "余额")
        Next
    End Sub

    ''' <summary>
    ''' Supplier counterpart of getCustomerData. It uses the payables source setting, the
    ''' vendor-code lookups and the other-payable and payment types, and fills the payable and paid
    ''' columns.
    ''' </summary>
    Private Function getVendorData() As DataTable
        Dim dt As DataTable = getTable()

        Dim bllOrder As New BLL.Order.CommonOrder
        Dim infos As Model.Order.CommonOrder.OrderInfoCollection
        With Model.Order.CommonOrder.OrderInfo.PN
            Dim cSql As String = Variable.YFOption.YFSourceOrder
            infos = bllOrder.getOrderInfoCollection_byVen(cSql, frmQuery.cDWCode1)
            Dim Infoss As New Model.Order.CommonOrder.OrderInfoCollection
            For Each info As Model.Order.CommonOrder.OrderInfo In infos
                If info.A08_dDate >= frmQuery.dDate1 And info.A08_dDate <= frmQuery.dDate2 Then
                    Infoss.Add(info)
                End If
            Next
            For Each info As Model.Order.CommonOrder.OrderInfo In Infoss
                Dim r As DataRow = dt.NewRow
                r("单据号") = info.A02_cCode
                r("单据日期") = info.A08_dDate
                r("单据类型编码") = info.A03_cVouchType
                r("单据类型") = Model.Constant.VouchType.getOrderName(info.A03_cVouchType)
                r("摘要") = info.A41_cMemo
                r("制单人") = info.A42_cMaker
                r("审核人") = info.A43_cChecker
                r("供应商编码") = info.A21_cVenCode
                r("供应商名称") = info.A22_cVenName
                r("供应商简称") = info.A23_cVenAbbName
                r("应付") = info.A58_iMoney
                dt.Rows.Add(r)
            Next

        End With
        Dim bllOrder2 As New BLL.Order.CaiWuOrder
        Dim infos2 As Model.Order.CaiWuOrder.OrderInfoCollection
        With Model.Order.CaiWuOrder.OrderInfo.PN
            infos2 = bllOrder2.getOrderInfoCollection_byVen(Model.Constant.VouchType.A18_其它应付单, frmQuery.cDWCode1)
            infos2.Merge(bllOrder2.getOrderInfoCollection_byVen(Model.Constant.VouchType.A20_付款单, frmQuery.cDWCode1))
            Dim Infoss As New Model.Order.CaiWuOrder.OrderInfoCollection
            For Each info As Model.Order.CaiWuOrder.OrderInfo In infos2
                If (info.A04_dDate >= frmQuery.dDate1 And info.A04_dDate <= frmQuery.dDate2) Then
                    Infoss.Add(info)
                End If
            Next
            For Each info As Model.Order.CaiWuOrder.OrderInfo In Infoss
                Dim r As DataRow = dt.NewRow
                r("单据号") = info.A01_cCode
                r("单据日期") = info.A04_dDate
                r("单据类型编码") = info.A02_cVouchType
                r("单据类型") = Model.Constant.VouchType.getOrderName(info.A02_cVouchType)
                r("摘要") = info.A32_cMemo
                r("制单人") = info.A33_cMaker
                r("审核人") = info.A34_cChecker
                r("供应商编码") = info.A17_cVenCode
                r("供应商名称") = info.A18_cVenName
                r("供应商简称") = info.A19_cVenAbbName
                ' Other-payable documents add to what is owed; payments go to the paid column.
                If info.A02_cVouchType = Model.Constant.VouchType.A18_其它应付单 Then
                    r("应付") = info.A31_iMoney
                Else
                    r("付款") = info.A31_iMoney
                End If
                dt.Rows.Add(r)
            Next
        End With

        ' The sort is required by the running balance in ComputeVendorBalance, as on the customer
        ' side.
        dt.DefaultView.Sort = "单据日期,单据类型编码" : dt = dt.DefaultView.ToTable()
        ComputeVendorBalance(dt)
        FormatVenderData(dt)
        Return dt
    End Function
    ''' <summary>
    ''' Same steps as ComputeCustomerBalance. The opening payable is the start balance plus the YF
    ''' amount for dDate1, the opening paid amount is the FK amount, and balance = previous +
    ''' payable − paid.
    ''' </summary>
    Private Sub ComputeVendorBalance(ByVal dt As DataTable)
        Dim bll As New BLL.Base.CustomerVendor
        Dim startrow As DataRow = dt.NewRow
        startrow("单据类型") = "期初余额"
        startrow("应付") = bll.BeginBalance(True, frmQuery.cDWCode1) + bll.YF(frmQuery.cDWCode1, frmQuery.dDate1)
        startrow("付款") = bll.FK(frmQuery.cDWCode1, frmQuery.dDate1)
        startrow("余额") = todbl(startrow("应付")) - todbl(startrow("付款"))
        dt.Rows.InsertAt(startrow, 0)

        For i As Integer = 0 To dt.Rows.Count - 2
            Dim prerow As DataRow = dt.Rows(i)
            Dim nextrow As DataRow = dt.Rows(i + 1)
            nextrow("余额") = todbl(prerow("余额")) + todbl(nextrow("应付")) - todbl(nextrow("付款"))
        Next

        startrow = dt.NewRow
        startrow("单据类型") = "合计"
        startrow("应付") = dt.Compute("sum(应付)", "单据类型<>'期初余额'")
        startrow("付款") = dt.Compute("sum(付款)", "单据类型<>'期初余额'")
        Dim prevrow As DataRow = dt.Rows(dt.Rows.Count - 1)
        startrow("余额") = prevrow("余额")
        dt.Rows.Add(startrow)
    End Sub
    Private Sub FormatVenderData(ByVal dt As DataTable)
        For Each row As DataRow In dt.Rows
            FormatDataTableItem(row, "应付")
            FormatDataTableItem(row, "付款")
            FormatDataTableItem(row, "余额")
        Next
    End Sub

    ''' <summary>
    ''' Binds a DataView rather than the table, because print, export and double-click all cast
    ''' DataSource to DataView. Any failure while loading is shown as a message and the grid keeps
    ''' its previous source.
    ''' </summary>
    Private Sub ShowData()
        Try
            If bType = False Then
                Me.dg1.DataSource = getCustomerData.DefaultView
            ElseIf bType = True Then
                Me.dg1.DataSource = getVendorData.DefaultView
            End If
        Catch ex As Exception
            Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' The toolbar and empty grid are set up first, so a cancelled query dialog still leaves a
    ''' laid-out, empty grid.
    ''' </summary>
    Private Sub frmDetail_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.IniToolStrip()
        Me.IniDataGridViewColumn()
        If frmQuery.cDWCode1 <> "" Then
            Me.ShowData()
        Else
            If frmQuery.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.ShowData()
            End If
        End If
    End Sub

    Private Sub TS_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TS.ItemClicked
        Dim cKey As String
        Dim dt As DataTable

        Select Case e.ClickedItem.Name
            Case Me.TS.T01_PrintPreview.Name
                ' The zero-row check also stops the DataView cast from running while the grid
                ' still holds the bare DataTable bound at load, since that table has no rows.
                If Me.dg1.RowCount = 0 Then Debug.myMsg("没有数据", "提示") : Exit Sub
                Try
                    dt = CType(Me.dg1.DataSource, DataView).ToTable
                    ' Same key as the grid layout, so each mode has its own print template.
                    cKey = Me.GetType().ToString & "_" & bType
                    Print.Preview.Begin(cKey, Nothing, dt)
                Catch ex As Exception
                    Debug.myMsg(ex.Message, "提示")
                End Try

            Case Me.TS.T02_Export.Name
                If Me.dg1.RowCount = 0 Then Debug.myMsg("没有数据", "提示") : Exit Sub
                Try
                    dt = CType(Me.dg1.DataSource, DataView).ToTable
                    ExportExcel.DataToExcel.toExcel(dt)
                Catch ex As Exception
                    Debug.myMsg(ex.Message, "提示")
                End Try

            Case Me.TS.T13_Filter.Name
                ' Reuses the same query form, so the dialog opens with the last criteria; Cancel
                ' leaves the current data in place.
                If frmQuery.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    Me.ShowData()
                End If

            Case Me.TS.TDefine1.Name
                dg1.SettingColumns()

            Case Me.TS.TDefine2.Name
                cKey = Me.GetType().ToString & "_" & bType
                DataGridSetting.DataGridSetting.Create.SaveDataGridViewSetting(cKey, dg1.Name, dg1)

            Case Me.TS.T20_Refresh.Name
                ' Reloads with the current criteria without asking again.
                Me.ShowData()

            Case Me.TS.T21_Exit.Name
                Me.Close()
               
        End Select
    End Sub

    Private Sub dg1_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg1.CellDoubleClick
        ' A row index of −1 is the header row.
        If e.RowIndex = -1 Then Exit Sub
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim dv As DataView = CType(Me.dg1.DataSource, DataView)
            ' The grid row index is used as an index into the bound DataView, which relies on the
            ' grid showing the view's rows in the view's order.
            Dim r As DataRow = dv.Item(e.RowIndex).Row
            Dim cCode As String = tostr(r("单据号"), True)
            Dim [cType] As String = tostr(r("单据类型编码"), True)
            ' The opening and total rows have no type code, and other codes match no case, so
            ' double-clicking them opens nothing.
            Select Case [cType]
                Case Model.Constant.VouchType.A02_采购发票, Model.Constant.VouchType.A05_销售发票, _
                     Model.Constant.VouchType.A06_采购入库单, Model.Constant.VouchType.A04_发货单
                    ' Shown modally and disposed straight away, so each double-click gets a fresh
                    ' document window.
                    Dim frm As Form = OrderView.Orders.Create.CreateOrderForm([cType], cCode)
                    frm.ShowDialog()
                    frm.Dispose()
                    Exit Sub
                Case Model.Constant.VouchType.A17_其它应收单, Model.Constant.VouchType.A18_其它应付单, _
                     Model.Constant.VouchType.A19_收款单, Model.Constant.VouchType.A20_付款单
                    Dim frm As Form = OrderView.Orders.Create.CreateOrderForm([cType], cCode)
                    frm.ShowDialog()
                    frm.Dispose()
                    Exit Sub
            End Select
        Catch ex As Exception
            Debug.myMsg(ex.Message, "提示")
        Finally
            ' In Finally so the wait cursor is cleared even when opening the document fails.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    
End Class
