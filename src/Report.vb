''' <summary>
''' Maps each Forms member to a new report window: the first four members open customer-side forms
''' and the last four open supplier-side ones, and only the latter pass True as the first
''' constructor argument.
''' </summary>
Public Enum Forms
    A01客户期初余额
    A02应收帐簿
    A03客户往来明细帐
    A04客户余额
    A05供应商期初余额
    A06应付帐簿
    A07供应商往来明细帐
    A08供应商余额
End Enum
Public Class Report

    Public Shared Function CreateForm(ByVal FormId As Forms) As Form
        Select Case FormId
            Case Forms.A01客户期初余额
                Return New frmBalance(False, False)
            Case Forms.A02应收帐簿
                Return New frmSum(False)
            Case Forms.A03客户往来明细帐
                Return New frmDetail(False)
            Case Forms.A04客户余额
                Return New frmBalance(False, True)
            Case Forms.A05供应商期初余额
                Return New frmBalance(True, False)
            Case Forms.A06应付帐簿
                Return New frmSum(True)
            Case Forms.A07供应商往来明细帐
                Return New frmDetail(True)
            Case Forms.A08供应商余额
                Return New frmBalance(True, True)
            ' No member reaches here; an unmatched value would make the function return Nothing.
            Case Else
        End Select
    End Function

End Class
