Imports System.Web.UI

Namespace ProjectNamespace

    ''' <summary>
    ''' The base page of the application's pages: what is added here (Customize > Code
    ''' Customization Wizard) serves every page.
    ''' </summary>
    Public Class BaseApplicationPage
        Inherits Page
    End Class

End Namespace
