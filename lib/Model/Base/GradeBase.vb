Namespace Model.Base.GradeBase

    ''' <summary>
    ''' A customer or supplier class.
    ''' </summary>
    Public Class Info
        Public Property A01_cCode As String = ""
        Public Property A02_cName As String = ""
    End Class

    Public Class InfoCollection
        Inherits List(Of Info)
    End Class

End Namespace
