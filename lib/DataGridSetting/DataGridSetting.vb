Imports DAL

Namespace DataGridSetting

    ''' <summary>
    ''' Grid layouts (column order, width, visibility), kept in the data file under a form key
    ''' and a grid name.
    ''' </summary>
    Public Class DataGridSetting

        ''' <summary>
        ''' Returns a new instance on each call. The class keeps no state of its own, so every
        ''' instance reads and writes the same GridSetting table.
        ''' </summary>
        Public Shared Function Create() As DataGridSetting
            Return New DataGridSetting
        End Function

        ''' <summary>
        ''' Saving replaces the stored layout rather than merging into it. All rows for this form
        ''' key and grid name are removed first, then one row is added per current column, so a
        ''' column no longer in the grid leaves no stale row.
        ''' </summary>
        Public Sub SaveDataGridViewSetting(ByVal cFormKey As String, ByVal cGridName As String, ByVal grid As DataGridView)
            Dim dt As DataTable = DataFile.Table("GridSetting")
            ' getRows builds its own list, so removing rows from the table inside this loop does
            ' not disturb the enumeration.
            For Each r As DataRow In getRows(cFormKey, cGridName)
                dt.Rows.Remove(r)
            Next
            For Each col As DataGridViewColumn In grid.Columns
                dt.Rows.Add(cFormKey, cGridName, col.Name, col.DisplayIndex, col.Width, col.Visible)
            Next
            DataFile.Save()
        End Sub

        ''' <summary>
        ''' Applies the stored layout, where there is one, to the columns that still exist.
        ''' </summary>
        Public Sub SettingDataGridView(ByVal cFormKey As String, ByVal cGridName As String, ByVal grid As DataGridView)
            Dim rows As List(Of DataRow) = getRows(cFormKey, cGridName)
            ' Display indexes are applied in ascending order so that a later assignment does not
            ' shift columns already placed. Math.Min clamps a stale index: a stored 7 on a grid
            ' that now has 5 columns becomes 4.
            rows.Sort(Function(a, b) CInt(a("iIndex")).CompareTo(b("iIndex")))
            For Each r As DataRow In rows
                If Not grid.Columns.Contains(r("cColumn")) Then Continue For
                With grid.Columns(r("cColumn"))
                    .Width = r("iWidth")
                    .Visible = r("bVisible")
                    .DisplayIndex = Math.Min(r("iIndex"), grid.Columns.Count - 1)
                End With
            Next
        End Sub

        Private Function getRows(ByVal cFormKey As String, ByVal cGridName As String) As List(Of DataRow)
            Dim rows As New List(Of DataRow)
            For Each r As DataRow In DataFile.Table("GridSetting").Rows
                ' Both comparisons are always evaluated, and matches come back in table order.
                ' With no match the list is empty, and SettingDataGridView then leaves the grid
                ' untouched.
                If r("cFormKey") = cFormKey And r("cGridName") = cGridName Then rows.Add(r)
            Next
            Return rows
        End Function

    End Class

End Namespace
