Imports GalvaVik.Designer

Namespace DesignerUI

    ''' <summary>
    ''' One row of the menu configuration step: a check box that selects the row, the menu text and the
    ''' page it leads to. Checking the box raises RowGotSelected, a click on the texts RowGotClicked, and
    ''' the Enter key GotEnterKey.
    ''' </summary>
    Public Class MenuItemRow
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' RowGotSelected fires only when the box turns checked; unchecking raises nothing.
        ''' </summary>
        Public Event RowGotSelected(ByVal row As MenuItemRow)
        Public Event RowGotClicked(ByVal row As MenuItemRow)
        Public Event GotEnterKey(ByVal row As MenuItemRow)

        Private WithEvents cbxSelected As New CheckBox
        Private WithEvents lblMenuText As New Label
        Private WithEvents lblRedirectURL As New Label

        Private _menuProps As MenuProperties
        Private _rowIndex As Integer

        ''' <summary>
        ''' The row is 480 by 22 pixels: the box sits at the left, the menu text fills 26 to 206 and
        ''' the target page 210 to 476, both labels ending long text with an ellipsis.
        ''' </summary>
        Public Sub New(ByVal menuProps As MenuProperties, ByVal rowIndex As Integer)
            MyBase.New()
            _rowIndex = rowIndex
            Me.Size = New Size(480, 22)
            cbxSelected.Location = New Point(4, 2)
            cbxSelected.Size = New Size(18, 18)
            lblMenuText.Location = New Point(26, 4)
            lblMenuText.Size = New Size(180, 16)
            lblMenuText.AutoEllipsis = True
            lblRedirectURL.Location = New Point(210, 4)
            lblRedirectURL.Size = New Size(266, 16)
            lblRedirectURL.AutoEllipsis = True
            Me.Controls.AddRange(New Control() {cbxSelected, lblMenuText, lblRedirectURL})
            ' The box starts unchecked, so the Checked = False in InitializeUI changes nothing
            ' here and construction raises no event.
            InitializeUI(menuProps)
        End Sub

        ''' <summary>Shows the given menu entry in the row and unchecks it.</summary>
        Public Sub InitializeUI(ByVal menuProps As MenuProperties)
            ' A later call reuses the row for another entry; if the row was checked, unchecking it
            ' raises CheckedChanged but, by the handler below, no RowGotSelected.
            _menuProps = menuProps
            lblMenuText.Text = menuProps.MenuText
            lblRedirectURL.Text = menuProps.RedirectURL
            cbxSelected.Checked = False
        End Sub

        Public ReadOnly Property MenuProps() As MenuProperties
            Get
                Return _menuProps
            End Get
        End Property

        ''' <summary>The row's place in the menu list.</summary>
        Public Property RowIndex() As Integer
            Get
                Return _rowIndex
            End Get
            Set(ByVal value As Integer)
                _rowIndex = value
            End Set
        End Property

        Public Property Selected() As Boolean
            Get
                Return cbxSelected.Checked
            End Get
            Set(ByVal value As Boolean)
                ' Setting True in code on an unchecked row raises RowGotSelected just as a user
                ' click would.
                cbxSelected.Checked = value
            End Set
        End Property

        Private Sub cbxSelected_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxSelected.CheckedChanged
            If cbxSelected.Checked Then RaiseEvent RowGotSelected(Me)
        End Sub

        ''' <summary>
        ''' One handler serves both labels; a click on the check box itself raises no RowGotClicked,
        ''' only RowGotSelected when it checks the box.
        ''' </summary>
        Private Sub Text_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblMenuText.Click, lblRedirectURL.Click
            RaiseEvent RowGotClicked(Me)
        End Sub

        ''' <summary>
        ''' Enter pressed while focus is anywhere inside the row becomes GotEnterKey; returning True
        ''' marks the key handled, so it is not processed further, for example as the form's dialog
        ''' key.
        ''' </summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If keyData = Keys.Enter Then
                RaiseEvent GotEnterKey(Me)
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

    End Class

End Namespace
