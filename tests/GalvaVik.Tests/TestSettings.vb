Imports System.Windows.Forms
Imports GalvaVik.DesignerUI.Main

' WinForms under Mono allows one UI thread at a time: the test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Closing the windows a job under test leaves open.</summary>
Friend Module TestWindows

    ''' <summary>Closes every open window but the main window.</summary>
    Friend Sub CloseDialogs()
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is MainForm).ToArray()
            dialog.Close()
        Next
    End Sub

    ''' <summary>Closes the open message boxes, adding the title of each to messages.</summary>
    Friend Sub CloseMessageBoxes(ByVal messages As List(Of String))
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If open.GetType().Name = "MessageBoxForm" Then
                messages.Add(open.Text)
                open.Close()
            End If
        Next
    End Sub

End Module

''' <summary>The tests' databases on this machine's MariaDB.</summary>
Friend Module TestDatabases

    ''' <summary>A MySQL connection named connectionName to the database, as the Database Server step keeps it, with the tests' user.</summary>
    Friend Function MySqlConnection(ByVal connectionName As String, ByVal database As String) As BaseClasses.Configuration.DatabaseConnection
        Dim connection As New BaseClasses.Configuration.DatabaseConnection()
        connection.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.MySqlServer
        connection.ConnectionName = connectionName
        connection.DatabaseServer = "127.0.0.1"
        connection.DatabaseName = database
        connection.UserName = "galvavik"
        connection.Password = "galvavik"
        Return connection
    End Function

End Module
