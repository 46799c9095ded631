Namespace Control

    ''' <summary>
    ''' Held in MyTextBox.TextBoxType; nothing in this control acts on it.
    ''' </summary>
    Public Enum TextBoxType
        Code_DWCode
        DateMonth
    End Enum

    ''' <summary>
    ''' A caption label beside a text box. Text is the box's text; a double-click in the box
    ''' raises DoubleClick.
    ''' </summary>
    Public Class MyTextBox
        Inherits UserControl

        ''' <summary>
        ''' AutoSize with left docking lets the caption take just its own width, and the text box
        ''' fills the rest.
        ''' </summary>
        Private ReadOnly lbl As New Label With {.AutoSize = True, .Dock = DockStyle.Left, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly txt As New TextBox With {.Dock = DockStyle.Fill}

        Public Sub New()
            ' Docking handles the last-added control first, so the label claims its left strip
            ' before the box fills the rest.
            Controls.Add(txt)
            Controls.Add(lbl)
            ' Raises the inner box's double-click as this control's DoubleClick, which
            ' ChooseForm.Base.CustomerVendor.addHandlers subscribes to.
            AddHandler txt.DoubleClick, Sub(s, e) OnDoubleClick(e)
        End Sub

        Public Property Caption() As String
            Get
                Return lbl.Text
            End Get
            Set(ByVal value As String)
                lbl.Text = value
            End Set
        End Property

        Public Property CaptionColor() As Color
            Get
                Return lbl.ForeColor
            End Get
            Set(ByVal value As Color)
                lbl.ForeColor = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes go to the inner box and not to the UserControl's own text; the lookup
        ''' writes the chosen code through this property.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return txt.Text
            End Get
            Set(ByVal value As String)
                txt.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Only stored; no member of this control reads or sets it.
        ''' </summary>
        Public Property Value() As Object

        Public Property TextBoxType() As TextBoxType

        ''' <summary>
        ''' Shadows hides the base property instead of overriding it, so only a caller typed as
        ''' MyTextBox reaches the inner box's border.
        ''' </summary>
        Public Shadows Property BorderStyle() As BorderStyle
            Get
                Return txt.BorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                txt.BorderStyle = value
            End Set
        End Property

        Public Property PasswordChar() As Char
            Get
                Return txt.PasswordChar
            End Get
            Set(ByVal value As Char)
                txt.PasswordChar = value
            End Set
        End Property

        Public Property SelectionStart() As Integer
            Get
                Return txt.SelectionStart
            End Get
            Set(ByVal value As Integer)
                txt.SelectionStart = value
            End Set
        End Property
    End Class

End Namespace
