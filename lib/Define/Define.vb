Namespace Define

    ''' <summary>
    ''' The captions the data file's Define table gives the custom-field columns
    ''' (客户自定义项1-3, 供应商自定义项1-3).
    ''' </summary>
    Public Class Define

        ''' <summary>
        ''' Each grid column named after a custom field gets its defined caption as header text.
        ''' </summary>
        Public Shared Sub ChangeDataGridViewColumnByDefine(ByVal grid As DataGridView)
            For Each col As DataGridViewColumn In grid.Columns
                Dim cCaption As String = getCaption(col.Name)
                If cCaption <> "" Then col.HeaderText = cCaption
            Next
        End Sub

        ''' <summary>
        ''' Each table column named after a custom field is renamed to its defined caption.
        ''' </summary>
        Public Shared Sub ChangeDataColumnByDefine(ByVal table As DataTable)
            For Each col As DataColumn In table.Columns
                Dim cCaption As String = getCaption(col.ColumnName)
                If cCaption <> "" Then col.ColumnName = cCaption
            Next
        End Sub

        Private Shared Function getCaption(ByVal cField As String) As String
            For Each r As DataRow In DAL.DataFile.Table("Define").Rows
                If r("cField") = cField Then Return r("cCaption")
            Next
            Return ""
        End Function

    End Class

End Namespace
