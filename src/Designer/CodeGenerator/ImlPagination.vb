' Renders one pagination element. The primary tag is asp:CheckBox, from BaseClassType, and it
' carries an attribute that names its companion control, such as NextPageControlName for
' "NextPage". The types CurrentPage, TotalPages, FirstItem, LastItem, TotalItems and PageSize then
' also render that companion control under tagName. PageSize adds two validators bound to the
' companion textbox. Each attribute is added to uiWriter before the RenderBeginAndEndTags call
' that writes the tag it belongs to.
Namespace Designer.CodeGenerator

Public Class ImlPagination
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
        BaseClassType = "CheckBox"
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        Dim controlType As String
        Dim paginationType As String

        If cdfAttributes.IsAttributePresent("PaginationType") Then
            paginationType = cdfAttributes.GetAttribute("PaginationType")
        End If

        ' PageSize defaults to a textbox
        If paginationType = "PageSize" Then
            controlType = "TextBox"
        Else    'labels are default
            controlType = "Label"
        End If
        ' if a display style is given, it overrides the default
        If cdfAttributes.IsAttributePresent("PaginationDisplayStyle") Then
            controlType = cdfAttributes.GetAttribute("PaginationDisplayStyle")
        End If

        Dim aspnetAttribute As String
        Dim controlNameValue As String
        Dim tagName As String
        ' Without ControlName, the name is controlId plus controlType, so controlId "Pager1" with
        ' a Label gives "Pager1Label".
        If cdfAttributes.IsAttributePresent("ControlName") Then
            controlNameValue = cdfAttributes.GetAttribute("ControlName")
            tagName = NamingPolicy.GetControlIdFromComponentName(controlNameValue)
        Else
            tagName = controlId & controlType
        End If

        ' An unknown or missing type leaves aspnetAttribute as Nothing, so the primary tag gets no
        ' link to a companion control.
        Select Case paginationType
            Case "FirstPage"
                aspnetAttribute = "FirstPageControlName"
            Case "PreviousPage"
                aspnetAttribute = "PrevPageControlName"
            Case "NextPage"
                aspnetAttribute = "NextPageControlName"
            Case "LastPage"
                aspnetAttribute = "LastPageControlName"
            Case "CurrentPage"
                aspnetAttribute = "CurrentPageControlName"
            Case "TotalPages"
                aspnetAttribute = "TotalPagesControlName"
            Case "FirstItem"
                aspnetAttribute = "FirstRecordControlName"
            Case "LastItem"
                aspnetAttribute = "LastRecordControlName"
            Case "TotalItems"
                aspnetAttribute = "TotalRecordsControlName"
            Case "PageSize"
                aspnetAttribute = "PageSizeControlName"
                controlType = "TextBox"
            Case Else
                aspnetAttribute = Nothing
        End Select

        AddIdAndRunat(controlId)

        If (Not IsNothing(aspnetAttribute)) Then
            ' The value is prefixed in the same way as the companion's ControlToValidate below, so
            ' both refer to the same control name.
            uiWriter.AddAttribute(aspnetAttribute, GetControlNamePrefix() & tagName, False)
        End If
        Dim exclusions As String() = New String() {aspnetAttribute}
        ProcessPrimaryTagPassthroughAttributes(exclusions, Nothing)
        uiWriter.RenderBeginAndEndTags("asp:" & BaseClassType, True)

        ' FirstPage, PreviousPage, NextPage and LastPage render only the primary tag, and every
        ' type listed here also renders its companion control.
        If paginationType = "CurrentPage" OrElse paginationType = "TotalPages" OrElse _
            paginationType = "FirstItem" OrElse _
            paginationType = "LastItem" OrElse _
            paginationType = "TotalItems" OrElse _
            paginationType = "PageSize" Then
            AddIdAndRunat(tagName)
            ProcessPassthroughAttributes(tagName)
            uiWriter.RenderBeginAndEndTags("asp:" & controlType, True)
        End If

        If paginationType = "PageSize" Then
            Dim requiredFieldValidatorName As String = tagName & "RequiredFieldValidator"
            AddIdAndRunat(requiredFieldValidatorName)
            uiWriter.AddAttribute("ControlToValidate", GetControlNamePrefix() & tagName, False)
            ' The default message is used only when the layout gives no
            ' "<validatorName>:ErrorMessage" passthrough, for example
            ' "Pager1TextBoxRequiredFieldValidator:ErrorMessage".
            If (Not cdfAttributes.IsPassthroughAttributePresent(requiredFieldValidatorName & ":ErrorMessage", True)) Then
                uiWriter.AddAttribute("ErrorMessage", "Page size must be a positive integer.", True)
            End If
            ' ControlToValidate is excluded so that passthrough attributes cannot write a second
            ' one on this validator.
            exclusions = New String() {"ControlToValidate"}
            ProcessPassthroughAttributes(requiredFieldValidatorName, exclusions, Nothing)
            uiWriter.RenderBeginAndEndTags("asp:RequiredFieldValidator", False)

            Dim numberValidatorName As String = tagName & "NumberValidator"
            AddIdAndRunat(numberValidatorName)
            uiWriter.AddAttribute("ControlToValidate", GetControlNamePrefix() & tagName, False)
            ' Zero decimal places and a MinValue of 1 accept 1 or 50 but reject 0 and 2.5.
            uiWriter.AddAttribute("MaxDecimalPlaces", "0", False)
            uiWriter.AddAttribute("MinValue", "1", False)
            If (Not cdfAttributes.IsPassthroughAttributePresent(numberValidatorName & ":ErrorMessage", True)) Then
                uiWriter.AddAttribute("ErrorMessage", "Page size must be a positive integer.", True)
            End If
            exclusions = New String() {"ControlToValidate", "MaxDecimalPlaces", "MinValue"}
            ProcessPassthroughAttributes(numberValidatorName, exclusions, Nothing)
            uiWriter.RenderBeginAndEndTags("asp:NumberValidator", True)
        End If

    End Sub

End Class

End Namespace
