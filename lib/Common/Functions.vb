Namespace Common

    Public Class Functions

        ''' <summary>
        ''' The code in a class tree node's text "[code]name"; "" when there is none.
        ''' </summary>
        Public Shared Function getCode(ByVal cText As String) As String
            If Not cText.StartsWith("[") OrElse cText.IndexOf("]") < 0 Then Return ""
            Return cText.Substring(1, cText.IndexOf("]") - 1)
        End Function

    End Class

End Namespace
