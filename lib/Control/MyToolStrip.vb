Namespace Control

    ''' <summary>
    ''' The forms' tool strip: every button hidden until a form shows it. A click raises
    ''' ItemClicked with the button, whose Name the forms compare.
    ''' </summary>
    Public Class MyToolStrip
        Inherits ToolStrip

        ''' <summary>
        ''' Held by State; nothing in this class reads it.
        ''' </summary>
        Public Enum ToolStripState
            LeftClosed
            按钮
            默认
        End Enum

        ''' <summary>
        ''' These initializers run after MyBase.New, in declaration order, so each button is added
        ''' to Items in the order of these fields.
        ''' </summary>
        Public ReadOnly T01_PrintPreview As ToolStripButton = AddButton("T01_PrintPreview", "打印预览")
        Public ReadOnly T02_Export As ToolStripButton = AddButton("T02_Export", "导出")
        Public ReadOnly T13_Filter As ToolStripButton = AddButton("T13_Filter", "过滤")
        ''' <summary>
        ''' The two TDefine buttons start with empty text.
        ''' </summary>
        Public ReadOnly TDefine1 As ToolStripButton = AddButton("TDefine1", "")
        Public ReadOnly TDefine2 As ToolStripButton = AddButton("TDefine2", "")
        Public ReadOnly T20_Refresh As ToolStripButton = AddButton("T20_Refresh", "刷新")
        Public ReadOnly T21_Exit As ToolStripButton = AddButton("T21_Exit", "退出")

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Checked, Closed and State are only stored; nothing in this class reads them.
        ''' </summary>
        Public Property Checked() As Boolean
        Public Property Closed() As Boolean
        Public Property State() As ToolStripState

        Private Function AddButton(ByVal name As String, ByVal text As String) As ToolStripButton
            Dim item As New ToolStripButton(text) With {.Name = name, .Visible = False}
            Items.Add(item)
            Return item
        End Function
    End Class

End Namespace
