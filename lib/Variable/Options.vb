Imports Model.Constant

Namespace Variable

    ''' <summary>
    ''' Which trade document makes receivables: the option YSSourceOrder in the data file holds
    ''' the delivery note's type code, else sales invoices do.
    ''' </summary>
    Public Class YSOption
        Public Shared ReadOnly Property YSSourceOrder() As String
            Get
                Return SourceOrder("YSSourceOrder", VouchType.A04_发货单, VouchType.A05_销售发票)
            End Get
        End Property

        ''' <summary>
        ''' A DataTable.Select filter on the document type: cOther when the option names it, else
        ''' cDefault.
        ''' </summary>
        Friend Shared Function SourceOrder(ByVal cOption As String, ByVal cOther As String, ByVal cDefault As String) As String
            Return "cVouchType='" & IIf(DAL.DataFile.getOption(cOption) = cOther, cOther, cDefault) & "'"
        End Function
    End Class

    ''' <summary>
    ''' Which trade document makes payables: the option YFSourceOrder in the data file holds the
    ''' purchase receipt's type code, else purchase invoices do.
    ''' </summary>
    Public Class YFOption
        Public Shared ReadOnly Property YFSourceOrder() As String
            Get
                Return YSOption.SourceOrder("YFSourceOrder", VouchType.A06_采购入库单, VouchType.A02_采购发票)
            End Get
        End Property
    End Class

End Namespace
