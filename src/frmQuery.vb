' Collects a date range and one or two customer or vendor codes for a query, then returns them to
' the caller as OK. The constructor sets bType, whose setter relabels the first code box and
' attaches chooser handlers to both code boxes. Load fills the current month into empty dates, and
' OK checks the required fields before closing. The caller reads the four public properties
' afterwards.
Imports Common
Imports Control.TextBoxType
Imports PropertyName
Imports System.Windows.Forms.DialogResult


Friend Class frmQuery

    Public Sub New(ByVal bType As Boolean)

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' Must follow InitializeComponent because the setter touches the code boxes.
        Me.bType = bType
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub


    Private Property bType() As Boolean

        Set(ByVal value As Boolean)
            _bType = value

            ' bType already returns the new value here, because _bType was assigned on the line
            ' above.
            txtDWCode1.Caption = IIf(bType, "供 应 商", "客    户")
            ChooseForm.Base.CustomerVendor.addHandlers(txtDWCode1, ChooseForm.ShowWay.One_One, value, False)
            ChooseForm.Base.CustomerVendor.addHandlers(txtDWCode2, ChooseForm.ShowWay.One_One, value, False)

        End Set

        Get
            Return _bType

        End Get

    End Property
    Private _bType As Boolean

    Public ReadOnly Property dDate1() As Date

        Get
            ' Text that does not parse as a date falls back to today rather than failing.
            Return If(IsDate(txtDate1.Text), CDate(txtDate1.Text), Now.Date)
        End Get

    End Property

    Public ReadOnly Property dDate2() As Date

        Get
            Return If(IsDate(txtDate2.Text), CDate(txtDate2.Text), Now.Date)
        End Get

    End Property

    Public ReadOnly Property cDWCode1() As String

        Get
            Return txtDWCode1.Text
        End Get

    End Property

    Public ReadOnly Property cDWCode2() As String

        Get
            Return txtDWCode2.Text
        End Get

    End Property

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If (txtDate1.Text = "" Or txtDate2.Text = "") Then
            myMsg("期间必填", "提示")
            ' Setting None keeps the dialog open, so the user can correct the field.
            Me.DialogResult = None
            Exit Sub

        End If

        ' The first code is required only when the second box is hidden, meaning a single-code
        ' query.
        If Not txtDWCode2.Visible And txtDWCode1.Text = "" Then
            myMsg("[" & txtDWCode1.Caption & "]必填", "提示")
            Me.DialogResult = None
            Exit Sub

        End If

        Me.DialogResult = OK
        Me.Close()

    End Sub

    Private Sub frmQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If txtDate1.Text = "" Or txtDate2.Text = "" Then

            ' The month is not zero-padded, so March gives "-3-01"; February of a non-leap year
            ' ends at 28.
            txtDate1.Text = Now.Year & "-" & Now.Month & "-01"
            txtDate2.Text = Now.Year & "-" & Now.Month & "-" & System.DateTime.DaysInMonth(Now.Year, Now.Month)
        End If

    End Sub

    Private Sub txtDWCode2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDWCode2.VisibleChanged

        ' Blue marks the first code as required, matching the check in btnOK_Click.
        txtDWCode1.CaptionColor = IIf(txtDWCode2.Visible, Color.Black, Color.Blue)

    End Sub

End Class
