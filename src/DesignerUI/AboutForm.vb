' Code-behind for the About dialog. After the designer-generated controls are built, the
' constructor calls InitLicenseKey and wires the FormClosed and Load handlers. Each link label
' opens a fixed site page through WebBrowserUtils.Browse while a wait cursor shows, and F1 with no
' modifier calls HelpLauncher.ShowHelp(False, 1).
Namespace DesignerUI
    Partial Friend Class AboutForm

        Friend Sub New()

            'This call is required by the Windows Form Designer.
            MyBase.New()
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.InitLicenseKey()

            AddHandler FormClosed, AddressOf AboutForm_FormClosed
            AddHandler Load, AddressOf AboutForm_Load
        End Sub

#Region "Help"

        Private Sub GalvaVikUrlLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles GalvaVikUrlLink.LinkClicked
            ' The current cursor is saved so it can be put back once the browser has been
            ' launched.
            Dim crs As Cursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            Dim url As String = "http://www.galvavik.example/"
            WebBrowserUtils.Browse(url)
            Cursor.Current = crs
        End Sub

        Private Sub SupportLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SupportLink.LinkClicked
            Dim crs As Cursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            Dim url As String = "http://www.galvavik.example/support"
            WebBrowserUtils.Browse(url)
            Cursor.Current = crs
        End Sub

        Private Sub AboutForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            ' KeyData includes the modifier bits, so it equals Keys.F1 only for an unmodified F1.
            ' The Shift, Control and Alt tests repeat that same condition.
            If e.KeyData = Keys.F1 AndAlso Not e.Shift AndAlso Not e.Control AndAlso Not e.Alt Then
                HelpLauncher.ShowHelp(False, 1)
            End If
        End Sub

#End Region

    End Class
End Namespace
