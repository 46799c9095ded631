Namespace Model.Base.CustomerVendor

    ''' <summary>
    ''' A customer (A02_bType False) or supplier (True).
    ''' </summary>
    Public Class Info
        Public Property A01_Id As Integer
        Public Property A02_bType As Boolean
        Public Property A03_cDWCode As String = ""
        Public Property A04_cDWName As String = ""
        Public Property A05_cDWAbbName As String = ""
        Public Property A06_cDWCCode As String = ""
        Public Property A07_cDWCName As String = ""
        Public Property A18_iBalance As Double
        Public Property A19_cDef1_DW As String = ""
        Public Property A20_cDef2_DW As String = ""
        Public Property A21_cDef3_DW As String = ""

        ''' <summary>
        ''' One text per property: its name in PN, its caption in PM.
        ''' </summary>
        Public Class PropertyName
            Public A01_Id, A02_bType, A03_cDWCode, A04_cDWName, A05_cDWAbbName, A06_cDWCCode, _
                A07_cDWCName, A18_iBalance, A19_cDef1_DW, A20_cDef2_DW, A21_cDef3_DW As String
        End Class

        Public Shared ReadOnly PN As New PropertyName With { _
            .A01_Id = "A01_Id", .A02_bType = "A02_bType", .A03_cDWCode = "A03_cDWCode", _
            .A04_cDWName = "A04_cDWName", .A05_cDWAbbName = "A05_cDWAbbName", .A06_cDWCCode = "A06_cDWCCode", _
            .A07_cDWCName = "A07_cDWCName", .A18_iBalance = "A18_iBalance", .A19_cDef1_DW = "A19_cDef1_DW", _
            .A20_cDef2_DW = "A20_cDef2_DW", .A21_cDef3_DW = "A21_cDef3_DW"}

        Public Shared ReadOnly PM As New PropertyName With { _
            .A01_Id = "ID", .A02_bType = "类型", .A03_cDWCode = "编码", _
            .A04_cDWName = "名称", .A05_cDWAbbName = "简称", .A06_cDWCCode = "分类编码", _
            .A07_cDWCName = "分类名称", .A18_iBalance = "期初余额", .A19_cDef1_DW = "自定义项1", _
            .A20_cDef2_DW = "自定义项2", .A21_cDef3_DW = "自定义项3"}
    End Class

    Public Class InfoCollection
        Inherits List(Of Info)

        ''' <summary>
        ''' The units whose class code holds cDWCCode from position iStart on (0: starts with it);
        ''' an empty code gives all.
        ''' </summary>
        Public Function get_byDWCCodeLike(ByVal iStart As Integer, ByVal cDWCCode As String) As InfoCollection
            Dim coll As New InfoCollection
            For Each info As Info In Me
                If Mid(info.A06_cDWCCode, iStart + 1, Len(cDWCCode)) = cDWCCode Then coll.Add(info)
            Next
            Return coll
        End Function

        ''' <summary>
        ''' The sum of A18_iBalance over every item.
        ''' </summary>
        Public ReadOnly Property Total_byBalance() As Double
            Get
                Dim d As Double
                For Each info As Info In Me
                    d += info.A18_iBalance
                Next
                Return d
            End Get
        End Property
    End Class

End Namespace
