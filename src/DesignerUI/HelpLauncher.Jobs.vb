Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class HelpLauncher

        ''' <summary>
        ''' Help > Download Additional Page Styles: opens the download of the page styles for the
        ''' running version, like the other downloads.
        ''' </summary>
        Friend Shared Sub DownloadAdditionalPageStyles()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            Dim url As String = "http://www.galvavik.example/Designer/" & versionStr & "/GalvaVik_Designer_Page_Styles.exe"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:DownloadPageStyles", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

    End Class
End Namespace
