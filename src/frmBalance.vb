' Shows customer or vendor opening or closing balances grouped by category. On load, a tree is
' filled with customer or vendor categories; selecting a node binds the grid to the matching
' customers or vendors, with a total row appended. The two constructor flags choose customer
' versus vendor and opening versus closing balance. They steer the title, column names, saved
' layout key, report name and which data is loaded. Opening balances are edited in the grid, saved
' at once, and the total row is recomputed; closing balances are computed per row and shown
' read-only.
Imports Common.Functions
Imports Common
Imports PropertyName
Imports Define
Imports DataGridSetting
Imports ConvertData
Imports BLL.Base
Imports Control
Imports Model.Constant
Imports Print

Friend Class frmBalance
#Region "Form"
    Sub New(ByVal bType As Boolean, ByVal bEndBalance As Boolean)
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' Order matters: each setter rebuilds the title, so setting bEndBalance last leaves a
        ' title built from both final flag values.
        Me.bType = bType
        Me.bEndBalance = bEndBalance
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    Private Property bType() As Boolean
        Get
            Return _bType
        End Get
        Set(ByVal value As Boolean)
            _bType = value
            ' The title is the party word followed by the balance word; for example, bType True
            ' with bEndBalance True gives 供应商期末余额.
            Me.Text = IIf(_bType, "供应商", "客户") & IIf(_bEndBalance, "期末余额", "期初余额")
        End Set
    End Property
    Private _bType As Boolean
    Private Property bEndBalance() As Boolean
        Get
            Return _bEndBalance
        End Get
        Set(ByVal value As Boolean)
            _bEndBalance = value
            Me.Text = IIf(_bType, "供应商", "客户") & IIf(_bEndBalance, "期末余额", "期初余额")
        End Set
    End Property
    Private _bEndBalance As Boolean
    Private Sub IniToolStrip()
        TS.T01_PrintPreview.Visible = True
        TS.T02_Export.Visible = True
        TS.T20_Refresh.Visible = True
        TS.T21_Exit.Visible = True
        TS.TDefine1.Visible = True
        TS.TDefine1.Text = "设置表格"
        TS.TDefine2.Visible = True
        TS.TDefine2.Text = "保存格式"
    End Sub
    Private Sub IniDataGridViewColumn()
        '清空
        dg1.Columns.Clear()
        '绑定GridView的数据源一定要先写
        dg1.DataSource = Common.ConvertData.toTable(GetType(Model.Base.CustomerVendor.Info))
        dg1.AutoGenerateColumns = False      '一定要加，否则里面会自动产生一堆没用的Column
        '取出旧的名称
        With Model.Base.CustomerVendor.Info.PN
            dg1.Columns.Remove(.A01_Id)
            dg1.Columns.Remove(.A02_bType)
        End With
        With Model.Base.CustomerVendor.Info.PM
            ' Column names switch from the PN names to the PM names, so every later lookup such as
            ' .A19_cDef1_DW or .A18_iBalance uses PM names.
            PropertyName.PropertyName.ChangeDataGridViewColumnName(dg1.Columns, _
                Model.Base.CustomerVendor.Info.PN, Model.Base.CustomerVendor.Info.PM)
            PropertyName.PropertyName.ChangeDataGridViewColumnHeader(dg1.Columns, _
                Model.Base.CustomerVendor.Info.PM, Model.Base.CustomerVendor.Info.PM)
            If Not bType Then
                dg1.Columns(.A19_cDef1_DW).Name = "客户自定义项1"
                dg1.Columns(.A20_cDef2_DW).Name = "客户自定义项2"
                dg1.Columns(.A21_cDef3_DW).Name = "客户自定义项3"
            ElseIf bType Then
                dg1.Columns(.A19_cDef1_DW).Name = "供应商自定义项1"
                dg1.Columns(.A20_cDef2_DW).Name = "供应商自定义项2"
                dg1.Columns(.A21_cDef3_DW).Name = "供应商自定义项3"
            End If
            Define.Define.ChangeDataGridViewColumnByDefine(dg1)
            For Each col As DataGridViewColumn In dg1.Columns
                ' Only the balance column in opening-balance mode is editable; in closing mode
                ' every column is read-only.
                col.ReadOnly = IIf(col.Name = .A18_iBalance And Not bEndBalance, False, True)
                If col.Name = .A18_iBalance And bEndBalance Then
                    ' The column is renamed so that ResetTotalValue can find it by this name in
                    ' closing mode.
                    col.Name = "期末余额"
                    col.HeaderText = "期末余额"
                End If
            Next
        End With
        ' The key joins the form type with both flags, so each of the four modes keeps its own
        ' layout; TDefine2 saves under the same key.
        Dim name As String = Me.GetType.ToString & "_" & bType & "_" & bEndBalance
        DataGridSetting.DataGridSetting.Create().SettingDataGridView(name, "dg1", dg1)
    End Sub
    Private Sub RefreshData()
        Try
            ' Loads customer categories when bType is False and vendor categories otherwise; on an
            ' error the message is shown and the tree is left as it was.
            Dim coll1 As Model.Base.GradeBase.InfoCollection = getDWCColl(bType)
            Dim coll As Control.MyTreeView.GradeInfoCollection = ConvertData.Control.GradeInfo.toGradeInfos(coll1)
            TV.FillGradeInfo(coll, True)
        Catch ex As Exception
            myMsg(ex.Message, "提示")
        End Try
    End Sub
    Private Function getDWCColl(ByVal bType As Boolean) As Model.Base.GradeBase.InfoCollection
        Dim base As New BLL.Base.GradeBase
        Dim info As Model.Base.GradeBase.InfoCollection
        If Not bType Then
            info = base.getInfoCollection(Model.Constant.GradeBaseType.A02_客户分类)
        Else
            info = base.getInfoCollection(Model.Constant.GradeBaseType.A03_供应商分类)
        End If
        Return info
    End Function
    Private Sub frmBalance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IniToolStrip()
        IniDataGridViewColumn()
        RefreshData()
    End Sub
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
        ' Commits a cell still being edited, which raises CellEndEdit so the value is saved.
        dg1.EndEdit()
    End Sub
    Private Function getTable() As DataTable
        ' Before any tree node is selected, the grid holds the empty DataTable; callers first
        ' check RowCount > 0, which is zero until a node has bound a collection.
        Dim coll As Model.Base.CustomerVendor.InfoCollection = dg1.DataSource
        getTable = Common.ConvertData.toTable(coll, GetType(Model.Base.CustomerVendor.Info))
        With Model.Base.CustomerVendor.Info.PN
            PropertyName.PropertyName.ChangeDataColumnName(getTable.Columns, _
                Model.Base.CustomerVendor.Info.PN, Model.Base.CustomerVendor.Info.PM)
        End With
        With Model.Base.CustomerVendor.Info.PM
            If Not bType Then
                getTable.Columns(.A19_cDef1_DW).ColumnName = "客户自定义项1"
                getTable.Columns(.A20_cDef2_DW).ColumnName = "客户自定义项2"
                getTable.Columns(.A21_cDef3_DW).ColumnName = "客户自定义项3"
            ElseIf bType Then
                getTable.Columns(.A19_cDef1_DW).ColumnName = "供应商自定义项1"
                getTable.Columns(.A20_cDef2_DW).ColumnName = "供应商自定义项2"
                getTable.Columns(.A21_cDef3_DW).ColumnName = "供应商自定义项3"
            End If
            ' Names the balance column by mode, so printed and exported tables are labelled as
            ' opening or closing balance.
            getTable.Columns(.A18_iBalance).ColumnName = IIf(bEndBalance, "期末余额", "期初余额")
            Define.Define.ChangeDataColumnByDefine(getTable)
        End With
    End Function
