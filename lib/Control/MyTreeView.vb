Namespace Control

    ''' <summary>
    ''' The class tree. Each node's text is "[code]name", which Common.Functions.getCode reads
    ''' the code back from.
    ''' </summary>
    Public Class MyTreeView
        Inherits TreeView

        Public Class GradeInfo
            Public Property Code As String = ""
            Public Property Name As String = ""
        End Class

        Public Class GradeInfoCollection
            Inherits List(Of GradeInfo)
        End Class

        ''' <summary>
        ''' Fills the tree with the classes nested by their codes: a code's parent is the longest
        ''' other code it starts with. With bRoot they hang under one node "全部" that has no code.
        ''' </summary>
        Public Sub FillGradeInfo(ByVal infos As GradeInfoCollection, ByVal bRoot As Boolean)
            Nodes.Clear()
            Dim root As TreeNodeCollection = Nodes
            If bRoot Then root = Nodes.Add("全部").Nodes
            Dim sorted As New List(Of GradeInfo)(infos)
            sorted.Sort(Function(a, b) String.CompareOrdinal(a.Code, b.Code))
            Dim added As New List(Of KeyValuePair(Of String, TreeNode))
            For Each info As GradeInfo In sorted
                Dim parent As TreeNodeCollection = root, iLen As Integer = -1
                For Each p As KeyValuePair(Of String, TreeNode) In added
                    If p.Key.Length > iLen And p.Key <> info.Code And info.Code.StartsWith(p.Key) Then
                        parent = p.Value.Nodes : iLen = p.Key.Length
                    End If
                Next
                added.Add(New KeyValuePair(Of String, TreeNode)(info.Code, parent.Add("[" & info.Code & "]" & info.Name)))
            Next
            ExpandAll()
        End Sub
    End Class

End Namespace
