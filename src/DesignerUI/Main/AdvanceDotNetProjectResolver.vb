Imports System.IO
Imports System.Threading

Namespace Global.ActiproSoftware.SyntaxEditor

    ''' <summary>
    ''' The designer's own project resolver for the code editors: the .NET project resolver of the
    ''' editor library, fed with the assemblies of one .NET Framework folder. The main window makes
    ''' one for the framework of the open application; the assemblies are gathered on a background
    ''' thread, with a note in the main status bar while that runs when showProgress is set.
    ''' </summary>
    Friend Class AdvanceDotNetProjectResolver
        Inherits ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver

        Private ReadOnly _statusBar As StatusBar
        Private ReadOnly _frameworkPath As String
        Private ReadOnly _showProgress As Boolean
        Private ReadOnly _references As New ArrayList
        Private _loader As Thread

        Friend Sub New(ByVal owner As Form, ByVal statusBar As StatusBar, ByVal frameworkPath As String, ByVal showProgress As Boolean)
            _statusBar = statusBar
            _frameworkPath = frameworkPath
            _showProgress = showProgress
            _loader = New Thread(AddressOf LoadFrameworkReferences)
            _loader.IsBackground = True
            _loader.Name = "Project resolver references"
            _loader.Start()
        End Sub

        ''' <summary>The framework folder whose assemblies the resolver knows.</summary>
        Friend ReadOnly Property FrameworkPath() As String
            Get
                Return _frameworkPath
            End Get
        End Property

        ''' <summary>The full paths of the framework assemblies gathered so far.</summary>
        Friend ReadOnly Property References() As String()
            Get
                SyncLock _references
                    Return CType(_references.ToArray(GetType(String)), String())
                End SyncLock
            End Get
        End Property

        Private Sub LoadFrameworkReferences()
            Const message As String = "Loading .NET Framework references..."
            ShowStatus(message, True)
            Try
                If Not String.IsNullOrEmpty(_frameworkPath) AndAlso Directory.Exists(_frameworkPath) Then
                    For Each assemblyFile As String In Directory.GetFiles(_frameworkPath, "System*.dll")
                        SyncLock _references
                            _references.Add(assemblyFile)
                        End SyncLock
                    Next
                End If
            Catch ex As Exception
                ' A framework folder that cannot be read leaves the editors without references.
            Finally
                ShowStatus(message, False)
            End Try
        End Sub

        ''' <summary>
        ''' Puts the message in the status bar (show) or clears it if it is still there (not show),
        ''' on the status bar's own thread.
        ''' </summary>
        Private Sub ShowStatus(ByVal message As String, ByVal show As Boolean)
            If Not _showProgress OrElse _statusBar Is Nothing OrElse _statusBar.IsDisposed OrElse Not _statusBar.IsHandleCreated Then Return
            Try
                _statusBar.BeginInvoke(New MethodInvoker(Sub()
                                                             If show Then
                                                                 _statusBar.Text = message
                                                             ElseIf _statusBar.Text = message Then
                                                                 _statusBar.Text = ""
                                                             End If
                                                         End Sub))
            Catch ex As InvalidOperationException
                ' The status bar went away meanwhile.
            End Try
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _loader IsNot Nothing AndAlso _loader.IsAlive Then
                _loader.Join(1000)
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
