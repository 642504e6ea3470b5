Namespace DesignerUI

    ''' <summary>
    ''' The tabs of the open page in the main window's work area: Design, Source and Code
    ''' Customizations.
    ''' </summary>
    Friend NotInheritable Class TabInterface

        Private Sub New()
        End Sub

        ''' <summary>The page's Design tab is shown and selected.</summary>
        Friend Shared Function IsDesignTabSelected() As Boolean
            Dim tabs As Main.PagePropertiesTabControl = Main.MainForm.Instance.objPagePropertiesTabControl
            Return Not IsNothing(tabs) AndAlso tabs.Visible AndAlso tabs.SelectedTab Is tabs.tabpageDesign
        End Function

        ''' <summary>The selected tab shows source code, which can have line numbers.</summary>
        Friend Shared Function NeedLineNumbers() As Boolean
            Return SourcePages().Count > 0 AndAlso Main.MainForm.Instance.objPagePropertiesTabControl.SelectedTab Is Main.MainForm.Instance.objPagePropertiesTabControl.tabpageSource
        End Function

        Friend Shared Sub ShowLineNumbers(ByVal show As Boolean)
            For Each sourcePage As PagePropertiesSourcePage In SourcePages()
                sourcePage.tbxSourceCode.ShowLineNumbers = show
            Next
        End Sub

        ''' <summary>
        ''' Closes the open page's tabs: the work area is emptied and the Start Page is shown.
        ''' With saveChanges the page's unsaved changes are saved first.
        ''' </summary>
        Friend Shared Sub RemoveTabs(ByVal saveChanges As Boolean)
            If saveChanges Then
                FileMenuHandler.Save()
            End If
            WorkAreaManager.ClearWorkArea()
            With Main.MainForm.Instance.objMainTabControl
                .tabctrlTabs.SelectedTab = .tabpageStartPage
            End With
        End Sub

        ' The code editors on the page's Source tab.
        Private Shared Function SourcePages() As ArrayList
            Dim result As New ArrayList()
            Dim tabs As Main.PagePropertiesTabControl = Main.MainForm.Instance.objPagePropertiesTabControl
            If Not IsNothing(tabs) Then
                For Each content As Control In tabs.tabpageSource.Controls
                    If TypeOf content Is PagePropertiesSourcePage Then
                        result.Add(content)
                    End If
                Next
            End If
            Return result
        End Function

    End Class

End Namespace
