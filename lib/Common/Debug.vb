Namespace Common

    Public Module Debug

        ''' <summary>
        ''' Shows a message to the user.
        ''' </summary>
        Public Sub myMsg(ByVal message As String, ByVal title As String)
            MessageBox.Show(message, title)
        End Sub

    End Module

End Namespace
