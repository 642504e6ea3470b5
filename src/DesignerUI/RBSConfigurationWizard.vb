' Runs a multi-page designer wizard that configures role-based page security and writes the chosen
' settings back into page files. RoleSecurityWizard holds seven step objects and routes help and
' cancel requests from them. It can also disable, dispose or remove step breadcrumbs chosen by a
' digit-encoded integer. On save, updateAppSecurity takes each changed page permission from the
' PagesSecurityStep, wraps it in a tag for the chosen security type, merges it into the page's
' existing LoginRequired attribute through FixSettingValue and rewrites the file, asking the user
' once before overwriting files that could not be saved. WizardForm is the dialog shell that
' forwards F1 to the wizard's help, and the shared ChangesPending flag records whether any file
' was written.
Imports TSWizards
Imports GalvaVik.DesignerUI.Editing

Namespace DesignerUI
    Partial Friend Class RoleSecurityWizard
        Inherits TSWizards.BaseWizard

        ''' <summary>
        ''' Tells the wizard whether it is setting up security for a new application or editing an
        ''' existing one; the constructor stores it in Mode and CurrentMode exposes it.
        ''' </summary>
        Friend Enum EditMode
            NewApplication
            EditAppliction
        End Enum

        ''' <summary>
        ''' Shared across all instances: every constructor call sets it True and nothing in this
        ''' class sets it back, so it reports whether any wizard has been built in this process.
        ''' </summary>
        Friend Shared WizardCreated As Boolean = False
        ''' <summary>
        ''' Backing store for the shared ChangesPending property; the constructor clears it and
        ''' updateAppSecurity sets it after each page file it rewrites, so it reflects writes made
        ''' since the latest wizard was constructed.
        ''' </summary>
        Friend Shared HasChanges As Boolean = False
        Friend Mode As EditMode
        ''' <summary>
        ''' Both source fields start as "None", which is also one of the security types that
        ''' updateAppSecurity accepts; no code in this class changes them.
        ''' </summary>
        Friend RoleSourceField As String = "None"
        Friend UserSourceField As String = "None"
        ''' <summary>
        ''' One field per wizard page. The constructor creates them all, and DisableSteps,
        ''' MakeStepUnusable, RemoveSteps' siblings, OnHelpClicked and updateAppSecurity find pages
        ''' or breadcrumbs through these references, so replacing one after construction changes
        ''' what those methods act on.
        ''' </summary>
        Friend WelcomeStepField As SecurityModeStep
        Friend CredentialsStepField As CredentialsStep
        Friend AdvancedStepField As DomainSourceStep
        Friend RoleUserStepField As RoleUserStep
        Friend ConfirmStepField As RoleManagerStep
        Friend DataSourceStepField As PagesSecurityStep
        Friend SummaryStepField As SecuritySummaryStep
        Friend ParentDialog As System.Windows.Forms.Form

        ''' <summary>
        ''' Order matters here: the shared flags are reset before InitializeComponent, the Finish
        ''' button's result is set only after the designer code has created the buttons, and the
        ''' step objects exist before LoadSteps is hooked, so the handler finds WelcomeStepField
        ''' already built when the event fires.
        ''' </summary>
        Friend Sub New(ByVal wizardMode As EditMode, ByVal parentDlg As System.Windows.Forms.Form)
            MyBase.New()
            Me.Mode = wizardMode
            RoleSecurityWizard.ChangesPending = False
            ParentDialog = parentDlg
            RoleSecurityWizard.WizardCreated = True

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Gives Finish a DialogResult of OK, so a click on it reports OK to the hosting modal
            ' dialog and closes it.
            Me.finish.DialogResult = System.Windows.Forms.DialogResult.OK

            WelcomeStepField = New SecurityModeStep()
            CredentialsStepField = New CredentialsStep()
            RoleUserStepField = New RoleUserStep()
            ConfirmStepField = New RoleManagerStep()
            DataSourceStepField = New PagesSecurityStep()
            AdvancedStepField = New DomainSourceStep()
            SummaryStepField = New SecuritySummaryStep()

            ' Each time the base wizard raises LoadSteps, Wizard_LoadSteps refreshes the welcome
            ' page's user store type.
            AddHandler LoadSteps, AddressOf Me.Wizard_LoadSteps

            ' Adds the Alt+F mnemonic only when the caption is exactly the plain "Finish", so any
            ' other caption is left as it is.
            If Me.finish.Text = "Finish" Then
                Me.finish.Text = "&Finish"
            End If

        End Sub

        ''' <summary>
        ''' Shared wrapper over HasChanges, so callers can ask after the wizard closes whether any
        ''' page file was rewritten.
        ''' </summary>
        Friend Shared Property ChangesPending() As Boolean
            Get
                Return HasChanges
            End Get
            Set(ByVal Value As Boolean)
                HasChanges = Value
            End Set
        End Property

        Friend ReadOnly Property CurrentMode() As EditMode
            Get
                Return Mode
            End Get
        End Property

        ''' <summary>
        ''' Constant True; no condition is checked.
        ''' </summary>
        Friend Shared ReadOnly Property IsSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' These three properties expose the base wizard's Next, Cancel and Finish buttons to other
        ''' classes in the assembly.
        ''' </summary>
        Friend ReadOnly Property NextControl() As System.Windows.Forms.Control
            Get
                Return [next]
            End Get
        End Property

        Friend ReadOnly Property CancelControl() As System.Windows.Forms.Control
            Get
                Return cancel
            End Get
        End Property

        Friend ReadOnly Property FinishControl() As System.Windows.Forms.Control
            Get
                Return finish
            End Get
        End Property

        ''' <summary>
        ''' Releases the designer container only on an explicit Dispose, then lets the base class
        ''' release its own controls.
        ''' </summary>
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (ComponentsField Is Nothing) Then
                    ComponentsField.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

