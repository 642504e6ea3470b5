Namespace Designer.CodeGenerator

Public Class ImlText
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
        BaseClassType = Nothing
    End Sub

    ''' <summary>
    ''' Writes the resolved Text as raw markup with no control tag, a text key (Txt:GrandTotal) as its
    ''' localized text. Nothing is written when Text is absent.
    ''' </summary>
    Protected Overrides Sub RenderPrimaryTag()
        If cdfAttributes.IsPassthroughAttributePresent("Text", True) Then
            Dim strText As String = cdfAttributes.GetProperty("Text", True).GetResolvedValue(False)
            If strText.StartsWith(CompositorHelper.TextPrefix) Then strText = G10NRoutines.GetLocalizedString(strText, Nothing)
            uiWriter.Write(strText)
        End If
    End Sub

    ''' <summary>
    ''' Start and end comments are suppressed so nothing surrounds the text.
    ''' </summary>
    Protected Overrides Sub RenderStartComment()
    End Sub

    Protected Overrides Sub RenderEndComment()
    End Sub

End Class

End Namespace
