' Two partial wizard step classes for setting up an application. ApplicationSettingsStep keeps its
' state in friend fields and exposes the project list through a property. Its control-change
' handlers set IsNextEnabled to True. OnShowStep runs the step's initialization, then sets
' IsInitialized and enables Finish on the wizard, and shared helpers check or pick a folder
' through dialogs. EditModeStep records whether the wizard is editing; on validation it shows
' breadcrumbs on the AppWizard and re-enables Finish when the step arrives cancelled.
Imports System.IO
Imports System.Management

Namespace DesignerUI
    Partial Friend Class ApplicationSettingsStep

        ''' <summary>
        ''' Backs Projects; getXProjectByName casts every element to DesignerItem in its For Each,
        ''' so any other element type throws InvalidCastException there.
        ''' </summary>
        Friend _itemList As ArrayList
        ''' <summary>
        ''' Backs CreatedNewProj, which reads and writes this field directly with no other logic.
        ''' </summary>
        Friend _hasChanges As Boolean
        Friend _appName As String
        Friend _appDirectory As String
        Friend _appNamespace As String
        Friend _isInitialized As Boolean
        Friend _virtualDirectory As String
        Friend _isEditing As Boolean
        Friend _wizard As AppWizard
        Friend _isValid As Boolean
        Friend _errors As ArrayList
        Friend _settingsTable As Hashtable
        Friend _isLoading As Boolean

        Private Property Projects() As ArrayList
            Get
                Return Me._itemList
            End Get
            Set(ByVal value As ArrayList)
                Me._itemList = value
            End Set
        End Property

        Friend Property CreatedNewProj() As Boolean
            Get
                Return Me._hasChanges
            End Get
            Set(ByVal value As Boolean)
                Me._hasChanges = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the first project whose ProjectName matches, or Nothing when none does.
        ''' </summary>
        Private Function getXProjectByName(ByVal projName As String) As GalvaVik.Designer.X.DesignerItem
            Dim projList As ArrayList = Me.Projects()
            ' A linear scan where the first match wins, so with duplicate names the earliest entry
            ' is returned.
            For Each proj As GalvaVik.Designer.X.DesignerItem In projList
                If projName = proj.ProjectName Then
                    Return proj
                End If
            Next
            Return Nothing
        End Function

        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            ' The Try turns any initialization exception into a message box over the wizard's
            ' parent, and Finally restores the cursor on both paths.
            Try
                MyBase.OnShowStep(e)
                Me.Cursor = Cursors.WaitCursor

                ' Runs before IsInitialized is set, so OnInlineChanged, which checks
                ' IsInitialized, ignores CheckedChanged events raised while the controls are
                ' filled.
                Me.projectInfoStep_ShowStep()

                Me.IsInitialized = True

                ' Finish is enabled only when real event args are passed; a call with Nothing
                ' skips it.
                If e IsNot Nothing Then
                    Wizard.FinishEnabled = True
                End If

                GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Application Wizard:" & Me.Name & ": Finished Initialization Successfully.", False)
            Catch ex As Exception
                GalvaVik.Designer.DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", ex.Message)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub setCompilerUI(ByVal compilerVB As CodeLanguage)
            ' Any value other than VB selects the C# button, and both buttons are set explicitly
            ' each time.
            If compilerVB = CodeLanguage.VB Then
                Me.rbtnVisualBasic.Checked = True
                Me.rbtnCSharp.Checked = False
            Else
                'Else when compiler language is C#.
                Me.rbtnVisualBasic.Checked = False
                Me.rbtnCSharp.Checked = True
            End If
        End Sub

        Private Function findCBComponent(ByVal comboBox As ComboBox, ByVal val As String) As Integer
            ' Nothing, empty or whitespace-only values return -1 without scanning the items.
            If (val Is Nothing) OrElse (val.Trim() = "") Then
                Return -1
            End If
            Dim found As Boolean = False
            Dim index As Integer = 0
            ' index counts the items passed before the match, so a match on the third item returns
            ' 2; Equals compares Value exactly, case included.
            For Each textVal As System.Web.UI.WebControls.ListItem In comboBox.Items
                If textVal.Value.Equals(val) Then
                    found = True
                    Exit For
                End If
                index = index + 1
            Next

            If Not found Then
                Return -1
            Else
                Return index
            End If

        End Function

        ''' <summary>
        ''' Always reports DotNetFramework, whatever the step's state.
        ''' </summary>
        Friend ReadOnly Property Framework() As GalvaVik.Designer.DesignerSettings.WhichCompilerValue
            Get
                Return GalvaVik.Designer.DesignerSettings.WhichCompilerValue.DotNetFramework
            End Get
        End Property

        Protected Friend Overloads Overrides Sub OnCompleted(ByVal success As Boolean, ByVal errors As ArrayList)
            MyBase.OnCompleted(success, errors)
        End Sub

        Friend Shared Function ValidateFolder(ByVal AppName As String, ByVal FolderName As String) As Boolean
            'Returns true if chosen folder is valid
            If Not Directory.Exists(FolderName) Then
                ' Only existence is checked, so any existing folder passes, inside the application
                ' folder or not.
                MessageBox.Show("The folder you selected does not exist.  Please select an existing folder under the application folder " & AppName & ".", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Return True
        End Function

        Friend Shared Function AppDirectoryLabel(ByVal AppFolder As String, ByVal description As String) As String
            Using MyDirectoryBrowser As New FolderBrowserDialog
                MyDirectoryBrowser.ShowNewFolderButton = True

                ' Try to let the directory browser start with existing app folder
                If Not Directory.Exists(AppFolder) Then
                    ' If the folder does not exist, one trailing segment is dropped, so
                    ' C:\Apps\New becomes C:\Apps; a path without a backslash is left unchanged.
                    Dim LastSlash As Integer = AppFolder.LastIndexOf("\", StringComparison.InvariantCulture)
                    If LastSlash >= 0 Then
                        AppFolder = AppFolder.Substring(0, LastSlash)
                    End If
                End If

                MyDirectoryBrowser.SelectedPath = AppFolder
                MyDirectoryBrowser.Description = description
                ' Cancel or any result other than OK returns Nothing, and Using disposes the
                ' dialog after either return.
                Dim result As DialogResult = MyDirectoryBrowser.ShowDialog()
                If (result = DialogResult.OK) Then
                    Return MyDirectoryBrowser.SelectedPath
                Else
                    Return Nothing
                End If
            End Using
        End Function

        Private Sub OnVirtualDirectoryTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAppVirtualDirectory.TextChanged
            ' Edits only ever set IsNextEnabled to True; nothing in these handlers turns it back
            ' off.
            IsNextEnabled = True
        End Sub

        Private Sub OnNameTextBoxTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            IsNextEnabled = True
        End Sub

        Private Sub OnNewDesignChecked(ByVal sender As Object, ByVal e As System.EventArgs)
            IsNextEnabled = True
        End Sub

        Private Sub OnInlineChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnInline.CheckedChanged
            ' Skips the change while the step is still being set up, before OnShowStep has set
            ' IsInitialized.
            If Not (Me.IsInitialized) Then
                Exit Sub
            End If
            IsNextEnabled = True
        End Sub

        Private Sub displayPostBuildLink(ByVal sender As Object, ByVal e As System.EventArgs)
            HelpLauncher.OpenVideos("Video:Internationalization")
        End Sub

        Private Sub OnAppDirectoryTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAppDirectory.TextChanged
            IsNextEnabled = True
        End Sub
    End Class

    Partial Friend Class EditModeStep

        Friend Sub New(ByVal isEditMode As Boolean)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Set after InitializeComponent, so the designer-generated setup runs before the mode
            ' is known.
            Me.IsEditMode = isEditMode
            Me.FrameworkStepInitializeComponent()
            ' The handler stays attached for the step's lifetime; nothing here removes it.
            AddHandler Me.SizeChanged, AddressOf PageSizeChanged
        End Sub

        Private Sub FrameworkStepInitializeComponent()
            Me.SuspendLayout()
            Me.ResumeLayout(False)
        End Sub

        Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
            ' IsFinished is set before Cancel is looked at, so it is True whether or not
            ' validation was cancelled.
            IsFinished = True
            Dim parentWizard As AppWizard = DirectCast(Me.Wizard, AppWizard)
            parentWizard.ShowBreadCrumbs(True)

            ' This method never sets Cancel itself; it only reacts to a Cancel already set when it
            ' is called.
            If e.Cancel Then
                parentWizard.EnableWizardFinish(True)
            End If
        End Sub

        ''' <summary>
        ''' Overridden with an empty body, so the base OnActivated is not called for this step.
        ''' </summary>
        Protected Overrides Sub OnActivated()
        End Sub

    End Class

End Namespace
