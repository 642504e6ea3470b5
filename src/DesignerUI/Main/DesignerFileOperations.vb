Namespace DesignerUI.Main

    ''' <summary>
    ''' The file action the main window reports when a node of the Application Explorer is
    ''' selected (MainForm.OnNodeSelected raises RightPaneMessage with it).
    ''' </summary>
    Friend Class DesignerFileOperations
        Inherits EventArgs
    End Class

End Namespace
