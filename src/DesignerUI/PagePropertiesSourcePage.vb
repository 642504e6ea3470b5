Namespace DesignerUI

    ''' <summary>
    ''' The Source tab of the page properties: the page's layout source in a code editor.
    ''' </summary>
    Friend Class PagePropertiesSourcePage
        Inherits System.Windows.Forms.UserControl

        Friend WithEvents tbxSourceCode As New Compona.Windows.Forms.SyntaxBoxControl()

        ''' <summary>The source pages made and not yet disposed.</summary>
        Private Shared ReadOnly _openPages As New ArrayList

        Friend Sub New()
            Me.Name = "PagePropertiesSourcePage"
            tbxSourceCode.Dock = DockStyle.Fill
            Me.Controls.Add(tbxSourceCode)
            _openPages.Add(Me)
        End Sub

        ''' <summary>The static cleanup the main window runs when it is disposed: disposes every source page still open.</summary>
        Friend Shared Sub DisposeOpenPages()
            For Each page As PagePropertiesSourcePage In _openPages.ToArray()
                page.Dispose()
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            _openPages.Remove(Me)
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Asks whether the changes made to the page's source are to be saved: Yes or No.
        ''' </summary>
        Friend Shared Function PromptToSaveChanges(ByVal filePath As String) As DialogResult
            Return MessageBox.Show("The source of " & IO.Path.GetFileName(filePath) & " has been changed." & vbCrLf & vbCrLf &
                "Do you want to save the changes?", "Save Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Function

    End Class

    ''' <summary>
    ''' Checks of folders and reading of files for the page and configuration wizards.
    ''' </summary>
    Friend NotInheritable Class DirectoryValidator

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True for an existing folder whose path holds no character a path cannot have.
        ''' </summary>
        Friend Shared Function IsValidDirectory(ByVal directoryPath As String) As Boolean
            If String.IsNullOrEmpty(directoryPath) Then Return False
            If directoryPath.IndexOfAny(IO.Path.GetInvalidPathChars()) >= 0 Then Return False
            Return IO.Directory.Exists(directoryPath)
        End Function

        Friend Shared Function LoadFileText(ByVal filePath As String) As String
            Return IO.File.ReadAllText(filePath)
        End Function

    End Class

End Namespace
