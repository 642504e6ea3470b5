Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports GalvaVik.DesignerUI

Public Class UiMembersTests

    <Fact>
    Public Sub CookieSettingsFormOpensWithTheRoleManagerDefaults()
        ' A new form already holds the role manager defaults: cookie name ".ASPXROLES", caching
        ' off, sliding expiration on and protection "All".
        Using form As New CookieSettingsForm()
            Assert.True(form.IsLoaded)
            Assert.Equal(".ASPXROLES", form.tbxCookieName.Text)
            Assert.Equal(New Object() {"true", "false"}, form.cbxCacheRolesInCookie.Items.Cast(Of Object)().ToArray())
            Assert.Equal("false", form.cbxCacheRolesInCookie.SelectedItem)
            Assert.Equal("true", form.cbxCookieSlidingExpiration.SelectedItem)
            Assert.Equal("All", form.cbxCookieProtection.SelectedItem)
        End Using
    End Sub

    <Fact>
    Public Sub DomainListSkipsDomainsTheBoxAlreadyHoldsIgnoringCaseAndSpaces()
        Using stepControl As New DomainSourceStep()
            ' "corp.example" and " CORP.EXAMPLE " count as one domain once trimmed and compared
            ' without case, so only the first is added; True adds the items checked.
            stepControl.DoPopulateStringListBox(New List(Of String) From {"corp.example", " CORP.EXAMPLE ", "lab.example"}, True)
            ' "Lab.Example" matches the "lab.example" already there, so it is skipped and stays
            ' checked, while "new.example" is added unchecked because of False.
            stepControl.DoPopulateStringListBox(New List(Of String) From {"Lab.Example", "new.example"}, False)
            Assert.Equal(New Object() {"corp.example", "lab.example", "new.example"}, stepControl.cbxStrings.Items.Cast(Of Object)().ToArray())
            Assert.True(stepControl.cbxStrings.GetItemChecked(1))
            Assert.False(stepControl.cbxStrings.GetItemChecked(2))
        End Using
    End Sub

    <Fact>
    Public Sub WizardStepThatCannotProceedFailsAndStillSignals()
        Using stepControl As New WizardStep()
            Dim failed As WizardStep = Nothing
            Dim changed As Boolean = False
            AddHandler stepControl.StepFailed, Sub(s) failed = s
            AddHandler stepControl.StepChanged, Sub(s, nextName) changed = True
            Dim signal As New AutoResetEvent(False)
            ' A bare step with Nothing arguments cannot go on, so it raises StepFailed with
            ' itself, never raises StepChanged and stays unfinished, yet it still sets the signal
            ' so a waiting thread is released.
            stepControl.ProcessAndSignal(Nothing, Nothing, signal)
            Assert.Same(stepControl, failed)
            Assert.False(changed)
            Assert.False(stepControl.IsFinished)
            ' WaitOne(0) only tests the event's state and never blocks.
            Assert.True(signal.WaitOne(0))
        End Using
    End Sub

    <Fact>
    Public Sub CustomCodeStepStaysWhileItsCodeIsInvalid()
        Using stepControl As New CustomCodeStep()
            stepControl.IsCodeValid = False
            stepControl.ErrorList = New ArrayList From {"Line 3: ')' expected.", "Line 9: Name 'x' is not declared."}
            Dim e As New System.ComponentModel.CancelEventArgs()
            ' Invalid code cancels the step, and the error text on the completed label carries the
            ' listed errors, including the last one.
            stepControl.OnValidateStep(e)
            Assert.True(e.Cancel)
            Assert.Contains("Line 9", stepControl.ErrorProviderControl.GetError(stepControl.CompletedLabelControl))

            stepControl.IsCodeValid = True
            e = New System.ComponentModel.CancelEventArgs()
            ' Once the code is valid, the step is not cancelled and the label's error is reset to
            ' "".
            stepControl.OnValidateStep(e)
            Assert.False(e.Cancel)
            Assert.Equal("", stepControl.ErrorProviderControl.GetError(stepControl.CompletedLabelControl))
        End Using
    End Sub

    <Fact>
    Public Sub NewQueryNameDialogOkClosesWithOk()
        Dim dialog As New NewQueryNameDialog()
        ' The dialog is shown first, because PerformClick does nothing unless the button can be
        ' selected.
        dialog.Show()
        dialog.btnOK.PerformClick()
        Assert.Equal(DialogResult.OK, dialog.DialogResult)
        dialog.Dispose()
    End Sub

    ' The Remove button of one WHERE clause, answered Yes, takes only that clause off the query.
    <Fact>
    Public Sub DataBindingRemoveTakesOnlyTheChosenWhereClause()
        Dim query As New GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition()
        For Each position As Integer In {1, 2}
            ' The two clauses sit under keys 1 and 2 and differ only in their field, so the key
            ' left afterwards shows which one was removed.
            query.whereClauses(position) = New SortedList From {{"TableAlias", "O"}, {"Field", "Field" & position}, {"Operator", "Equals"}, {"Operand.Value", "7"}}
        Next
        Dim owner As New TagBinderBase()
        owner.QDefn = query
        Using editor As New DataBindingEditor(), yes As New System.Windows.Forms.Timer() With {.Interval = 200}
            editor._owner = owner
            editor.Query = query
            editor.OnUrlButtonClick(New Button(), EventArgs.Empty)
            ' A modal message box keeps pumping messages, so this UI-thread timer fires while the
            ' box is open and answers it Yes.
            AddHandler yes.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(f) f.DialogResult = DialogResult.Yes)
            yes.Start()
            editor.OnRemoveClauseClick(editor.WhereClausesPanelControl.Controls("btnRemove1"), EventArgs.Empty)
            ' Only clause 2 is left after removing clause 1.
            Assert.Equal(New Object() {2}, query.whereClauses.Keys.Cast(Of Object)().ToArray())
        End Using
    End Sub

    ' A binder page whose button list is filled from a layout.
    Private Class ButtonListPage
        Inherits TagBinderBase

        Friend Function ButtonsOf(ByVal layout As String) As String()
            Dim list As New ComboBox()
            ' The list is filled with Nothing as the first argument and the layout file's path.
            PopulateButtons(Nothing, layout, list)
            Return list.Items.Cast(Of Object)().Select(Function(item) item.ToString()).ToArray()
        End Function
    End Class

    ' The button list offers GEN:USE only with Type Button.
    <Fact>
    Public Sub ButtonListOffersGenUseOnlyOfTypeButton()
        ' A random name in the temp folder keeps runs from sharing a file, and the Finally below
        ' deletes it even if the test fails.
        Dim layout As String = IO.Path.Combine(IO.Path.GetTempPath(), "gvbuttons_" & Guid.NewGuid().ToString("N") & ".html")
        IO.File.WriteAllText(layout, "<html><GEN:USE NAME=""Logo"" FILE=""Logo.html"" Type=""Image"" /><GEN:USE NAME=""Save"" FILE=""Save.html"" Type=""Button"" /><GEN:BUTTON NAME=""Cancel"" /></html>")
        Try
            Using page As New ButtonListPage()
                ' "Logo" is left out because its Type is Image; "Save" (Type Button) and the
                ' GEN:BUTTON "Cancel" follow the placeholder in file order.
                Assert.Equal(New String() {"<Please Select>", "Save", "Cancel"}, page.ButtonsOf(layout))
            End Using
        Finally
            IO.File.Delete(layout)
        End Try
    End Sub

    ' A list box filled from pairs selects the pair whose value, not label, matches.
    <Fact>
    Public Sub ListBoxSelectsThePairWhoseValueMatches()
        Dim box As New ListBox()
        Using owner As New TagBinderBase()
            ' "B" matches the value of the Blue pair, so index 1 is selected; no label equals "B".
            owner.PopulateListBox("B", New ArrayList From {New NamedValue("Red", "R"), New NamedValue("Blue", "B")}, box, True)
            Assert.Equal(1, box.SelectedIndex)
        End Using
        box.Dispose()
    End Sub

    <Fact>
    Public Sub TableSelectionReloadSuppressesRefreshesOnlyWhileTheTablesMove()
        Using panel As New TableSelectionPanel()
            Dim table As TreeNode = panel.SelectedTablesTree.Nodes.Add("Tables").Nodes.Add("Orders")
            panel.SelectedTablesTree.SelectedNodes = New ArrayList From {table}
            Dim suppressedWhileMoving As Boolean = False
            ' The handler records the flag while the table is being added, so the test can check
            ' it during the move as well as after.
            AddHandler panel.TableAdded, Sub(sender, e) suppressedWhileMoving = panel._suppressRefresh
            panel.ReloadTablesQuietly()
            Assert.True(suppressedWhileMoving)
            ' The flag is cleared again after the reload, so later refreshes run.
            Assert.False(panel._suppressRefresh)
        End Using
    End Sub

End Class
