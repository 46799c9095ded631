Imports System.Reflection

Namespace PropertyName

    ''' <summary>
    ''' Renames columns by a model's property-name objects: PN holds each property's name, PM its
    ''' caption, member by member.
    ''' </summary>
    Public Class PropertyName

        ''' <summary>
        ''' Each column named after a member's value in PN is renamed to that member's value in PM.
        ''' </summary>
        Public Shared Sub ChangeDataGridViewColumnName(ByVal columns As DataGridViewColumnCollection, ByVal PN As Object, ByVal PM As Object)
            For Each pair As String() In Pairs(PN, PM)
                If columns.Contains(pair(0)) Then columns(pair(0)).Name = pair(1)
            Next
        End Sub

        Public Shared Sub ChangeDataColumnName(ByVal columns As DataColumnCollection, ByVal PN As Object, ByVal PM As Object)
            For Each pair As String() In Pairs(PN, PM)
                If columns.Contains(pair(0)) Then columns(pair(0)).ColumnName = pair(1)
            Next
        End Sub

        ''' <summary>
        ''' Each column named after a member's value in PN gets that member's value in PM as its
        ''' header text.
        ''' </summary>
        Public Shared Sub ChangeDataGridViewColumnHeader(ByVal columns As DataGridViewColumnCollection, ByVal PN As Object, ByVal PM As Object)
            For Each pair As String() In Pairs(PN, PM)
                If columns.Contains(pair(0)) Then columns(pair(0)).HeaderText = pair(1)
            Next
        End Sub

        Private Shared Function Pairs(ByVal PN As Object, ByVal PM As Object) As List(Of String())
            Dim list As New List(Of String())
            For Each f As FieldInfo In PN.GetType.GetFields()
                list.Add({CStr(f.GetValue(PN)), CStr(f.GetValue(PM))})
            Next
            Return list
        End Function

    End Class

End Namespace
