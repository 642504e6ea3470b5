Namespace DesignerUI
    Partial Friend Class HelpLauncher

        ''' <summary>
        ''' Opens the Designer help (or, with codingExamples, the coding examples help) at a topic
        ''' number: the local help file when it exists, else the web help.
        ''' </summary>
        Friend Shared Sub ShowHelp(ByVal codingExamples As Boolean, ByVal topicId As Integer)
            Dim helpFile As String = If(codingExamples, DesignerCodingExamplesFileName, DesignerHelpFileName)
            If Not System.IO.File.Exists(helpFile) Then
                helpFile = If(codingExamples, DesignerCodingExamplesWebHelp, DesignerWebHelp)
            End If
            Help.ShowHelp(Nothing, helpFile, HelpNavigator.TopicId, topicId.ToString())
        End Sub

        ''' <summary>
        ''' Runs the chosen ASP.NET registration steps (see RegisterAspNet) on a worker thread and
        ''' waits for them to end.
        ''' </summary>
        Friend Shared Sub RunAspNetRegistration(ByVal uninstall As Boolean, ByVal registerOnly As Boolean, ByVal clientScripts As Boolean)
            UninstallIisRegistration = uninstall
            RegisterIisOnly = registerOnly
            InstallClientScripts = clientScripts
            CompletionSignal = New System.Threading.AutoResetEvent(False)
            Dim worker As New System.Threading.Thread(AddressOf RegisterAspNet)
            worker.IsBackground = True
            worker.Start()
            CompletionSignal.WaitOne()
        End Sub

    End Class
End Namespace
