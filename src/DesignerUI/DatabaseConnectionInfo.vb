Imports BaseClasses.Configuration

Namespace DesignerUI

    ''' <summary>
    ''' The connection information of the Database Server step (DatabaseServerSelection's
    ''' ConnectionInfoControl): the server (for Microsoft Access the database file), the database,
    ''' the user name and the password of the connection it shows. What the user types is written
    ''' into that connection at once, and Changed is raised.
    ''' </summary>
    Friend Class DatabaseConnectionInfo
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Raised after each edit has been copied into the shown connection, but not while
        ''' ShowConnection fills the fields and not when no connection is shown.
        ''' </summary>
        Friend Event Changed(ByVal sender As Object, ByVal e As EventArgs)

        Friend WithEvents lblServer As System.Windows.Forms.Label
        Friend WithEvents txtServer As System.Windows.Forms.TextBox
        Friend WithEvents btnBrowse As System.Windows.Forms.Button
        Friend WithEvents lblDatabase As System.Windows.Forms.Label
        Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
        Friend WithEvents lblUserName As System.Windows.Forms.Label
        Friend WithEvents txtUserName As System.Windows.Forms.TextBox
        Friend WithEvents lblPassword As System.Windows.Forms.Label
        Friend WithEvents txtPassword As System.Windows.Forms.TextBox

        ''' <summary>
        ''' The connection that edits are written into; Nothing while the fields are empty and
        ''' disabled.
        ''' </summary>
        Private _connection As DatabaseConnection
        ''' <summary>
        ''' True only while ShowConnection assigns the text boxes, so that Field_TextChanged ignores
        ''' those assignments.
        ''' </summary>
        Private _isLoading As Boolean

        Friend Sub New()
            InitializeComponent()
            ' Starting with no connection leaves every field empty and disabled until a connection
            ' is shown.
            ShowConnection(Nothing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblServer = New System.Windows.Forms.Label()
            Me.txtServer = New System.Windows.Forms.TextBox()
            Me.btnBrowse = New System.Windows.Forms.Button()
            Me.lblDatabase = New System.Windows.Forms.Label()
            Me.txtDatabase = New System.Windows.Forms.TextBox()
            Me.lblUserName = New System.Windows.Forms.Label()
            Me.txtUserName = New System.Windows.Forms.TextBox()
            Me.lblPassword = New System.Windows.Forms.Label()
            Me.txtPassword = New System.Windows.Forms.TextBox()
            Me.SuspendLayout()
            Dim row As Integer = 0
            For Each pair As System.Windows.Forms.Control() In New System.Windows.Forms.Control()() { _
                    New System.Windows.Forms.Control() {lblServer, txtServer}, _
                    New System.Windows.Forms.Control() {lblDatabase, txtDatabase}, _
                    New System.Windows.Forms.Control() {lblUserName, txtUserName}, _
                    New System.Windows.Forms.Control() {lblPassword, txtPassword}}
                pair(0).Location = New System.Drawing.Point(8, 11 + row * 30)
                pair(0).Size = New System.Drawing.Size(110, 16)
                pair(1).Location = New System.Drawing.Point(124, 8 + row * 30)
                pair(1).Size = New System.Drawing.Size(220, 20)
                pair(1).TabIndex = row * 2 + 1
                Me.Controls.Add(pair(0))
                Me.Controls.Add(pair(1))
                row += 1
            Next
            Me.lblServer.Name = "lblServer"
            Me.txtServer.Name = "txtServer"
            Me.lblDatabase.Name = "lblDatabase"
            Me.lblDatabase.Text = "Database:"
            Me.txtDatabase.Name = "txtDatabase"
            Me.lblUserName.Name = "lblUserName"
            Me.lblUserName.Text = "User name:"
            Me.txtUserName.Name = "txtUserName"
            Me.lblPassword.Name = "lblPassword"
            Me.lblPassword.Text = "Password:"
            Me.txtPassword.Name = "txtPassword"
            Me.txtPassword.PasswordChar = "*"c
            '
            'btnBrowse
            '
            Me.btnBrowse.Name = "btnBrowse"
            Me.btnBrowse.Location = New System.Drawing.Point(350, 7)
            Me.btnBrowse.Size = New System.Drawing.Size(75, 22)
            Me.btnBrowse.TabIndex = 2
            Me.btnBrowse.Text = "Browse..."
            Me.Controls.Add(Me.btnBrowse)
            '
            'DatabaseConnectionInfo
            '
            Me.Name = "DatabaseConnectionInfo"
            Me.Size = New System.Drawing.Size(440, 130)
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Shows the connection's fields, labelled for its type of server; Nothing empties and
        ''' disables them.
        ''' </summary>
        Friend Sub ShowConnection(ByVal connection As DatabaseConnection)
            _connection = connection
            ' Set before any text is assigned, because each assignment fires Field_TextChanged.
            ' Without it, the handler would copy half-loaded values into the connection, such as
            ' the new server paired with the old database, and raise Changed. The Finally clears
            ' the flag even if reading the connection throws.
            _isLoading = True
            Try
                Dim isAccess As Boolean = False
                Dim isOracle As Boolean = False
                If connection IsNot Nothing Then
                    isAccess = (connection.TypeOfServer = DatabaseConnection.ServerType.MicrosoftAccess)
                    isOracle = (connection.TypeOfServer = DatabaseConnection.ServerType.OracleServer)
                    txtServer.Text = connection.DatabaseServer
                    txtDatabase.Text = connection.DatabaseName
                    txtUserName.Text = connection.UserName
                    txtPassword.Text = connection.Password
                Else
                    txtServer.Text = ""
                    txtDatabase.Text = ""
                    txtUserName.Text = ""
                    txtPassword.Text = ""
                End If
                If isAccess Then
                    lblServer.Text = "Database file:"
                ElseIf isOracle Then
                    lblServer.Text = "Data source:"
                Else
                    lblServer.Text = "Server name:"
                End If
                ' Browse is shown only for Access, where the server field holds a file path.
                btnBrowse.Visible = isAccess
                ' An Access file and an Oracle data source name their database themselves.
                lblDatabase.Visible = Not (isAccess OrElse isOracle)
                txtDatabase.Visible = lblDatabase.Visible
                ' Every child control, including the labels and Browse, is enabled only when a
                ' connection is shown.
                For Each field As System.Windows.Forms.Control In Me.Controls
                    field.Enabled = (connection IsNot Nothing)
                Next
            Finally
                _isLoading = False
            End Try
        End Sub

        Private Sub Field_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtServer.TextChanged, txtDatabase.TextChanged, txtUserName.TextChanged, txtPassword.TextChanged
            If _isLoading OrElse _connection Is Nothing Then Return
            ' Any single edit rewrites all four values. Server, database and user name are
            ' trimmed, while the password is kept exactly as typed, so leading or trailing spaces
            ' in it survive.
            _connection.DatabaseServer = txtServer.Text.Trim()
            _connection.DatabaseName = txtDatabase.Text.Trim()
            _connection.UserName = txtUserName.Text.Trim()
            _connection.Password = txtPassword.Text
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Using dialog As New System.Windows.Forms.OpenFileDialog()
                dialog.Title = "Microsoft Access Database"
                dialog.Filter = "Microsoft Access databases (*.mdb;*.accdb)|*.mdb;*.accdb|All files (*.*)|*.*"
                ' The dialog opens on the current path. Choosing a file sets txtServer.Text, which
                ' passes through Field_TextChanged into the connection and raises Changed.
                dialog.FileName = txtServer.Text
                If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    txtServer.Text = dialog.FileName
                End If
            End Using
        End Sub

    End Class

End Namespace
