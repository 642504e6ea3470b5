Namespace DesignerUI.Main

    Partial Friend Class PagePropertiesTabControl

        ''' <summary>
        ''' The tab control of the page properties page (WorkAreaManager.PagePropPage): this
        ''' control itself.
        ''' </summary>
        Friend ReadOnly Property tabctrlPageProperties() As PagePropertiesTabControl
            Get
                Return Me
            End Get
        End Property

    End Class

End Namespace
