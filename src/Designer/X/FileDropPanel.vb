Namespace Designer.X

    ''' <summary>The list the files a generation run moved aside are shown in.</summary>
    Friend Class FileDropPanel
        Inherits System.Windows.Forms.ListBox
    End Class

End Namespace
