Imports System.IO

Namespace DesignerUI.Editing
Partial Class MigrationHelpers

    ''' <summary>
    ''' True when fileName may be written: it does not exist yet or is not read-only. A read-only
    ''' file is made writable without asking when skipFilesWithLimits is set or the user lets the
    ''' designer overwrite read-only files (Build, Source Control); else, with doSaveCheck, the
    ''' user is asked (BuildWriteProtectedMessage) and Yes makes it writable. action is the verb
    ''' of the message, as in "saved" or "deleted".
    ''' </summary>
    Friend Shared Function CheckIfSaveSuccess(ByVal fileName As String, ByVal skipFilesWithLimits As Boolean, ByVal doSaveCheck As Boolean, ByVal action As String) As Boolean
        Return CheckIfSaveSuccessWithConfirmation(fileName, skipFilesWithLimits, doSaveCheck, action, MessageBoxButtons.YesNo) = DialogResult.Yes
    End Function

    ''' <summary>
    ''' As CheckIfSaveSuccess, but the question also offers Cancel: Yes when the file may be
    ''' written, No or Cancel as the user answered (No without asking when doSaveCheck is off).
    ''' </summary>
    Friend Shared Function CheckIfSaveSuccessWithConfirmation(ByVal fileName As String, ByVal skipFilesWithLimits As Boolean, ByVal doSaveCheck As Boolean, ByVal action As String, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.YesNoCancel) As DialogResult
        If fileName Is Nothing OrElse fileName.Trim = "" OrElse Not File.Exists(fileName) Then Return DialogResult.Yes
        If (File.GetAttributes(fileName) And FileAttributes.ReadOnly) = 0 Then Return DialogResult.Yes
        Dim answer As DialogResult = DialogResult.No
        If skipFilesWithLimits OrElse (Main.MainForm.Instance IsNot Nothing AndAlso Main.MainForm.Instance.CanOverwriteReadOnlyFiles) Then
            answer = DialogResult.Yes
        ElseIf doSaveCheck Then
            answer = MessageBox.Show(BuildWriteProtectedMessage(fileName, action), "Save Changes?", buttons, MessageBoxIcon.Warning)
        End If
        If answer = DialogResult.Yes Then File.SetAttributes(fileName, File.GetAttributes(fileName) And Not FileAttributes.ReadOnly)
        Return answer
    End Function

    ''' <summary>
    ''' Clears the way for overwriting fileName: once it may be written (CheckIfSaveSuccessWithConfirmation)
    ''' the file is deleted, so a copy, move or new write can take its place. Yes when the path is
    ''' free, or No or Cancel as the user answered.
    ''' </summary>
    Friend Shared Function PromptUserToOverwrite(ByVal fileName As String, ByVal skipFilesWithLimits As Boolean, ByVal doSaveCheck As Boolean, Optional ByVal action As String = "deleted") As DialogResult
        Dim answer As DialogResult = CheckIfSaveSuccessWithConfirmation(fileName, skipFilesWithLimits, doSaveCheck, action)
        If answer = DialogResult.Yes AndAlso File.Exists(fileName) Then File.Delete(fileName)
        Return answer
    End Function

    ''' <summary>
    ''' Deletes fileName after the same check as PromptUserToOverwrite; OK when it is gone.
    ''' </summary>
    Friend Shared Function DeleteFileWithPrompt(ByVal fileName As String, ByVal skipFilesWithLimits As Boolean, ByVal doSaveCheck As Boolean) As DialogResult
        Dim answer As DialogResult = PromptUserToOverwrite(fileName, skipFilesWithLimits, doSaveCheck)
        If answer = DialogResult.Yes Then Return DialogResult.OK
        Return answer
    End Function

    ''' <summary>
    ''' Moves srcFileName to destFileName, replacing a destination that may be overwritten. Yes when
    ''' moved; No or Cancel as the user answered for either end; None when the source is missing.
    ''' </summary>
    Friend Shared Function MoveFileWithPrompt(ByVal srcFileName As String, ByVal destFileName As String, Optional ByVal skipFilesWithLimits As Boolean = False, Optional ByVal doSaveCheck As Boolean = True) As DialogResult
        If srcFileName Is Nothing OrElse srcFileName.Trim = "" OrElse Not File.Exists(srcFileName) Then Return DialogResult.None
        Dim answer As DialogResult = CheckIfSaveSuccessWithConfirmation(srcFileName, skipFilesWithLimits, doSaveCheck, "deleted")
        If answer <> DialogResult.Yes Then Return answer
        answer = PromptUserToOverwrite(destFileName, skipFilesWithLimits, doSaveCheck, "saved")
        If answer <> DialogResult.Yes Then Return answer
        File.Move(srcFileName, destFileName)
        Return DialogResult.Yes
    End Function

End Class
End Namespace
