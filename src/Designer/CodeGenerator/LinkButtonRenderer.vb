' Emits an asp:LinkButton. It writes the id and the general properties, then a Text value resolved
' through ChooseArticle and LiteralGenerator, and defaults CausesValidation before closing the
' tag.
Namespace Designer.CodeGenerator

    Friend Class LinkButtonRenderer
        Inherits ControlGenerator

        Friend Sub New()
            Me.mHtmlControl = "LinkButton"
        End Sub

        Protected Overrides Sub Render()
            ' every control renders its own id
            Me.AddId(GRID_COLUMN_EXTENSION)

            ' Passing "Text" through GetExcludedProperties keeps the general pass from writing it,
            ' so only the resolved value added below reaches the tag.
            Dim attributes() As String = {"Text"}
            Me.RenderPropertiesGeneral(Me.GetExcludedProperties(attributes), Nothing)

            Dim CurrentControlProp As String = Nothing
            If MyBase.mControlDefinition.IsPropertyExists("Text", True) Then
                CurrentControlProp = GalvaVik.Designer.DesignerUtilities.ChooseArticle(Me.mControlDefinition.GetProperty("Text", True), False)
                CurrentControlProp = LiteralGenerator.ResolveLiteralText(CurrentControlProp, Me)
            End If

            If Not IsNothing(CurrentControlProp) Then
                Me.mWriter.AddAttribute("Text", CurrentControlProp, True)
            End If

            ' False is supplied only when the definition gives no CausesValidation of its own, so
            ' an explicit setting is never overridden.
            If Not MyBase.mControlDefinition.IsPropertyExists("CausesValidation", True) Then
                Me.mWriter.AddAttribute("CausesValidation", "False", False)
            End If
            Me.mWriter.RenderBeginAndEndTags("asp:" & Me.mHtmlControl, True)

        End Sub

    End Class


End Namespace