#Region " Component Designer generated code "

        'Required by the Component Designer
        Friend ComponentsField As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Component Designer
        'It can be modified using the Component Designer. 
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RoleSecurityWizard))
            Me.ComponentsField = New System.ComponentModel.Container
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.bottomPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'panelStep
            '
            Me.panelStep.BackColor = System.Drawing.SystemColors.Control
            Me.panelStep.Dock = System.Windows.Forms.DockStyle.Fill
            Me.panelStep.DockPadding.All = 8
            Me.panelStep.Location = New System.Drawing.Point(0, 70)
            Me.panelStep.Name = "panelStep"
            Me.panelStep.Size = New System.Drawing.Size(588, 370)
            '
            'breadCrumbPanel
            '
            Me.breadCrumbPanel.DockPadding.Bottom = 2
            Me.breadCrumbPanel.Location = New System.Drawing.Point(0, 2)
            Me.breadCrumbPanel.Name = "breadCrumbPanel"
            '
            'cancel
            '
            Me.cancel.Name = "cancel"
            '
            'back
            '
            Me.back.Name = "back"
            '
            'finish
            '
            Me.finish.Name = "finish"
            '
            'help
            '
            Me.help.Name = "help"
            '
            'bottomPanel
            '
            Me.bottomPanel.Name = "bottomPanel"
            Me.bottomPanel.Controls.SetChildIndex(Me.back, 0)
            Me.bottomPanel.Controls.SetChildIndex(Me.cancel, 0)
            Me.bottomPanel.Controls.SetChildIndex(Me.finish, 0)
            Me.bottomPanel.Controls.SetChildIndex(Me.help, 0)
            '
            'RoleBasedSecurityWizard
            '
            Me.DockPadding.Top = 2
            Me.FirstStepName = "Step0"
            Me.Logo = CType(resources.GetObject("$this.Logo"), System.Drawing.Image)
            Me.Name = "RoleBasedSecurityWizard"
            Me.bottomPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

        ''' <summary>
        ''' Decodes stepNumArray one decimal digit at a time from the right and greys out the
        ''' breadcrumb of the matching page: 1 CredentialsStepField, 2 RoleUserStepField, 3
        ''' DataSourceStepField, 6 SummaryStepField, 7 AdvancedStepField, 8 ConfirmStepField. For
        ''' 127 the loop handles 7, then 2, then 1, and stops once the value has been divided down
        ''' to 0. Digits 0 and 9 match nothing. Digits 4 and 5 hit empty Case blocks, because a
        ''' Visual Basic Case never falls through into the next one. A value of 0 or below skips the
        ''' loop entirely.
        ''' </summary>
        Private Sub DisableSteps(ByVal stepNumArray As Integer)
            Dim iSteps As Integer = stepNumArray
            ' iSteps is 3 digit array of step numbers to be disabled
            ' for eXample, 12 .... step 1 and step 2 will be disabled
            While iSteps > 0
                Dim bcRoleMemberships As TSWizards.BreadCrumb
                Dim bcSelectUserStoreType As TSWizards.BreadCrumb
                Dim bcSelectRoleStore As TSWizards.BreadCrumb
                Dim bcSelectRowLevelSecurity As TSWizards.BreadCrumb
                Dim bcSelectPartOfSiteGroup As TSWizards.BreadCrumb
                Dim bcSelectRoleAdmin As TSWizards.BreadCrumb
                Select Case (iSteps Mod 10)
                    Case 1
                        ' The breadcrumb is looked up by the page's Name, and the Nothing check
                        ' skips any page for which the lookup returns no breadcrumb.
                        bcSelectUserStoreType = CType(Me.BreadCrumbs(Me.CredentialsStepField.Name), BreadCrumb)
                        If Not (bcSelectUserStoreType Is Nothing) Then
                            bcSelectUserStoreType.SetEnabled(False)
                        End If
                    Case 2
                        bcSelectRoleStore = CType(Me.BreadCrumbs(Me.RoleUserStepField.Name), BreadCrumb)
                        If Not (bcSelectRoleStore Is Nothing) Then
                            bcSelectRoleStore.SetEnabled(False)
                        End If
                    Case 3
                        bcRoleMemberships = CType(Me.BreadCrumbs(Me.DataSourceStepField.Name), BreadCrumb)
                        If Not (bcRoleMemberships Is Nothing) Then
                            bcRoleMemberships.SetEnabled(False)
                        End If
                    Case 4
                    Case 5
                    Case 6
                        bcSelectRowLevelSecurity = CType(Me.BreadCrumbs(Me.SummaryStepField.Name), BreadCrumb)
                        If Not (bcSelectRowLevelSecurity Is Nothing) Then
                            bcSelectRowLevelSecurity.SetEnabled(False)
                        End If
                    Case 7
                        bcSelectPartOfSiteGroup = CType(Me.BreadCrumbs(Me.AdvancedStepField.Name), BreadCrumb)
                        If Not (bcSelectPartOfSiteGroup Is Nothing) Then
                            bcSelectPartOfSiteGroup.SetEnabled(False)
                        End If
                    Case 8
                        bcSelectRoleAdmin = CType(Me.BreadCrumbs(Me.ConfirmStepField.Name), BreadCrumb)
                        If Not (bcSelectRoleAdmin Is Nothing) Then
                            bcSelectRoleAdmin.SetEnabled(False)
                        End If
                    Case Else
                        ' do nothing
                End Select
                ' Integer division drops the digit just handled, so 127 becomes 12, then 1, then
                ' 0.
                iSteps = iSteps \ 10
            End While
        End Sub

        ''' <summary>
        ''' Uses the same digit code and page mapping as DisableSteps, but disposes the matching
        ''' breadcrumb control instead of leaving it greyed out.
        ''' </summary>
        Private Sub MakeStepUnusable(ByVal stepNumArray As Integer)
            Dim iSteps As Integer = stepNumArray
            ' iSteps is 3 digit array of step numbers to be disabled
            ' for eXample, 12 .... step 1 and step 2 will be disabled
            While iSteps > 0
                Dim bcRoleMemberships As TSWizards.BreadCrumb
                Dim bcSelectUserStoreType As TSWizards.BreadCrumb
                Dim bcSelectRoleStore As TSWizards.BreadCrumb
                Dim bcSelectRowLevelSecurity As TSWizards.BreadCrumb
                Dim bcSelectPartOfSiteGroup As TSWizards.BreadCrumb
                Dim bcSelectAllDataWriteAllowedGroup As TSWizards.BreadCrumb
                Select Case (iSteps Mod 10)
                    Case 1
                        bcSelectUserStoreType = CType(Me.BreadCrumbs(Me.CredentialsStepField.Name), BreadCrumb)
                        If Not (bcSelectUserStoreType Is Nothing) Then
                            bcSelectUserStoreType.Dispose()
                        End If
                    Case 2
                        bcSelectRoleStore = CType(Me.BreadCrumbs(Me.RoleUserStepField.Name), BreadCrumb)
                        If Not (bcSelectRoleStore Is Nothing) Then
                            bcSelectRoleStore.Dispose()
                        End If
                    Case 3
                        bcRoleMemberships = CType(Me.BreadCrumbs(Me.DataSourceStepField.Name), BreadCrumb)
                        If Not (bcRoleMemberships Is Nothing) Then
                            bcRoleMemberships.Dispose()
                        End If
                    Case 4
                    Case 5
                    Case 6
                        bcSelectRowLevelSecurity = CType(Me.BreadCrumbs(Me.SummaryStepField.Name), BreadCrumb)
                        If Not (bcSelectRowLevelSecurity Is Nothing) Then
                            bcSelectRowLevelSecurity.Dispose()
                        End If
                    Case 7
                        bcSelectPartOfSiteGroup = CType(Me.BreadCrumbs(Me.AdvancedStepField.Name), BreadCrumb)
                        If Not (bcSelectPartOfSiteGroup Is Nothing) Then
                            bcSelectPartOfSiteGroup.Dispose()
                        End If
                    Case 8
                        bcSelectAllDataWriteAllowedGroup = CType(Me.BreadCrumbs(Me.ConfirmStepField.Name), BreadCrumb)
                        If Not (bcSelectAllDataWriteAllowedGroup Is Nothing) Then
                            bcSelectAllDataWriteAllowedGroup.Dispose()
                        End If
                    Case Else
                        ' do nothing
                End Select
                iSteps = iSteps \ 10
            End While
        End Sub

        ''' <summary>
        ''' Uses the same digit code, but removes the whole step from the wizard by its step name: 1
        ''' removes "Step1", 2 "Step2", 3 "Step3", 6 "Step6", 7 "Step1ad" and 8 "Step2az". Digits 4
        ''' and 5 do nothing here as well.
        ''' </summary>
        Private Sub RemoveSteps(ByVal stepNumArray As Integer)
            Dim iSteps As Integer = stepNumArray
            ' iSteps is 3 digit array of step numbers to be disabled
            ' for eXample, 12 .... step 1 and step 2 will be disabled
            While iSteps > 0
                Select Case (iSteps Mod 10)
                    Case 1
                        Me.RemoveStep("Step1")
                    Case 2
                        Me.RemoveStep("Step2")
                    Case 3
                        Me.RemoveStep("Step3")
                    Case 4
                    Case 5
                    Case 6
                        Me.RemoveStep("Step6")
                    Case 7
                        Me.RemoveStep("Step1ad")
                    Case 8
                        Me.RemoveStep("Step2az")
                    Case Else
                        ' do nothing
                End Select
                iSteps = iSteps \ 10
            End While
        End Sub

        ''' <summary>
        ''' LoadSteps handler attached in the constructor; it asks the welcome page to refresh its
        ''' user store type.
        ''' </summary>
        Private Sub Wizard_LoadSteps(ByVal sender As Object, ByVal e As ShowStepEventArgs)
            Dim currentStepName As String = Me.CurrentStep.Name
            Me.WelcomeStepField.UpdateUserStoreType()
        End Sub

        ''' <summary>
        ''' Has the LoadSteps handler signature and refreshes the role store objects on
        ''' AdvancedStepField.
        ''' </summary>
        Private Sub StepSelectRoleStore_LoadSteps(ByVal sender As Object, _
                            ByVal e As ShowStepEventArgs)
            Me.AdvancedStepField.UpdateRoleStoreObjects()
        End Sub

        ''' <summary>
        ''' Has the LoadSteps handler signature and refreshes the role settings on ConfirmStepField.
        ''' </summary>
        Private Sub RoleManagerStep_LoadSteps(ByVal sender As Object, _
                            ByVal e As ShowStepEventArgs)
            Me.ConfirmStepField.RefreshRoleSettings()
        End Sub

        ''' <summary>
        ''' Lets other classes trigger the base wizard's cancel handling as if Cancel had been
        ''' clicked, passing EventArgs.Empty.
        ''' </summary>
        Friend Sub RaiseCancel()
            Dim args As EventArgs = System.EventArgs.Empty
            Me.OnCancelClicked(args)
        End Sub

        ''' <summary>
        ''' Picks the help topic by comparing object identity between the current step and the seven
        ''' page fields. Each topic suffix matches the step names used by RemoveSteps, plus Step0
        ''' for the welcome page, which is also FirstStepName. If the current step is none of these
        ''' fields, no help is shown. The event argument is never read.
        ''' </summary>
        Protected Overloads Overrides Sub OnHelpClicked(ByVal e As System.EventArgs)
            Dim baseStepCurrent As TSWizards.BaseStep
            baseStepCurrent = Me.GetCurrentStep()
            If baseStepCurrent Is Me.CredentialsStepField Then
                HelpLauncher.ShowHelpTopic(Me, "RBSStep1")
            ElseIf baseStepCurrent Is Me.RoleUserStepField Then
                HelpLauncher.ShowHelpTopic(Me, "RBSStep2")
            ElseIf baseStepCurrent Is Me.DataSourceStepField Then
                HelpLauncher.ShowHelpTopic(Me, "RBSStep3")

            ElseIf baseStepCurrent Is Me.SummaryStepField Then
                HelpLauncher.ShowHelpTopic(Me, "RBSStep6")
            ElseIf baseStepCurrent Is Me.WelcomeStepField Then
                HelpLauncher.ShowHelpTopic(Me, "RBSStep0")
            ElseIf baseStepCurrent Is Me.AdvancedStepField Then
                HelpLauncher.ShowHelpTopic(Me, "RBSStep1ad")

            ElseIf baseStepCurrent Is Me.ConfirmStepField Then
                HelpLauncher.ShowHelpTopic(Me, "RBSStep2az")
            End If
        End Sub

        ''' <summary>
        ''' Public route to the protected help override. WizardForm's F1 handler calls it with
        ''' Nothing, which works because OnHelpClicked does not read its argument.
        ''' </summary>
        Friend Sub RequestHelp(ByVal e As System.EventArgs)
            Me.OnHelpClicked(e)
        End Sub

        ''' <summary>
        ''' Writes each changed page permission into its page file. Each hashtable key is a file
        ''' path and each value a raw permission string. The value is wrapped in the tag for
        ''' securityType: &lt;PRoles&gt; for ProprietoryRoles and None, &lt;WUG&gt; for
        ''' WindowsUsersGroups, &lt;AM&gt; for AzMan; any other type leaves it unwrapped. Files that
        ''' cannot be saved on the first pass are gathered, and the user is asked once about all of
        ''' them.
        ''' </summary>
        Private Sub updateAppSecurity(ByVal securityType As String)

            Dim settingValue As String
            Dim overwriteConfirmed As Boolean = False

            Dim imlFile As String
            Dim fileList As System.Collections.Generic.List(Of String)

            Dim hashTableOfPageSettings As Hashtable

            hashTableOfPageSettings = Me.DataSourceStepField.GetChangedPagePermissions()

            ' Save the files that could not be saved in a list so that
            ' we can ask once for all files for overwriting ....
            fileList = New System.Collections.Generic.List(Of String)()

            ' The loop runs at most twice. The first pass covers every page; a second pass runs
            ' only if the user agrees to overwrite, and it covers just the files that failed.
            Do
                For Each settingKey As String In hashTableOfPageSettings.Keys
                    settingValue = CStr(hashTableOfPageSettings(settingKey))
                    Select Case securityType
                        Case "ProprietoryRoles"

                            settingValue = "<PRoles>" + settingValue + "</PRoles>"

                        Case "WindowsUsersGroups"
                            settingValue = "<WUG>" + settingValue + "</WUG>"

                        Case "AzMan"
                            settingValue = "<AM>" + settingValue + "</AM>"

                        Case "None"
                            settingValue = "<PRoles>" + settingValue + "</PRoles>"

                    End Select
                    imlFile = settingKey

                    ' On the first pass overwriteConfirmed is False, so every file is tried; on
                    ' the second pass only files collected in fileList are retried. Example: with
                    ' pages A, B and C and B locked, pass one writes A and C and lists B; after
                    ' Overwrite, pass two touches only B.
                    If Not overwriteConfirmed OrElse fileList.Contains(imlFile) Then
                        ' CheckIfSaveSuccess receives overwriteConfirmed, which is True only on
                        ' the retry pass.
                        If MigrationHelpers.CheckIfSaveSuccess(imlFile, overwriteConfirmed, False, "saved") Then
                            ' The steps run as read, merge, write. The page's LoginRequired
                            ' attribute on BaseClasses:BasePageSettings is read from the file
                            ' text. FixSettingValue then merges the new section into it, so
                            ' sections for other security types are kept. Finally the whole text
                            ' is written back.
                            Dim pageTextOfFileA As String = DirectoryValidator.LoadFileText(imlFile)
                            Dim oldValueA As String = GalvaVik.Designer.DesignTemplateHelper.GetAttributeValue(pageTextOfFileA, _
                                    "BaseClasses:BasePageSettings", "LoginRequired")
                            Dim newValueA As String = Me.FixSettingValue(oldValueA, settingValue)
                            Dim newPageTextOfFileA As String = GalvaVik.Designer.DesignTemplateHelper.SetAttributeValue(pageTextOfFileA, _
                                    "BaseClasses:BasePageSettings", "LoginRequired", newValueA)
                            GalvaVik.Designer.SharedUtils.WriteTextFile(imlFile, newPageTextOfFileA, False, True)
                            ' Set after every successful write; a run that writes nothing leaves
                            ' the flag False, as the constructor set it.
                            RoleSecurityWizard.ChangesPending = True
                        Else
                            ' file could not be saved; ask the user before overwriting it
                            fileList.Add(imlFile)
                        End If
                    End If
                Next

                ' Leaves the loop when nothing failed or when this was already the retry pass.
                ' Files that fail again on the retry are added to fileList but are not offered to
                ' the user a second time.
                If fileList Is Nothing OrElse fileList.Count <= 0 OrElse overwriteConfirmed Then
                    Exit Do
                End If

                ' The first two entries of the returned array are passed to OverwriteForm together
                ' with the sorted, de-duplicated list of failed files.
                Dim customButtons() As String = MigrationHelpers.BuildFileLockMessageLines("modify")
                MigrationHelpers.SortAndRemoveDuplicates(fileList)
                Dim noMultipleFiles As String() = {"Overwrite", "No", ""}
                Dim dlgButtons As New ActivationOptions(noMultipleFiles)
                Dim fDl As New OverwriteForm(customButtons(0), customButtons(1), fileList, "Save Changes?", dlgButtons)
                Dim doOverWrite As System.Windows.Forms.DialogResult = fDl.ShowDialog()
                fDl.Dispose()
                ' No abandons the remaining files without retrying. Yes sets overwriteConfirmed
                ' and loops into the retry pass. Any other result leaves the loop. In every case,
                ' files already written on the first pass stay written.
                If doOverWrite = System.Windows.Forms.DialogResult.No Then
                    Return
                ElseIf doOverWrite <> System.Windows.Forms.DialogResult.Yes Then
                    Exit Do
                End If

                overwriteConfirmed = True
            Loop

        End Sub


        ''' <summary>
        ''' Merges a newly tagged setting into an existing LoginRequired value, so that only the
        ''' section of the same type is replaced. Both inputs count as empty when Nothing, and if
        ''' the two are equal after trimming, newValue is returned as is. The old value is first
        ''' normalised so that untagged text becomes a &lt;PRoles&gt; section. The new value is then
        ''' checked for WUG, PRoles and AM in that order; the first tag found decides which old
        ''' section the whole new value replaces or is appended after. A new value with none of
        ''' these tags replaces the old value outright.
        ''' </summary>
        Private Function FixSettingValue(ByVal oldValue As String, ByVal newValue As String) As String
            Dim returnValue As String
            If oldValue Is Nothing Then
                oldValue = ""
            End If

            If newValue Is Nothing Then
                newValue = ""
            End If

            If oldValue.Trim() = newValue.Trim() Then
                Return newValue
            End If

            ' Example: the old value "Admin;Guest" has no closing tag and is not empty, so it
            ' becomes "<PRoles>Admin;Guest</PRoles>". An empty old value skips both branches and
            ' stays empty.
            If (oldValue.IndexOf("</") = -1) And (oldValue.Length > 0) Then
                'Most likely this is the first time when we are saving some setting.
                'Hence, there should not be any xml tag in it .... 
                'Convert this into a Proprietary roles and write out 
                oldValue = "<PRoles>" + oldValue + "</PRoles>"
            ElseIf oldValue.Trim().IndexOf("<") > 0 Then
                ' Older value may be just a BASE path. Check for this case
                ' and add the Proprietory capital tags if necessary
                If oldValue.IndexOf("<PRoles>") = -1 Then
                    ' Text before the first tag becomes a PRoles section, so "Admin<WUG>x</WUG>"
                    ' becomes "<PRoles>Admin</PRoles><WUG>x</WUG>". This only happens when at
                    ' least one character comes before the first "<" after trimming.
                    oldValue = "<PRoles>" + oldValue.Substring(0, oldValue.IndexOf("<")) + _
                    "</PRoles>" + oldValue.Substring(oldValue.IndexOf("<"))
                Else
                    ' When a <PRoles> section already exists, any text before the first "<" is
                    ' dropped, so "x<PRoles>A</PRoles>" becomes "<PRoles>A</PRoles>".
                    oldValue = oldValue.Substring(oldValue.IndexOf("<"))
                End If
            End If

            ' Now we should have something in the type 
            ' <PRoles> things </PRoles> <badtags stuffs>
            If newValue.IndexOf("<WUG>") >= 0 Then

                ' Splices the new WUG section in place of the first old one. Example: for the old
                ' value "<PRoles>A</PRoles><WUG>x</WUG><AM>z</AM>" and the new value
                ' "<WUG>y</WUG>", beginTagIndex is 18 and endTagIndex is 30. The text kept before
                ' is "<PRoles>A</PRoles>" and the text kept after is "<AM>z</AM>", which gives
                ' "<PRoles>A</PRoles><WUG>y</WUG><AM>z</AM>".
                If oldValue.IndexOf("<WUG>") >= 0 Then
                    ' replace the old WUG sub setting with new one
                    Dim stringBeforeWUG As String
                    Dim stringAfterWUG As String
                    Dim beginTagIndex As Integer = oldValue.IndexOf("<WUG>")
                    stringBeforeWUG = oldValue.Substring(0, beginTagIndex)
                    ' Precondition for the splice: the old value must contain a matching "</WUG>"
                    ' after "<WUG>", so that the end index falls just past the closing tag.
                    Dim endTagIndex As Integer = oldValue.IndexOf("</WUG>") + "</WUG>".Length
                    stringAfterWUG = oldValue.Substring(endTagIndex, oldValue.Length - endTagIndex)
                    returnValue = stringBeforeWUG + newValue + stringAfterWUG
                Else
                    ' With no WUG section yet, the new section is appended after everything
                    ' already present, so "<PRoles>A</PRoles>" becomes
                    ' "<PRoles>A</PRoles><WUG>y</WUG>".
                    returnValue = oldValue + newValue
                End If


            ElseIf newValue.IndexOf("<PRoles>") >= 0 Then
                ' Same splice as the WUG branch, applied to the PRoles section.
                If oldValue.IndexOf("<PRoles>") >= 0 Then
                    ' replace the old PRoles sub setting with new one
                    Dim stringBeforeWUG As String
                    Dim stringAfterWUG As String
                    Dim beginTagIndex As Integer = oldValue.IndexOf("<PRoles>")
                    stringBeforeWUG = oldValue.Substring(0, beginTagIndex)
                    Dim endTagIndex As Integer = oldValue.IndexOf("</PRoles>") + "</PRoles>".Length
                    stringAfterWUG = oldValue.Substring(endTagIndex, oldValue.Length - endTagIndex)
                    returnValue = stringBeforeWUG + newValue + stringAfterWUG
                Else
                    returnValue = oldValue + newValue
                End If

            ElseIf newValue.IndexOf("<AM>") >= 0 Then
                ' Same splice for the AM section. It is reached only when the new value has no WUG
                ' or PRoles tag; updateAppSecurity always passes a single tagged section.
                If oldValue.IndexOf("<AM>") >= 0 Then
                    ' replace the old AM sub setting with new one
                    Dim stringBeforeWUG As String
                    Dim stringAfterWUG As String
                    Dim beginTagIndex As Integer = oldValue.IndexOf("<AM>")
                    stringBeforeWUG = oldValue.Substring(0, beginTagIndex)
                    Dim endTagIndex As Integer = oldValue.IndexOf("</AM>") + "</AM>".Length
                    stringAfterWUG = oldValue.Substring(endTagIndex, oldValue.Length - endTagIndex)
                    returnValue = stringBeforeWUG + newValue + stringAfterWUG
                Else
                    returnValue = oldValue + newValue
                End If

            Else
                ' This is a case, no xml tag .... 
                ' just return the newValue .....
                returnValue = newValue
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Opens the video topic for this wizard, whichever step is current.
        ''' </summary>
        Protected Overloads Overrides Sub OnVideoClicked(ByVal e As System.EventArgs)
            HelpLauncher.OpenVideos("Video:RoleBasedSecurity")
        End Sub
    End Class

    Partial Friend Class RoleUserStep
        Inherits TSWizards.BaseStep

        ''' <summary>
        ''' Plain backing fields for the properties below; nothing in this class validates or
        ''' derives them.
        ''' </summary>
        Friend RoleIdField As String
        Friend UserIdField As String
        Friend RoleLabelField As String
        ''' <summary>
        ''' IncrementErrorCount raises it, and ShowNoRoleStore and ErrorCount read it. The
        ''' constructor resets it to zero after SetupStep has run.
        ''' </summary>
        Friend ErrorCountField As Integer
        Friend UserLabelField As String
        Friend DefaultRoleField As String
        Friend DefaultUserField As String
        Friend LastRoleField As String
        Friend StepTitleField As String
        Friend DbConnectionField As BaseClasses.Configuration.DatabaseConnection
        ''' <summary>
        ''' PreviousRoleField is normally filled by the CurrentRole setter, which moves the old
        ''' current role here before storing the new one.
        ''' </summary>
        Friend PreviousRoleField As ListItem2
        Friend CurrentRoleField As ListItem2
        Friend ComponentsField As System.ComponentModel.IContainer
        Friend WithEvents InstructionsLabelField As System.Windows.Forms.Label
        Friend WithEvents usrInfoTipRoleID As InfoIconControl
        Friend WithEvents RoleIdComboField As System.Windows.Forms.ComboBox
        Friend WithEvents RoleIdLabelField As System.Windows.Forms.Label
        Friend WithEvents UserInfoTipField As InfoIconControl
        Friend WithEvents UserIdComboField As System.Windows.Forms.ComboBox
        Friend WithEvents UserIdLabelField As System.Windows.Forms.Label
        Friend WithEvents ErrorProviderField As System.Windows.Forms.ErrorProvider
        Friend WithEvents DbGroupTableField As ConnectionSettingsControl
        Friend ValidatedField As Boolean = False

        ''' <summary>
        ''' Builds the controls first and then runs SetupStep. After that it clears the error count
        ''' and fills the categories and watermarks. Because ErrorCountField is reset after
        ''' SetupStep, any errors counted during setup are discarded.
        ''' </summary>
        Sub New()
            Me.InitializeComponent()
            Me.SetupStep()

            Me.ErrorCountField = 0
            Me.InitCategories()
            Me.UpdateWatermarks()

        End Sub

        Friend Property RoleId() As String
            Get
                Return RoleIdField
            End Get
            Set(ByVal Value As String)
                RoleIdField = Value
            End Set
        End Property

        Friend Property UserId() As String
            Get
                Return UserIdField
            End Get
            Set(ByVal Value As String)
                UserIdField = Value
            End Set
        End Property

        Friend Property RoleLabel() As String
            Get
                Return RoleLabelField
            End Get
            Set(ByVal Value As String)
                RoleLabelField = Value
            End Set
        End Property

        ''' <summary>
        ''' True when no error has been counted, meaning the count is zero or below; False once at
        ''' least one error is recorded.
        ''' </summary>
        Private Function ShowNoRoleStore() As Boolean
            If Me.ErrorCountField > 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        Friend ReadOnly Property ErrorCount() As Integer
            Get
                Return ErrorCountField
            End Get
        End Property

        Friend ReadOnly Property Title() As String
            Get
                Return StepTitleField
            End Get
        End Property

        ''' <summary>
        ''' Write-only: the step receives a connection from outside and keeps it in
        ''' DbConnectionField.
        ''' </summary>
        Friend WriteOnly Property CurrentDatabaseConnection() As BaseClasses.Configuration.DatabaseConnection
            Set(ByVal Value As BaseClasses.Configuration.DatabaseConnection)
                Me.DbConnectionField = Value
            End Set
        End Property

        Friend Property PreviousRole() As ListItem2
            Get
                Return Me.PreviousRoleField
            End Get
            Set(ByVal Value As ListItem2)
                Me.PreviousRoleField = Value
            End Set
        End Property

        ''' <summary>
        ''' Each assignment shifts the history by one. Setting A and then B leaves CurrentRole = B
        ''' and PreviousRole = A; assigning the same object twice makes both refer to it.
        ''' </summary>
        Friend Property CurrentRole() As ListItem2
            Get
                Return Me.CurrentRoleField
            End Get
            Set(ByVal Value As ListItem2)
                Me.PreviousRoleField = Me.CurrentRoleField
                Me.CurrentRoleField = Value
            End Set
        End Property

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (ComponentsField Is Nothing) Then
                    ComponentsField.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Property IsValidated() As Boolean
            Get
                Return ValidatedField
            End Get
            Set(ByVal Value As Boolean)
                ValidatedField = Value
            End Set
        End Property

        ''' <summary>
        ''' Adds one to the error count. No value is ever assigned to the function result, so
        ''' callers get Nothing.
        ''' </summary>
        Private Function IncrementErrorCount() As Object
            ErrorCountField += 1
        End Function


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.ComponentsField = New System.ComponentModel.Container()
            Me.InstructionsLabelField = New System.Windows.Forms.Label()
            Me.usrInfoTipRoleID = New InfoIconControl()
            Me.RoleIdComboField = New System.Windows.Forms.ComboBox()
            Me.RoleIdLabelField = New System.Windows.Forms.Label()
            Me.UserInfoTipField = New InfoIconControl()
            Me.UserIdComboField = New System.Windows.Forms.ComboBox()
            Me.UserIdLabelField = New System.Windows.Forms.Label()
            Me.ErrorProviderField = New System.Windows.Forms.ErrorProvider(Me.ComponentsField)
            Me.UserNameLabelField = New System.Windows.Forms.Label()
            Me.PasswordLabelField = New System.Windows.Forms.Label()
            Me.UserNameComboField = New System.Windows.Forms.ComboBox()
            Me.PasswordComboField = New System.Windows.Forms.ComboBox()
            Me.UserIdComboField = New System.Windows.Forms.ComboBox()
            Me.UserIdLabelField = New System.Windows.Forms.Label()
            Me.InstructionsLabelField = New System.Windows.Forms.Label()
            Me.UserNameInfoTipField = New InfoIconControl()
            Me.PasswordInfoTipField = New InfoIconControl()
            Me.UserIdInfoTipField = New InfoIconControl()
            Me.ErrorProviderField = New System.Windows.Forms.ErrorProvider(Me.ComponentsField)
            Me.WarningLabelField = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'InstructionsLabelField
            '
            Me.InstructionsLabelField.Name = "InstructionsLabelField"
            Me.InstructionsLabelField.Location = New System.Drawing.Point(8, 8)
            Me.InstructionsLabelField.Size = New System.Drawing.Size(320, 20)
            Me.InstructionsLabelField.TabIndex = 0
            Me.InstructionsLabelField.Text = "Instructions"
            Me.Controls.Add(Me.InstructionsLabelField)
            '
            'usrInfoTipRoleID
            '
            Me.usrInfoTipRoleID.Name = "usrInfoTipRoleID"
            Me.usrInfoTipRoleID.Location = New System.Drawing.Point(8, 34)
            Me.usrInfoTipRoleID.Size = New System.Drawing.Size(16, 16)
            Me.usrInfoTipRoleID.TabIndex = 1
            Me.Controls.Add(Me.usrInfoTipRoleID)
            '
            'RoleIdComboField
            '
            Me.RoleIdComboField.Name = "RoleIdComboField"
            Me.RoleIdComboField.Location = New System.Drawing.Point(8, 56)
            Me.RoleIdComboField.Size = New System.Drawing.Size(320, 21)
            Me.RoleIdComboField.TabIndex = 2
            Me.Controls.Add(Me.RoleIdComboField)
            '
            'RoleIdLabelField
            '
            Me.RoleIdLabelField.Name = "RoleIdLabelField"
            Me.RoleIdLabelField.Location = New System.Drawing.Point(8, 83)
            Me.RoleIdLabelField.Size = New System.Drawing.Size(320, 20)
            Me.RoleIdLabelField.TabIndex = 3
            Me.RoleIdLabelField.Text = "Role Id"
            Me.Controls.Add(Me.RoleIdLabelField)
            '
            'UserInfoTipField
            '
            Me.UserInfoTipField.Name = "UserInfoTipField"
            Me.UserInfoTipField.Location = New System.Drawing.Point(8, 109)
            Me.UserInfoTipField.Size = New System.Drawing.Size(16, 16)
            Me.UserInfoTipField.TabIndex = 4
            Me.Controls.Add(Me.UserInfoTipField)
            '
            'UserIdComboField
            '
            Me.UserIdComboField.Name = "UserIdComboField"
            Me.UserIdComboField.Location = New System.Drawing.Point(8, 131)
            Me.UserIdComboField.Size = New System.Drawing.Size(320, 21)
            Me.UserIdComboField.TabIndex = 5
            Me.Controls.Add(Me.UserIdComboField)
            '
            'UserIdLabelField
            '
            Me.UserIdLabelField.Name = "UserIdLabelField"
            Me.UserIdLabelField.Location = New System.Drawing.Point(8, 158)
            Me.UserIdLabelField.Size = New System.Drawing.Size(320, 20)
            Me.UserIdLabelField.TabIndex = 6
            Me.UserIdLabelField.Text = "User Id"
            Me.Controls.Add(Me.UserIdLabelField)
            '
            'UserNameLabelField
            '
            Me.UserNameLabelField.Name = "UserNameLabelField"
            Me.UserNameLabelField.Location = New System.Drawing.Point(8, 184)
            Me.UserNameLabelField.Size = New System.Drawing.Size(320, 20)
            Me.UserNameLabelField.TabIndex = 7
            Me.UserNameLabelField.Text = "User Name"
            Me.Controls.Add(Me.UserNameLabelField)
            '
            'PasswordLabelField
            '
            Me.PasswordLabelField.Name = "PasswordLabelField"
            Me.PasswordLabelField.Location = New System.Drawing.Point(8, 210)
            Me.PasswordLabelField.Size = New System.Drawing.Size(320, 20)
            Me.PasswordLabelField.TabIndex = 8
            Me.PasswordLabelField.Text = "Password"
            Me.Controls.Add(Me.PasswordLabelField)
            '
            'UserNameComboField
            '
            Me.UserNameComboField.Name = "UserNameComboField"
            Me.UserNameComboField.Location = New System.Drawing.Point(8, 236)
            Me.UserNameComboField.Size = New System.Drawing.Size(320, 21)
            Me.UserNameComboField.TabIndex = 9
            Me.Controls.Add(Me.UserNameComboField)
            '
            'PasswordComboField
            '
            Me.PasswordComboField.Name = "PasswordComboField"
            Me.PasswordComboField.Location = New System.Drawing.Point(8, 263)
            Me.PasswordComboField.Size = New System.Drawing.Size(320, 21)
            Me.PasswordComboField.TabIndex = 10
            Me.Controls.Add(Me.PasswordComboField)
            '
            'UserIdComboField
            '
            Me.UserIdComboField.Name = "UserIdComboField"
            Me.UserIdComboField.Location = New System.Drawing.Point(8, 290)
            Me.UserIdComboField.Size = New System.Drawing.Size(320, 21)
            Me.UserIdComboField.TabIndex = 11
            Me.Controls.Add(Me.UserIdComboField)
            '
            'UserIdLabelField
            '
            Me.UserIdLabelField.Name = "UserIdLabelField"
            Me.UserIdLabelField.Location = New System.Drawing.Point(8, 317)
            Me.UserIdLabelField.Size = New System.Drawing.Size(320, 20)
            Me.UserIdLabelField.TabIndex = 12
            Me.UserIdLabelField.Text = "User Id"
            Me.Controls.Add(Me.UserIdLabelField)
            '
            'InstructionsLabelField
            '
            Me.InstructionsLabelField.Name = "InstructionsLabelField"
            Me.InstructionsLabelField.Location = New System.Drawing.Point(8, 343)
            Me.InstructionsLabelField.Size = New System.Drawing.Size(320, 20)
            Me.InstructionsLabelField.TabIndex = 13
            Me.InstructionsLabelField.Text = "Instructions"
            Me.Controls.Add(Me.InstructionsLabelField)
            '
            'UserNameInfoTipField
            '
            Me.UserNameInfoTipField.Name = "UserNameInfoTipField"
            Me.UserNameInfoTipField.Location = New System.Drawing.Point(8, 369)
            Me.UserNameInfoTipField.Size = New System.Drawing.Size(16, 16)
            Me.UserNameInfoTipField.TabIndex = 14
            Me.Controls.Add(Me.UserNameInfoTipField)
            '
            'PasswordInfoTipField
            '
            Me.PasswordInfoTipField.Name = "PasswordInfoTipField"
            Me.PasswordInfoTipField.Location = New System.Drawing.Point(8, 391)
            Me.PasswordInfoTipField.Size = New System.Drawing.Size(16, 16)
            Me.PasswordInfoTipField.TabIndex = 15
            Me.Controls.Add(Me.PasswordInfoTipField)
            '
            'UserIdInfoTipField
            '
            Me.UserIdInfoTipField.Name = "UserIdInfoTipField"
            Me.UserIdInfoTipField.Location = New System.Drawing.Point(8, 413)
            Me.UserIdInfoTipField.Size = New System.Drawing.Size(16, 16)
            Me.UserIdInfoTipField.TabIndex = 16
            Me.Controls.Add(Me.UserIdInfoTipField)
            '
            'WarningLabelField
            '
            Me.WarningLabelField.Name = "WarningLabelField"
            Me.WarningLabelField.Location = New System.Drawing.Point(8, 435)
            Me.WarningLabelField.Size = New System.Drawing.Size(320, 20)
            Me.WarningLabelField.TabIndex = 17
            Me.WarningLabelField.Text = "Warning"
            Me.Controls.Add(Me.WarningLabelField)
            '
            'RoleUserStep
            '
            Me.DbGroupTableField = New ConnectionSettingsControl()
            Me.DbGroupTableField.Name = "DbGroupTableField"
            Me.DbGroupTableField.Location = New System.Drawing.Point(8, 461)
            Me.DbGroupTableField.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.DbGroupTableField)
            Me.AutoScroll = True
            Me.ClientSize = New System.Drawing.Size(480, 469)
            Me.Name = "RoleUserStep"
            Me.ResumeLayout(False)
        End Sub
    End Class

