' Rewrites one numeric cell for display: a value read as zero becomes DBNull so the cell shows
' blank, and any other value goes through FormatNumber with two places.
Imports BLL
Imports Common
Friend Class Functions

    Public Shared Sub FormatDataTableItem(ByVal dr As DataRow, ByVal ColumnName As String)
        Try
            If Common.ConvertData.todbl(dr(ColumnName)) = 0 Then
                dr(ColumnName) = DBNull.Value
            Else
                dr(ColumnName) = Common.ConvertData.FormatNumber(Common.ConvertData.todbl(dr(ColumnName)), 2, "0.00")
            End If
        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub

End Class
