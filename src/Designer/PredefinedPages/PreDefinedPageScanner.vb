Imports System.IO
Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' Finds the predefined pages an application already has. The kinds of page the wizard makes
    ''' for a table are the XMLPath entries of PageDefinitions.xml ("ShowTable", "EditRecord", …);
    ''' the page of kind "ShowTable" for the table folder "Orders" is Orders\ShowOrdersTable.html.
    ''' Every folder of the application is looked through for such pages.
    ''' </summary>
    Public Class PreDefinedPageScanner

        Private ReadOnly _ApplicationDirectory As String

        Public Sub New()
            Me.New(ApplicationFunctions.GetApplicationDirectory())
        End Sub

        Friend Sub New(ByVal applicationDirectory As String)
            _ApplicationDirectory = applicationDirectory
        End Sub

        ''' <summary>The pages found, each with its layout (.html) or definition (.xml) on disk.</summary>
        Public Function GetAllPages() As PreDefinedPageProperties()
            Dim found As New ArrayList()
            If _ApplicationDirectory IsNot Nothing AndAlso Directory.Exists(_ApplicationDirectory) Then
                Dim kinds() As String = GetPageKinds()
                For Each folder As String In Directory.GetDirectories(_ApplicationDirectory)
                    Dim folderName As String = Path.GetFileName(folder)
                    For Each kind As String In kinds
                        Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(_ApplicationDirectory, folderName, folderName, kind)
                        If File.Exists(page.DestinationLaoutPageFullPath) OrElse File.Exists(page.DestinationCDFFullPath) Then
                            page.PagePanelProps.IsNew = False
                            page.PanelProps.IsNew = False
                            found.Add(page)
                        End If
                    Next
                Next
            End If
            Return CType(found.ToArray(GetType(PreDefinedPageProperties)), PreDefinedPageProperties())
        End Function

        ''' <summary>The XMLPath entries of PageDefinitions.xml, in file order.</summary>
        Friend Shared Function GetPageKinds() As String()
            Dim dom As New XmlDocument()
            dom.Load(SharedUtils.GetDesignerPath("", "PageDefinitions.xml"))
            Dim kinds As New ArrayList()
            For Each node As XmlNode In dom.SelectNodes("//XMLPath")
                kinds.Add(node.InnerText.Trim())
            Next
            Return CType(kinds.ToArray(GetType(String)), String())
        End Function

    End Class

End Namespace
