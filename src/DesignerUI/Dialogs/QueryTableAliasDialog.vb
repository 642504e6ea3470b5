' Lets the user choose an alias for a table used in a query. The constructor keeps the passed
' QueryAliasInfo and proposes the table name with the lowest free numeric suffix. OK trims the
' entry and rejects an empty or taken name. Otherwise it writes the name back into that shared
' QueryAliasInfo and closes with OK. Name checks first look in the info's alias dictionary and
' then defer to QueryNameDialog's wider check.
Imports System
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.Designer.AccessMDB
Imports GalvaVik.DesignerUI.Dialogs

Namespace DesignerUI.Dialogs
Partial Friend Class TableAliasDialog
    Inherits Form

    Friend AliasInfo As QueryAliasInfo

    ''' <summary>
    ''' Offers the first free alias of the table; OK accepts a name only when it is not taken.
    ''' </summary>
    Friend Sub New(ByVal info As QueryAliasInfo)
        MyBase.New()
        Me.InitializeComponent()
        Me.AliasInfo = info
        ' For a table named Orders, this tries Orders1, Orders2 and so on, and shows the first one
        ' that is not taken.
        Me.tbxName.Text = GetNextAvailableTableAlias(info.TableName)
        Me.AcceptButton = Me.OkButton
        ' The button field named CancelButton hides the form's CancelButton property, so MyBase is
        ' needed to make Escape trigger that button.
        MyBase.CancelButton = Me.CancelButton
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        Dim newName As String = Me.tbxName.Text.Trim()
        If newName.Length = 0 Then
            System.Windows.Forms.MessageBox.Show("Please enter an alias name.", "Table Alias", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' Passing True lets a taken name be reported to the user, while the dialog stays open for
        ' another try.
        If CBool(IsComponentNameTaken(newName, True)) Then
            Return
        End If
        Me.AliasInfo.AliasName = newName
        ' Setting DialogResult closes the modal dialog with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    '--------------------------------------------------------------------------
    ' Return the first alias for the newName which isn't already taken from
    ' the specified dictionary.
    '--------------------------------------------------------------------------
    Private Function GetNextAvailableTableAlias(ByVal newName As String) As String
        Dim iCount As Integer = 1
        Dim generatedName As String

        Do
            generatedName = newName + iCount.ToString

            ' Passing False keeps each probe silent, so no message box appears per suffix tried.
            If Not IsComponentNameTaken(generatedName, False) Then
                Return generatedName
            End If
            iCount = iCount + 1
        Loop While (iCount <= 20000)

        ' If suffixes 1 to 20000 are all taken, the last name tried, ending in 20000, is returned
        ' anyway.
        Return generatedName
    End Function

    ''' <summary>
    ''' Returns True when the alias dictionary holds a non-Nothing entry for the name. Otherwise it
    ''' returns QueryNameDialog's result, passing showError through.
    ''' </summary>
    Private Function IsComponentNameTaken(ByVal componentName As String, ByVal showError As Boolean) As Object
        Dim aliasDictionary As System.Collections.IDictionary
        aliasDictionary = AliasInfo.Aliases

        If IsNothing(aliasDictionary.Item(componentName)) Then
            Return QueryNameDialog.IsComponentNameTaken(componentName, showError, Nothing, Nothing, Nothing, False, Nothing)
        Else
            If showError Then
                System.Windows.Forms.MessageBox.Show("There is already a table, view, or alias named " + "'" + componentName + "'" + " in this application.", _
                  "Duplicate Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return True
        End If
    End Function

    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        HelpLauncher.ShowHelpTopic(Me, "QueryTableAliasDialog")
    End Sub

End Class

'-------------------------------------------------------------------------------
' Class name:   QueryAliasInfo
' Purpose:      This class contains the values that the user can set in
'               TableAliasDialog.
'-------------------------------------------------------------------------------
Friend Class QueryAliasInfo
    Friend QueryName As String
    Friend TableName As String
    Friend Note As String
    ''' <summary>
    ''' Keyed by name. The dialog treats any key with a non-Nothing value as taken.
    ''' </summary>
    Friend Aliases As System.Collections.IDictionary
    ''' <summary>
    ''' The alias chosen in the dialog; Nothing until it is accepted.
    ''' </summary>
    Friend AliasName As String

    Friend Sub New(ByVal queryNameValue As String, ByVal tableNameValue As String, ByVal aliasDictionary As System.Collections.IDictionary)
        Me.QueryName = queryNameValue
        Me.TableName = tableNameValue
        Me.Aliases = aliasDictionary
    End Sub
End Class
End Namespace
