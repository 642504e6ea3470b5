' Gathers shared designer helpers: a directory write probe, host checks that pick ASP.NET account
' names, project generation on creation, factories for DatabaseConnectionManager, and modal
' message boxes. Every method is Shared, so callers use the class without an instance and no state
' is kept between calls. The message box helpers show an unparented dialog when no owner control
' is given.
Option Strict Off
Option Explicit On 

Imports System.IO

Namespace Designer

  Friend Class DesignerUtilities2

#Region "Constants"
    Friend Const SeparatorLine As String = "--------------------------------------------------------------------"

    ''' <summary>
    ''' Matches a drive letter and colon followed by zero or more segments, each led by a backslash
    ''' and free of / : * ? " &lt; &gt; |, so "C:\Work\Out" and "C:" match while "Work\Out" does
    ''' not.
    ''' </summary>
    Friend Const ValidPathPattern As String = "^[a-zA-Z][:]([\\][^\\/\:\*\?\""\<\>\|]*){0,}$"

    Friend Const ProjectCodeName As String = "Kilimanjaro"
    Friend Const WindowsAuthentication As String = "WindowsAuthentication"
    Friend Const SqlServerAuthentication As String = "SQLServerAuthentication"
#End Region

#Region "Delegates"
    ''' <summary>
    ''' These signatures match ShowErrorList and ShowMessage, so those methods can be bound to these
    ''' delegate types.
    ''' </summary>
    Public Delegate Sub ErrorListMessageHandler(ByVal owner As Control, ByVal title As String, ByVal errors As ArrayList)
    Public Delegate Sub MessageHandler(ByVal owner As Control, ByVal title As String, ByVal err As String)
#End Region

#Region "Methods"
    ''' <summary>
    ''' Tests writability by creating and then removing a fixed-name subdirectory under path; any
    ''' exception, such as access denied or a malformed path, is reported through MessageHub.Error
    ''' and yields False instead of propagating.
    ''' </summary>
    Friend Shared Function CanWriteToDirectory(ByVal path As String) As Boolean
      Try
        Dim testdir As String = path & "\_DesignerTempTestDir_"
        Directory.CreateDirectory(testdir)
        If Directory.Exists(testdir) Then
          ' Directory.Delete removes only an empty directory, so an existing non-empty directory
          ' with this name makes it throw, and the method returns False.
          Directory.Delete(testdir)
          Return True
        Else
          Return False
        End If
      Catch ex As Exception
        MessageHub.Error("Failed to create temporary directoy. " & ex.Message)
        Return False
      End Try
    End Function

    Friend Shared Function IsFeatureEnabled() As Boolean
      Return False
    End Function

    Friend Shared Function IsNetworkServiceHost() As Boolean
      Return False
    End Function

    Friend Shared Function IsLegacyHost() As Boolean
      Return False
    End Function

    Friend Shared Function UsesMembershipAuthentication() As Boolean
      Return False
    End Function

    ''' <summary>
    ''' The account depends on IsNetworkServiceHost; with that check returning False as shown, the
    ''' result is "aspnet".
    ''' </summary>
    Friend Shared Function GetAspNetAccount() As String
      If IsNetworkServiceHost() Then
        Return "NETWORK SERVICE"
      Else
        Return "aspnet"
      End If
    End Function

    ''' <summary>
    ''' Same selection as GetAspNetAccount, but the fallback name is "aspnet_wp".
    ''' </summary>
    Friend Shared Function GetAspNetWorkerAccount() As String
      If IsNetworkServiceHost() Then
        Return "NETWORK SERVICE"
      Else
        Return "aspnet_wp"
      End If
    End Function

    Friend Shared Sub GenerateDesignerOutput()
      ' Project generation runs only when the current settings request it on create; the arguments
      ' are passed to OpenOrCreateProject by position.
      If DesignerSettings.Current.GenerateOnCreate Then
        Dim generated As Boolean = GalvaVik.DesignerUI.RegenerationManager.OpenOrCreateProject(True, False, False, True, Nothing, False, Nothing, Nothing, Nothing, False, False)
      End If
    End Sub
#End Region

#Region "Additional database related methods"
    ''' <summary>
    ''' Builds a new DatabaseConnectionManager on each call and returns the connection it gives for
    ''' subsetName, so no manager is cached between calls.
    ''' </summary>
    Friend Shared Function LoadDatabaseConnection(ByVal subsetName As String) As BaseClasses.Configuration.DatabaseConnection
      Dim dbInfoUtil As New DatabaseConnectionManager()
      Return dbInfoUtil.GetConnection(subsetName)
    End Function

    Friend Shared Function HasMultipleDatabaseFeature() As Boolean
      Return EditionManager.IsFeatureAvailable(EditionManager.Features.MultipleDB)
    End Function

    Friend Shared Function CreateDataAccess() As DatabaseConnectionManager
      Dim dbInfoUtil As New DatabaseConnectionManager()
      Return dbInfoUtil
    End Function

    ''' <summary>
    ''' Unlike CreateDataAccess, passes subsetName to the constructor, so the manager is bound to
    ''' that subset.
    ''' </summary>
    Friend Shared Function CreateDataAccessFor(ByVal subsetName As String) As DatabaseConnectionManager
      Return New DatabaseConnectionManager(subsetName)
    End Function

#End Region

#Region "Message Boxes"

    ''' <summary>
    ''' Joins the errors under a fixed header with CRLF separators. For errors {"A","B"} the text is
    ''' the header, then "A", then "B", each on its own line. A Nothing list shows the header alone.
    ''' </summary>
    Friend Shared Sub ShowErrorList(ByVal owner As Control, ByVal title As String, ByVal errors As ArrayList)
      Dim errstr As String = "The following errors occurred:"
      If Not errors Is Nothing Then
        Dim err As String
        For Each err In errors
          errstr = errstr & vbCrLf & err
        Next err
      End If
      ' With no owner the dialog is shown unparented; otherwise it is modal to the owner's window.
      If owner Is Nothing Then
        MessageBox.Show(errstr, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Else
        MessageBox.Show(owner, errstr, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
    End Sub

    Friend Shared Sub ShowMessage(ByVal owner As Control, ByVal title As String, ByVal errormsg As String)
      ' Using same guidlines from MS Writing Tips here: (Search for MessageBox)
      ' http://www.microsoft.com/usa/soep/dmsu/writing_usability/winyal.asp
      If owner Is Nothing Then
        MessageBox.Show(errormsg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Else
        MessageBox.Show(owner, errormsg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
    End Sub

    ''' <summary>
    ''' Works like ShowMessage but uses an information icon instead of a warning.
    ''' </summary>
    Private Shared Sub info(ByVal owner As Control, ByVal title As String, ByVal infomsg As String)
      ' Using same guidlines from MS Writing Tips here: (Search for MessageBox)
      ' http://www.microsoft.com/usa/soep/dmsu/writing_usability/winyal.asp
      If owner Is Nothing Then
        MessageBox.Show(infomsg, title, MessageBoxButtons.OK, MessageBoxIcon.Information)
      Else
        MessageBox.Show(owner, infomsg, title, MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    End Sub

    ''' <summary>
    ''' Asks a Yes/No question with a warning icon and returns True only when the user picks Yes.
    ''' </summary>
    Friend Shared Function ConfirmAction(ByVal owner As Control, _
                                         ByVal title As String, _
                                         ByVal message As String) As Boolean

      Dim result As DialogResult
      ' Using same guidlines from MS Writing Tips here: (Search for MessageBox)
      ' http://www.microsoft.com/usa/soep/dmsu/writing_usability/winyal.asp
      If owner Is Nothing Then
        ' Button2 makes No the default, so pressing Enter declines the action.
        result = MessageBox.Show(message, _
                                 title, _
                                 MessageBoxButtons.YesNo, _
                                 MessageBoxIcon.Warning, _
                                 MessageBoxDefaultButton.Button2)
      Else
        result = MessageBox.Show(owner, _
                                 message, _
                                 title, _
                                 MessageBoxButtons.YesNo, _
                                 MessageBoxIcon.Warning, _
                                 MessageBoxDefaultButton.Button2)
      End If
      Return (result = DialogResult.Yes)

    End Function

#End Region

  End Class

End Namespace