#End Region
    Private Sub TS_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TS.ItemClicked
        ' Commits any pending cell edit first, so printing and exporting see the saved value and
        ' the updated total.
        dg1.EndEdit()
        Select Case e.ClickedItem.Name
            Case TS.T01_PrintPreview.Name
                ' The grid stays empty until a category node is selected.
                If dg1.RowCount = 0 Then
                    myMsg("没有数据", "提示")
                    Exit Sub
                End If
                Try
                    Dim ReportName As String = Me.GetType.ToString & "_" & bType & "_" & bEndBalance
                    Print.Preview.Begin(ReportName, Nothing, getTable)
                Catch ex As Exception
                    myMsg(ex.Message, "提示")
                End Try
            Case TS.T02_Export.Name
                If dg1.RowCount = 0 Then
                    myMsg("没有数据", "提示")
                    Exit Sub
                End If
                Try
                    ExportExcel.DataToExcel.toExcel(getTable)
                Catch ex As Exception
                    myMsg(ex.Message, "提示")
                End Try
            Case TS.TDefine1.Name
                dg1.SettingColumns()
            Case TS.TDefine2.Name
                Dim name As String = Me.GetType.ToString & "_" & bType & "_" & bEndBalance
                DataGridSetting.DataGridSetting.Create().SaveDataGridViewSetting(name, "dg1", dg1)
            Case TS.T20_Refresh.Name
                RefreshData()
            Case TS.T21_Exit.Name
                Me.Close()
        End Select
    End Sub

    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        Try
            ' The category code comes from the node text, and all customers or vendors are then
            ' filtered by that code.
            Dim Code As String = getCode(TV.SelectedNode.Text)
            Dim base As New BLL.Base.CustomerVendor
            Dim coll As Model.Base.CustomerVendor.InfoCollection
            If Not bType Then
                coll = base.getCustomers
            ElseIf bType Then
                coll = base.getVendors
            End If
            coll = coll.get_byDWCCodeLike(0, Code)
            ' In closing mode, each stored balance is replaced by the computed balance rounded to
            ' two decimals; these values are shown only, since the columns are read-only in this
            ' mode.
            If bEndBalance Then
                For Each mdl As Model.Base.CustomerVendor.Info In coll
                    mdl.A18_iBalance = base.Balance(mdl.A02_bType, mdl.A03_cDWCode)
                    mdl.A18_iBalance = Common.ConvertData.FormatNumber(mdl.A18_iBalance, 2, "")
                Next
            End If
            ' The total row goes into the same collection, so it is bound, printed and exported
            ' with the real rows.
            AddTotalRow(coll)
            dg1.DataSource = coll
        Catch ex As Exception
            myMsg(ex.Message, "提示")
        End Try
    End Sub
    ''' <summary>
    ''' The total row is marked only by the code 合计, which the edit handlers and ResetTotalValue
    ''' test for.
    ''' </summary>
    Private Sub AddTotalRow(ByVal mdls As Model.Base.CustomerVendor.InfoCollection)
        With Model.Base.CustomerVendor.Info.PN
            Dim _info As New Model.Base.CustomerVendor.Info
            _info.A03_cDWCode = "合计"
            _info.A18_iBalance = mdls.Total_byBalance
            mdls.Add(_info)
        End With
    End Sub
    Private Sub ResetTotalValue()
        With Model.Base.CustomerVendor.Info.PM
            Dim coll As Model.Base.CustomerVendor.InfoCollection = dg1.DataSource
            Dim colName As String = IIf(bEndBalance, "期末余额", .A18_iBalance)
            ' Expects the total row to be the last grid row; the code check below skips the update
            ' if it is not.
            Dim info As Model.Base.CustomerVendor.Info = dg1.Rows(dg1.RowCount - 1).DataBoundItem
            If info.A03_cDWCode = "合计" Then
                ' The total row is itself in the collection, so subtracting its old value removes
                ' it from the collection total. For example, rows of 100 and 50 give a total of
                ' 150; after 50 is edited to 80, the collection sum is 100 + 80 + 150 = 330, and
                ' 330 − 150 = 180.
                info.A18_iBalance = coll.Total_byBalance - info.A18_iBalance
                dg1.Rows(dg1.RowCount - 1).Cells(colName).Value = info.A18_iBalance
                dg1.RefreshRow(dg1.RowCount - 1)
            End If
        End With
    End Sub
    Private Sub dg1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dg1.CellBeginEdit
        Dim info As Model.Base.CustomerVendor.Info = dg1.CurrentRow.DataBoundItem
        ' The total row can never be edited; other rows are editable only when the business layer
        ' allows a balance change for that code.
        If info.A03_cDWCode = "合计" Then
            e.Cancel = True
            Exit Sub
        End If
        Dim base As New BLL.Base.CustomerVendor
        e.Cancel = Not base.CanChangeBalance(info.A02_bType, info.A03_cDWCode)
    End Sub
    Private Sub dg1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg1.CellEndEdit
        Dim info As Model.Base.CustomerVendor.Info = dg1.CurrentRow.DataBoundItem
        Dim base As New BLL.Base.CustomerVendor
        ' Each finished edit is written at once, then the total row is recomputed to match.
        base.UpdateInfo(info)
        ResetTotalValue()
    End Sub
End Class
