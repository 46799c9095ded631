Namespace Control

    ''' <summary>
    ''' The forms' grid: no blank new-row line, and a dialog that sets which columns show and
    ''' their order.
    ''' </summary>
    Public Class MyDataGridView
        Inherits DataGridView

        Public Sub New()
            AllowUserToAddRows = False
        End Sub

        ''' <summary>
        ''' With AutoGenerateColumns off a grid keeps the columns it has when it is bound anew, as the
        ''' forms expect; Mono's grid drops generated columns at every binding, so bound ones become plain
        ''' columns here.
        ''' </summary>
        Protected Overrides Sub OnAutoGenerateColumnsChanged(ByVal e As EventArgs)
            MyBase.OnAutoGenerateColumnsChanged(e)
            If AutoGenerateColumns Then Exit Sub
            For i As Integer = 0 To Columns.Count - 1
                Dim col As DataGridViewColumn = Columns(i)
                If Not col.IsDataBound Then Continue For
                Dim copy As DataGridViewColumn = Activator.CreateInstance(col.GetType)
                copy.Name = col.Name
                copy.HeaderText = col.HeaderText
                copy.DataPropertyName = col.DataPropertyName
                copy.ValueType = col.ValueType
                Columns.RemoveAt(i)
                Columns.Insert(i, copy)
            Next
        End Sub

        ''' <summary>
        ''' Redraws the row, after its bound item changed.
        ''' </summary>
        Public Sub RefreshRow(ByVal iRow As Integer)
            InvalidateRow(iRow)
        End Sub

        ''' <summary>
        ''' Lists the columns in display order; the user ticks those to show and moves them up
        ''' or down. OK applies the list.
        ''' </summary>
        Public Sub SettingColumns()
            Dim cols As New List(Of DataGridViewColumn)(Columns.Cast(Of DataGridViewColumn))
            cols.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            For Each col As DataGridViewColumn In cols
                list.Items.Add(col.HeaderText, col.Visible)
            Next
            Using frm As New Form With {.Text = "设置表格", .ClientSize = New Size(260, 320), _
                                        .StartPosition = FormStartPosition.CenterParent}
                Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
                Dim btnUp As New Button With {.Name = "btnUp", .Text = "上移", .Width = 55}
                Dim btnDown As New Button With {.Name = "btnDown", .Text = "下移", .Width = 55}
                Dim btnOK As New Button With {.Name = "btnOK", .Text = "确定", .Width = 55, .DialogResult = DialogResult.OK}
                Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "取消", .Width = 55, .DialogResult = DialogResult.Cancel}
                AddHandler btnUp.Click, Sub() MoveItem(list, cols, -1)
                AddHandler btnDown.Click, Sub() MoveItem(list, cols, 1)
                panel.Controls.AddRange({btnUp, btnDown, btnOK, btnCancel})
                frm.Controls.Add(list)
                frm.Controls.Add(panel)
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel
                If frm.ShowDialog() <> DialogResult.OK Then Exit Sub
            End Using
            For i As Integer = 0 To cols.Count - 1
                cols(i).DisplayIndex = i
                cols(i).Visible = list.GetItemChecked(i)
            Next
        End Sub

        ''' <summary>
        ''' Moves the selected item, and its column in cols, by one place.
        ''' </summary>
        Private Shared Sub MoveItem(ByVal list As CheckedListBox, ByVal cols As List(Of DataGridViewColumn), ByVal iStep As Integer)
            Dim i As Integer = list.SelectedIndex
            If i < 0 OrElse i + iStep < 0 OrElse i + iStep >= list.Items.Count Then Exit Sub
            Dim text As Object = list.Items(i), bChecked As Boolean = list.GetItemChecked(i)
            list.Items.RemoveAt(i)
            list.Items.Insert(i + iStep, text)
            list.SetItemChecked(i + iStep, bChecked)
            list.SelectedIndex = i + iStep
            Dim col As DataGridViewColumn = cols(i)
            cols.RemoveAt(i)
            cols.Insert(i + iStep, col)
        End Sub
    End Class

End Namespace
