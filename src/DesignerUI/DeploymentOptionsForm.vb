' Part of a deployment options dialog. The constructor wires button and checkbox events to handler
' methods. The installer setting either runs a preparation step chosen by project file format or
' clears installer settings, and then refreshes the control states. The version helpers check and
' rejoin up to three dot-separated parts. The folder check shows a message box and returns False
' for an empty deployment folder, one equal to the application directory, or one inside it.
Namespace DesignerUI
    Partial Friend Class DeploymentOptionsForm

        Friend ProjectField As GalvaVik.Designer.ProjectModel
        ''' <summary>
        ''' These backing fields are Friend, so other code in the assembly can set them without
        ''' going through the private IsUpdating and IsModified properties.
        ''' </summary>
        Friend IsUpdatingField As Boolean
        Friend IsModifiedField As Boolean

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            AddHandler Me.OkButtonField.Click, AddressOf Me.OkButton_Click
            AddHandler Me.BrowseButtonField.Click, AddressOf Me.BrowseButton_Click
            AddHandler Me.GenerateMsiInstallerCheckBoxField.CheckedChanged, AddressOf Me.GenerateMsiInstallerCheckBox_CheckedChanged
            AddHandler Me.HelpButtonField.Click, AddressOf Me.HelpButton_Click
        End Sub

        Private Property IsUpdating() As Boolean
            Get
                Return Me.IsUpdatingField
            End Get
            Set(ByVal Value As Boolean)
                Me.IsUpdatingField = Value
            End Set
        End Property

        Private Property IsModified() As Boolean
            Get
                Return Me.IsModifiedField
            End Get
            Set(ByVal Value As Boolean)
                Me.IsModifiedField = Value
            End Set
        End Property

        ''' <summary>
        ''' When generateInstaller is True but the format is neither VS2008 nor VS2005, no
        ''' preparation runs. UpdateControlStates still runs on every path.
        ''' </summary>
        Private Sub ApplyInstallerSetting(ByVal generateInstaller As Boolean)
            If generateInstaller Then
                If GalvaVik.Designer.ApplicationProjectBuilder.GetProjectFileFormat() = GalvaVik.Designer.ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 Then
                    PrepareVs2008Installer()
                ElseIf GalvaVik.Designer.ApplicationProjectBuilder.GetProjectFileFormat() = GalvaVik.Designer.ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
                    PrepareVs2005Installer()
                End If
            Else
                ClearInstallerSettings()
            End If
            UpdateControlStates()
        End Sub

        ''' <summary>
        ''' Only parts that exist and are not Nothing are checked, so an empty array returns True.
        ''' Each part is checked on its own and any failure makes the result False. For example,
        ''' {"1","300"} fails because 300 is over 255, and {"x"} fails because Convert.ToInt32
        ''' throws.
        ''' </summary>
        Private Function IsValidVersion(ByVal parts As String()) As Boolean
            Dim return_value As Boolean = True
            If parts.Length > 0 AndAlso parts(0) IsNot Nothing Then
                Try
                    Dim major As Integer = Convert.ToInt32(parts(0))
                    If major < 0 OrElse major > 255 Then return_value = False
                Catch ex As System.Exception
                    return_value = False
                End Try
            End If
            If parts.Length > 1 AndAlso parts(1) IsNot Nothing Then
                Try
                    Dim minor As Integer = Convert.ToInt32(parts(1))
                    If minor < 0 OrElse minor > 255 Then return_value = False
                Catch ex As System.Exception
                    return_value = False
                End Try
            End If
            If parts.Length > 2 AndAlso parts(2) IsNot Nothing Then
                Try
                    Dim build As Integer = Convert.ToInt32(parts(2))
                    ' The third part may go up to 65534, while the first two are capped at 255.
                    If build < 0 OrElse build > 65534 Then return_value = False
                Catch ex As System.Exception
                    return_value = False
                End Try
            End If
            Return return_value
        End Function

        ''' <summary>
        ''' Each part is trimmed before joining, and missing or Nothing trailing parts are dropped.
        ''' For example, {" 1 ","2",Nothing} gives "1.2".
        ''' </summary>
        Private Function JoinVersion(ByVal parts As String()) As String
            Dim return_value As New System.Text.StringBuilder()
            If parts.Length > 0 AndAlso parts(0) IsNot Nothing Then
                return_value.Append(parts(0).Trim)
            End If
            If parts.Length > 1 AndAlso parts(1) IsNot Nothing Then
                return_value.Append("." + parts(1).Trim)
            End If
            If parts.Length > 2 AndAlso parts(2) IsNot Nothing Then
                return_value.Append("." + parts(2).Trim)
            End If
            Return return_value.ToString()
        End Function

        ''' <summary>
        ''' The first failing check shows its message and returns False, so at most one message box
        ''' appears per call.
        ''' </summary>
        Private Function IsValidDeploymentFolder(ByVal folder As String) As Boolean
            If folder Is Nothing OrElse folder.Trim() = "" Then
                MessageBox.Show("The deployment folder is required.", "Deployment Folder", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' Upper-casing both paths and turning "/" into "\" makes "c:/app" compare equal to
            ' "C:\APP". A trailing slash such as "C:\App\" is not equal to "C:\APP", but the next
            ' check catches it.
            Dim upperFolder As String = BaseClasses.Utils.StringUtils.InvariantUCase(folder).Replace("/", "\")
            Dim upperAppFolder As String = BaseClasses.Utils.StringUtils.InvariantUCase(GalvaVik.Designer.SharedUtils.GetApplicationDirectory()).Replace("/", "\")
            If upperFolder = upperAppFolder Then
                MessageBox.Show("The deployment folder cannot be the same as the application folder.", "Deployment Folder", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' The "\" suffix means only true subfolders match. A sibling such as "C:\APP2" is not
            ' treated as inside "C:\APP".
            If upperFolder.StartsWith(upperAppFolder + "\") Then
                MessageBox.Show("The deployment folder cannot be inside as the application folder.", "Deployment Folder", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return False
            End If
            Return True
        End Function
    End Class
End Namespace