#Region "Role Based Security Wizard form"
    Partial Friend Class WizardForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Shadows the inherited HelpRequested member with a plain Boolean flag that starts False.
        ''' </summary>
        Friend Shadows HelpRequested As Boolean = False

        ''' <summary>
        ''' Registers itself in the shared InstanceField, so CurrentForm returns the most recently
        ''' constructed form. It also turns on KeyPreview, so the form's KeyDown sees F1 before the
        ''' focused child control does.
        ''' </summary>
        Friend Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            InstanceField = Me
            Me.KeyPreview = True

        End Sub

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (ComponentsField Is Nothing) Then
                    ComponentsField.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend ComponentsField As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WizardForm))
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(840, 532)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "SecurityTypeWizard"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Application Security Wizard"

        End Sub

        ''' <summary>
        ''' Must be assigned before F1 is pressed, because the KeyDown handler calls RequestHelp on
        ''' it without a Nothing check.
        ''' </summary>
        Friend WizardField As RoleBasedSecurityWizard = Nothing
        ''' <summary>
        ''' Shared across the process; each new WizardForm overwrites it with itself.
        ''' </summary>
        Friend Shared InstanceField As WizardForm

        ''' <summary>
        ''' These are the Win32 values of the WM_SYSCOMMAND message and its SC_CLOSE command, which
        ''' Windows sends when a window is closed from the system menu or title bar.
        ''' </summary>
        Friend Const WmSysCommand As Integer = &H112
        Friend Const ScClose As Integer = &HF060

        Friend ReadOnly Property Wizard() As RoleBasedSecurityWizard
            Get
                Return WizardField
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentForm() As WizardForm
            Get
                Return InstanceField
            End Get
        End Property

        ''' <summary>
        ''' On F1 with no Shift, Control or Alt, opens help for the current wizard step, using the
        ''' same topic lookup as the wizard's Help button.
        ''' </summary>
        Private Sub SecurityTypeWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            If ((e.KeyData = Keys.F1) AndAlso (Not e.Shift) AndAlso Not (e.Control) AndAlso Not (e.Alt)) Then
                Me.WizardField.RequestHelp(Nothing)
            End If
        End Sub
    End Class
#End Region

#Region "Wizard Step 1 - User Store Window"
    Partial Friend Class CredentialsStep
        Inherits TSWizards.BaseStep

        ''' <summary>
        ''' These values start empty and are exposed read-only below. Other classes in the assembly
        ''' can still assign these Friend fields directly.
        ''' </summary>
        Friend UserNameValue As String = ""
        Friend PasswordValue As String = ""
        Friend UserIdValue As String = ""

        Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' SetupStep and SetControlWidths run after InitializeComponent, so the controls they
            ' work on already exist; InitializeValues runs last.
            Me.SetupStep()
            Me.SetControlWidths()
            Me.InitializeValues()
        End Sub

        Friend ReadOnly Property UserName() As String
            Get
                Return UserNameValue
            End Get
        End Property

        Friend ReadOnly Property Password() As String
            Get
                Return PasswordValue
            End Get
        End Property

        Friend ReadOnly Property UserId() As String
            Get
                Return UserIdValue
            End Get
        End Property

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (ComponentsField Is Nothing) Then
                    ComponentsField.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Component Designer
        Friend ComponentsField As System.ComponentModel.IContainer

#Region "Form Controls"

        Friend WithEvents UserNameLabelField As System.Windows.Forms.Label
        Friend WithEvents PasswordLabelField As System.Windows.Forms.Label
        Friend WithEvents UserNameComboField As System.Windows.Forms.ComboBox
        Friend WithEvents PasswordComboField As System.Windows.Forms.ComboBox
        Friend WithEvents UserIdComboField As System.Windows.Forms.ComboBox
        Friend WithEvents UserIdLabelField As System.Windows.Forms.Label
        Friend WithEvents InstructionsLabelField As System.Windows.Forms.Label
        Friend WithEvents UserNameInfoTipField As InfoIconControl
        Friend WithEvents PasswordInfoTipField As InfoIconControl
        Friend WithEvents UserIdInfoTipField As InfoIconControl
        Friend WithEvents ErrorProviderField As System.Windows.Forms.ErrorProvider
        Friend WithEvents DbGroupTableField As ConnectionSettingsControl
        Friend WithEvents WarningLabelField As System.Windows.Forms.Label

#End Region


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.ComponentsField = New System.ComponentModel.Container()
            Me.InstructionsLabelField = New System.Windows.Forms.Label()
            Me.usrInfoTipRoleID = New InfoIconControl()
            Me.RoleIdComboField = New System.Windows.Forms.ComboBox()
            Me.RoleIdLabelField = New System.Windows.Forms.Label()
            Me.UserInfoTipField = New InfoIconControl()
            Me.UserIdComboField = New System.Windows.Forms.ComboBox()
            Me.UserIdLabelField = New System.Windows.Forms.Label()
            Me.ErrorProviderField = New System.Windows.Forms.ErrorProvider(Me.ComponentsField)
            Me.UserNameLabelField = New System.Windows.Forms.Label()
            Me.PasswordLabelField = New System.Windows.Forms.Label()
            Me.UserNameComboField = New System.Windows.Forms.ComboBox()
            Me.PasswordComboField = New System.Windows.Forms.ComboBox()
            Me.UserIdComboField = New System.Windows.Forms.ComboBox()
            Me.UserIdLabelField = New System.Windows.Forms.Label()
            Me.InstructionsLabelField = New System.Windows.Forms.Label()
            Me.UserNameInfoTipField = New InfoIconControl()
            Me.PasswordInfoTipField = New InfoIconControl()
            Me.UserIdInfoTipField = New InfoIconControl()
            Me.ErrorProviderField = New System.Windows.Forms.ErrorProvider(Me.ComponentsField)
            Me.WarningLabelField = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'InstructionsLabelField
            '
            Me.InstructionsLabelField.Name = "InstructionsLabelField"
            Me.InstructionsLabelField.Location = New System.Drawing.Point(8, 8)
            Me.InstructionsLabelField.Size = New System.Drawing.Size(320, 20)
            Me.InstructionsLabelField.TabIndex = 0
            Me.InstructionsLabelField.Text = "Instructions"
            Me.Controls.Add(Me.InstructionsLabelField)
            '
            'usrInfoTipRoleID
            '
            Me.usrInfoTipRoleID.Name = "usrInfoTipRoleID"
            Me.usrInfoTipRoleID.Location = New System.Drawing.Point(8, 34)
            Me.usrInfoTipRoleID.Size = New System.Drawing.Size(16, 16)
            Me.usrInfoTipRoleID.TabIndex = 1
            Me.Controls.Add(Me.usrInfoTipRoleID)
            '
            'RoleIdComboField
            '
            Me.RoleIdComboField.Name = "RoleIdComboField"
            Me.RoleIdComboField.Location = New System.Drawing.Point(8, 56)
            Me.RoleIdComboField.Size = New System.Drawing.Size(320, 21)
            Me.RoleIdComboField.TabIndex = 2
            Me.Controls.Add(Me.RoleIdComboField)
            '
            'RoleIdLabelField
            '
            Me.RoleIdLabelField.Name = "RoleIdLabelField"
            Me.RoleIdLabelField.Location = New System.Drawing.Point(8, 83)
            Me.RoleIdLabelField.Size = New System.Drawing.Size(320, 20)
            Me.RoleIdLabelField.TabIndex = 3
            Me.RoleIdLabelField.Text = "Role Id"
            Me.Controls.Add(Me.RoleIdLabelField)
            '
            'UserInfoTipField
            '
            Me.UserInfoTipField.Name = "UserInfoTipField"
            Me.UserInfoTipField.Location = New System.Drawing.Point(8, 109)
            Me.UserInfoTipField.Size = New System.Drawing.Size(16, 16)
            Me.UserInfoTipField.TabIndex = 4
            Me.Controls.Add(Me.UserInfoTipField)
            '
            'UserIdComboField
            '
            Me.UserIdComboField.Name = "UserIdComboField"
            Me.UserIdComboField.Location = New System.Drawing.Point(8, 131)
            Me.UserIdComboField.Size = New System.Drawing.Size(320, 21)
            Me.UserIdComboField.TabIndex = 5
            Me.Controls.Add(Me.UserIdComboField)
            '
            'UserIdLabelField
            '
            Me.UserIdLabelField.Name = "UserIdLabelField"
            Me.UserIdLabelField.Location = New System.Drawing.Point(8, 158)
            Me.UserIdLabelField.Size = New System.Drawing.Size(320, 20)
            Me.UserIdLabelField.TabIndex = 6
            Me.UserIdLabelField.Text = "User Id"
            Me.Controls.Add(Me.UserIdLabelField)
            '
            'UserNameLabelField
            '
            Me.UserNameLabelField.Name = "UserNameLabelField"
            Me.UserNameLabelField.Location = New System.Drawing.Point(8, 184)
            Me.UserNameLabelField.Size = New System.Drawing.Size(320, 20)
            Me.UserNameLabelField.TabIndex = 7
            Me.UserNameLabelField.Text = "User Name"
            Me.Controls.Add(Me.UserNameLabelField)
            '
            'PasswordLabelField
            '
            Me.PasswordLabelField.Name = "PasswordLabelField"
            Me.PasswordLabelField.Location = New System.Drawing.Point(8, 210)
            Me.PasswordLabelField.Size = New System.Drawing.Size(320, 20)
            Me.PasswordLabelField.TabIndex = 8
            Me.PasswordLabelField.Text = "Password"
            Me.Controls.Add(Me.PasswordLabelField)
            '
            'UserNameComboField
            '
            Me.UserNameComboField.Name = "UserNameComboField"
            Me.UserNameComboField.Location = New System.Drawing.Point(8, 236)
            Me.UserNameComboField.Size = New System.Drawing.Size(320, 21)
            Me.UserNameComboField.TabIndex = 9
            Me.Controls.Add(Me.UserNameComboField)
            '
            'PasswordComboField
            '
            Me.PasswordComboField.Name = "PasswordComboField"
            Me.PasswordComboField.Location = New System.Drawing.Point(8, 263)
            Me.PasswordComboField.Size = New System.Drawing.Size(320, 21)
            Me.PasswordComboField.TabIndex = 10
            Me.Controls.Add(Me.PasswordComboField)
            '
            'UserIdComboField
            '
            Me.UserIdComboField.Name = "UserIdComboField"
            Me.UserIdComboField.Location = New System.Drawing.Point(8, 290)
            Me.UserIdComboField.Size = New System.Drawing.Size(320, 21)
            Me.UserIdComboField.TabIndex = 11
            Me.Controls.Add(Me.UserIdComboField)
            '
            'UserIdLabelField
            '
            Me.UserIdLabelField.Name = "UserIdLabelField"
            Me.UserIdLabelField.Location = New System.Drawing.Point(8, 317)
            Me.UserIdLabelField.Size = New System.Drawing.Size(320, 20)
            Me.UserIdLabelField.TabIndex = 12
            Me.UserIdLabelField.Text = "User Id"
            Me.Controls.Add(Me.UserIdLabelField)
            '
            'InstructionsLabelField
            '
            Me.InstructionsLabelField.Name = "InstructionsLabelField"
            Me.InstructionsLabelField.Location = New System.Drawing.Point(8, 343)
            Me.InstructionsLabelField.Size = New System.Drawing.Size(320, 20)
            Me.InstructionsLabelField.TabIndex = 13
            Me.InstructionsLabelField.Text = "Instructions"
            Me.Controls.Add(Me.InstructionsLabelField)
            '
            'UserNameInfoTipField
            '
            Me.UserNameInfoTipField.Name = "UserNameInfoTipField"
            Me.UserNameInfoTipField.Location = New System.Drawing.Point(8, 369)
            Me.UserNameInfoTipField.Size = New System.Drawing.Size(16, 16)
            Me.UserNameInfoTipField.TabIndex = 14
            Me.Controls.Add(Me.UserNameInfoTipField)
            '
            'PasswordInfoTipField
            '
            Me.PasswordInfoTipField.Name = "PasswordInfoTipField"
            Me.PasswordInfoTipField.Location = New System.Drawing.Point(8, 391)
            Me.PasswordInfoTipField.Size = New System.Drawing.Size(16, 16)
            Me.PasswordInfoTipField.TabIndex = 15
            Me.Controls.Add(Me.PasswordInfoTipField)
            '
            'UserIdInfoTipField
            '
            Me.UserIdInfoTipField.Name = "UserIdInfoTipField"
            Me.UserIdInfoTipField.Location = New System.Drawing.Point(8, 413)
            Me.UserIdInfoTipField.Size = New System.Drawing.Size(16, 16)
            Me.UserIdInfoTipField.TabIndex = 16
            Me.Controls.Add(Me.UserIdInfoTipField)
            '
            'WarningLabelField
            '
            Me.WarningLabelField.Name = "WarningLabelField"
            Me.WarningLabelField.Location = New System.Drawing.Point(8, 435)
            Me.WarningLabelField.Size = New System.Drawing.Size(320, 20)
            Me.WarningLabelField.TabIndex = 17
            Me.WarningLabelField.Text = "Warning"
            Me.Controls.Add(Me.WarningLabelField)
            '
            'CredentialsStep
            '
            Me.AutoScroll = True
            Me.ClientSize = New System.Drawing.Size(480, 469)
            Me.Name = "CredentialsStep"
            Me.ResumeLayout(False)
        End Sub
    End Class
#End Region

End Namespace
