Imports System.Reflection

Namespace Common

    Public Class ConvertData

        ''' <summary>
        ''' A number; Nothing, DBNull and text that is no number give 0.
        ''' </summary>
        Public Shared Function todbl(ByVal value As Object) As Double
            If value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return 0
            Return CDbl(value)
        End Function

        ''' <summary>
        ''' A text; Nothing and DBNull give "". With bTrim the spaces at both ends go.
        ''' </summary>
        Public Shared Function tostr(ByVal value As Object, ByVal bTrim As Boolean) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return If(bTrim, CStr(value).Trim, CStr(value))
        End Function

        ''' <summary>
        ''' The value rounded to iDigits decimals, as text in the given .NET format ("" for the
        ''' shortest).
        ''' </summary>
        Public Shared Function FormatNumber(ByVal value As Double, ByVal iDigits As Integer, ByVal cFormat As String) As String
            Return Math.Round(value, iDigits, MidpointRounding.AwayFromZero).ToString(cFormat)
        End Function

        ''' <summary>
        ''' An empty table with a typed column for each public property of the type.
        ''' </summary>
        Public Shared Function toTable(ByVal type As Type) As DataTable
            Dim dt As New DataTable(type.Name)
            For Each p As PropertyInfo In type.GetProperties()
                dt.Columns.Add(p.Name, p.PropertyType)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The same table filled with a row for each item of the list.
        ''' </summary>
        Public Shared Function toTable(ByVal list As IEnumerable, ByVal type As Type) As DataTable
            Dim dt As DataTable = toTable(type)
            For Each item As Object In list
                Dim r As DataRow = dt.NewRow
                For Each p As PropertyInfo In type.GetProperties()
                    r(p.Name) = If(p.GetValue(item, Nothing), DBNull.Value)
                Next
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        Public Class Control
            Public Class GradeInfo

                ''' <summary>
                ''' The class list as the class tree takes it.
                ''' </summary>
                Public Shared Function toGradeInfos(ByVal infos As Model.Base.GradeBase.InfoCollection) As Global.Control.MyTreeView.GradeInfoCollection
                    Dim coll As New Global.Control.MyTreeView.GradeInfoCollection
                    For Each info As Model.Base.GradeBase.Info In infos
                        coll.Add(New Global.Control.MyTreeView.GradeInfo With {.Code = info.A01_cCode, .Name = info.A02_cName})
                    Next
                    Return coll
                End Function

            End Class
        End Class

    End Class

End Namespace
