' Renders a sortable field header as an asp:LinkButton. Its Text comes from the Text passthrough
' after ImlLiteral.ParseFieldLabelText, and it does not trigger validation unless CausesValidation
' is set.
Imports System.Web.UI
Imports BaseClasses.Utils.StringUtils

Imports BaseClasses.Procedures.SiteApplicationProcedure

Imports GalvaVik.Globalization

Namespace Designer.CodeGenerator

    Public Class ImlFieldSort
        Inherits ImlComponent

        Public Sub New()
            Me.BaseClassType = "LinkButton"
        End Sub

        Protected Overrides Sub RenderPrimaryTag()
            Dim textAttr As String
            Me.AddIdAndRunat(Me.controlId)

            ' Text is kept out of this general passthrough pass and written separately below, once
            ' it has been parsed.
            Me.ProcessPrimaryTagPassthroughAttributes(Me.GetFinalExlusions("Text"), Nothing)

            If Me.cdfAttributes.IsPassthroughAttributePresent("Text", True) Then
                textAttr = Me.cdfAttributes.GetPassthroughAttribute("Text", True)
                textAttr = ImlLiteral.ParseFieldLabelText(textAttr, Me)
            End If
            ' With no Text passthrough, textAttr stays Nothing and no Text attribute is written.
            If Not IsNothing(textAttr) Then
                Me.uiWriter.AddAttribute("Text", textAttr, True)
            End If
            If Not Me.cdfAttributes.IsPassthroughAttributePresent("CausesValidation", True) Then
                Me.uiWriter.AddAttribute("CausesValidation", "False", False)
            End If

            Me.uiWriter.RenderBeginAndEndTags("asp:" & Me.BaseClassType, True)
        End Sub

    End Class

End Namespace
