' Renders an asp:TextBox and may add an onkeyup handler that calls adjustPageSize with a range of
' 1 to 999. The handler is added only when the increment/decrement feature is licensed, is enabled
' for this component's attributes, and the active CDF is the shared Pagination.xml.
Imports BaseClasses.Utils
Imports BaseClasses.Web
Imports GalvaVik.Designer.Licensing

Namespace Designer.CodeGenerator

Public Class ImlTextBoxComponent
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
        BaseClassType = "TextBox"
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        AddIdAndRunat(controlId)
        ProcessPrimaryTagPassthroughAttributes(Exclusions, Nothing)
        ' This call runs after the passthrough attributes and before the tag is written, so
        ' onkeyup lands on this textbox.
        addOnKeyUpToPageSizeTextBox()
        uiWriter.RenderBeginAndEndTags("asp:" & BaseClassType, True)
    End Sub

    Private Function addOnKeyUpToPageSizeTextBox() As Boolean
        If Not LicenseManager.IsFeatureEnabled(LicenseManager.Features.IncrementDecrementButton) Then
            Return False
        End If

        If Not DesignerContext.IsIncrementDecrementEnabled(cdfAttributes) Then
            Return False
        End If

        Const paginationCdf As String = "Pagination.xml"

        Dim wizardsCdf As String = CommonUtils.GetApplicationPath("Shared", paginationCdf)
        Dim activeCdf As String = GalvaVik.Designer.InstanceDefinition.GetCdfPath()
        ' Both paths are compared in invariant upper case, so "C:\App\Shared\Pagination.xml"
        ' matches "c:\app\shared\pagination.xml".
        If BaseClasses.Utils.StringUtils.InvariantUCase(wizardsCdf).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(activeCdf)) Then
            Dim minValue As Integer = 1
            Dim maxValue As Integer = 999
            uiWriter.AddAttribute("onkeyup", "adjustPageSize(this, event.keyCode, " & minValue.ToString & ", " & _
                    maxValue.ToString & ");", False)
            Return True
        End If
        Return False
    End Function
End Class

End Namespace
