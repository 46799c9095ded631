Namespace Common

    ''' <summary>
    ''' Conditions on the properties of list items, as ListHelper.Filter applies them.
    ''' </summary>
    Public Class Queryer
        Private ReadOnly conditions As New List(Of String())

        ''' <summary>
        ''' Adds "field operator value" (operator &gt;=, &lt;= or =, compared as text); with
        ''' bSkipEmpty an empty value adds no condition.
        ''' </summary>
        Public Sub Append(ByVal field As String, ByVal [operator] As String, ByVal value As String, ByVal bSkipEmpty As Boolean)
            If bSkipEmpty And value = "" Then Exit Sub
            conditions.Add({field, [operator], value})
        End Sub

        ''' <summary>
        ''' True for an item that meets every condition.
        ''' </summary>
        Public ReadOnly Property Filter() As Predicate(Of Object)
            Get
                Return Function(item)
                           For Each c As String() In conditions
                               Dim i As Integer = String.CompareOrdinal(CStr(CallByName(item, c(0), CallType.Get)), c(2))
                               Select Case c(1)
                                   Case ">=" : If i < 0 Then Return False
                                   Case "<=" : If i > 0 Then Return False
                                   Case Else : If i <> 0 Then Return False
                               End Select
                           Next
                           Return True
                       End Function
            End Get
        End Property
    End Class

    Public Class ListHelper

        ''' <summary>
        ''' Removes from the list the items that fail the filter.
        ''' </summary>
        Public Shared Sub Filter(ByVal list As IList, ByVal filter As Predicate(Of Object))
            For i As Integer = list.Count - 1 To 0 Step -1
                If Not filter(list(i)) Then list.RemoveAt(i)
            Next
        End Sub

    End Class

End Namespace
