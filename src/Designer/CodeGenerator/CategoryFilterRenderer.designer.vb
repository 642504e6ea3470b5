Option Strict On
Option Explicit On
Namespace Designer.CodeGenerator
    Friend Class CategoryFilterRenderer
        Inherits ControlGenerator

        Friend Sub New()
            Me.OutputPath = "CategoryFilterControl"
        End Sub

        Private Sub RenderCategoryDisplaySeparator(ByVal baseHtmlName As String)
            Dim htmlPartSep As String
            If Not Me.ControlBean.IsPropertyExists("ValSep:Text", True) Then
                htmlPartSep = "&nbsp;&gt;&nbsp;" ' default value
            Else
                htmlPartSep = Me.ControlBean.GetPropertyString("ValSep:Text", True)
            End If
            Dim idPartSep As String = baseHtmlName + "_Sep"
            Me.RenderID(idPartSep)

            AspxTextWriter.AddAttribute("Visible", Boolean.FalseString)
            AspxTextWriter.AddAttribute("Text", htmlPartSep)
            AspxTextWriter.RenderBeginAndEndTags("asp:Literal", False)
        End Sub

        Private Sub RenderDisplayLabel(ByVal baseHtmlName As String, ByVal attrText As String)
            Dim idPart As String = baseHtmlName + "_DDLL"
            Me.RenderID(idPart)

            AspxTextWriter.AddAttribute("Visible", Boolean.FalseString)
            If attrText IsNot Nothing AndAlso attrText.Trim <> "" Then
                AspxTextWriter.AddAttribute("Text", attrText, True)
            End If
            AspxTextWriter.AddAttribute("CssClass", "subcategory_label")
            AspxTextWriter.RenderBeginAndEndTags("asp:Label", False)
        End Sub

        Private Sub RenderDisplayDropdownlist(ByVal baseHtmlName As String)
            Dim idPart As String = baseHtmlName + "_DDL"
            Me.RenderID(idPart)

            AspxTextWriter.AddAttribute("Visible", Boolean.FalseString)
            AspxTextWriter.AddAttribute("CssClass", "Filter_Input")
            AspxTextWriter.AddAttribute("AutoPostBack", Boolean.TrueString)
            AspxTextWriter.RenderBeginAndEndTags("asp:DropDownList", False)
        End Sub

        Private Sub RenderDisplayLinkbutton(ByVal baseHtmlName As String, ByVal attrText As String)
            Dim idPart As String = baseHtmlName + "_LB"
            Me.RenderID(idPart)

            AspxTextWriter.AddAttribute("Visible", Boolean.FalseString)
            If attrText IsNot Nothing AndAlso attrText.Trim <> "" Then
                AspxTextWriter.AddAttribute("Text", attrText, True)
            End If
            AspxTextWriter.RenderBeginAndEndTags("asp:LinkButton", False)
        End Sub

        Private Sub RenderDisplayLink(ByVal baseHtmlName As String, ByVal attrText As String)
            Dim idPart As String = baseHtmlName + "_L"
            Me.RenderID(idPart)

            AspxTextWriter.AddAttribute("Visible", Boolean.FalseString)
            If attrText IsNot Nothing AndAlso attrText.Trim <> "" Then
                AspxTextWriter.AddAttribute("Text", attrText, True)
            End If
            AspxTextWriter.RenderBeginAndEndTags("asp:Label", False)
        End Sub

    End Class
End Namespace
