Namespace DesignerUI.Main

    ''' <summary>
    ''' The state the page builder keeps between its panels. The main window makes one when it
    ''' starts and keeps it as CurrentStateManager; nothing is read from it yet.
    ''' </summary>
    Friend Class PageStateManager
    End Class

    ''' <summary>
    ''' The page of the page builder that shows a page in design and in preview. The main window
    ''' keeps the one in use as CurrentDesignAndPreviewPage; Nothing until one is set.
    ''' </summary>
    Friend Class DesignAndPreviewPage
    End Class

End Namespace
