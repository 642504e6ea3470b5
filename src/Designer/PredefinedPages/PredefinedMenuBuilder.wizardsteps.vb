Namespace Designer

    Partial Public Class PredefinedMenuBuilder

        ''' <summary>
        ''' The menu panel template the menu is written with (the file at the menu template path);
        ''' Nothing when the builder has no such file.
        ''' </summary>
        Public ReadOnly Property MenuTemplate() As PanelTemplate
            Get
                Return TryCast(DesignTemplateHelper.ReadTemplate(_MenuTemplatePath), PanelTemplate)
            End Get
        End Property

    End Class

End Namespace
