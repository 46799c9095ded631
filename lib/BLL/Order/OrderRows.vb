Imports DAL

Namespace BLL.Order

    Friend Class OrderRows

        ''' <summary>
        ''' The unit's documents in one table, in date order: those the Select filter cSql picks,
        ''' and of type cVouchType where that is given.
        ''' </summary>
        Friend Shared Function getRows(ByVal table As String, ByVal cSql As String, ByVal cDWCode As String, _
                                       Optional ByVal cVouchType As String = Nothing) As List(Of DataRow)
            Dim rows As New List(Of DataRow)
            For Each r As DataRow In DataFile.Table(table).Select(cSql, "dDate")
                If r("cDWCode") = cDWCode And (cVouchType Is Nothing OrElse r("cVouchType") = cVouchType) Then rows.Add(r)
            Next
            Return rows
        End Function

    End Class

End Namespace
