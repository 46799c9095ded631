Namespace ChooseForm

    Public Enum ShowWay
        One_One
    End Enum

End Namespace

Namespace ChooseForm.Base

    ''' <summary>
    ''' The lookup of customers or suppliers behind a code box.
    ''' </summary>
    Public Class CustomerVendor

        ''' <summary>
        ''' A double-click in the box lists the customers (bType False) or suppliers (True) with
        ''' code and name; the one chosen puts its code into the box. way and bMulti are as the
        ''' forms pass them (One_One, False): one code into one box.
        ''' </summary>
        Public Shared Sub addHandlers(ByVal box As Control.MyTextBox, ByVal way As ShowWay, ByVal bType As Boolean, ByVal bMulti As Boolean)
            AddHandler box.DoubleClick, Sub() Choose(box, bType)
        End Sub

        Private Shared Sub Choose(ByVal box As Control.MyTextBox, ByVal bType As Boolean)
            Dim bll As New BLL.Base.CustomerVendor
            Using frm As New Form With {.Text = IIf(bType, "选择供应商", "选择客户"), .ClientSize = New Size(360, 300), _
                                        .StartPosition = FormStartPosition.CenterParent}
                Dim grid As New DataGridView With {.Name = "dg1", .Dock = DockStyle.Fill, .ReadOnly = True, _
                    .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False}
                grid.Columns.Add("cDWCode", "编码")
                grid.Columns.Add("cDWName", "名称")
                For Each info As Model.Base.CustomerVendor.Info In If(bType, bll.getVendors, bll.getCustomers)
                    grid.Rows.Add(info.A03_cDWCode, info.A04_cDWName)
                Next
                Dim btnOK As New Button With {.Name = "btnOK", .Text = "确定", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
                AddHandler grid.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then frm.DialogResult = DialogResult.OK
                frm.Controls.Add(grid)
                frm.Controls.Add(btnOK)
                frm.AcceptButton = btnOK
                If frm.ShowDialog() = DialogResult.OK AndAlso grid.CurrentRow IsNot Nothing Then
                    box.Text = grid.CurrentRow.Cells(0).Value
                End If
            End Using
        End Sub

    End Class

End Namespace
