' Generator classes that turn control and page definitions into ASP.NET markup, reading settings
' from cdfAttributes and writing through the shared m_Writer. Most set BaseClassType in their
' constructor so that "asp:" & BaseClassType names the emitted tag. Their RenderControl overrides
' follow one order: queue default or computed attributes with AddAttribute, build a list of
' property names that passthrough must skip, then render the tag through WriteControlTag or
' RenderBeginAndEndTags. Label and literal text passes through ResolveLiteralText, which swaps a
' %ISD_DEFAULT%table%column token for a column name from the table loader. The page generator
' watches passthrough XML text for a form tag so it can inject direction script and a
' ScriptManager.
Imports System.Text.RegularExpressions
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports GalvaVik.Tools
Namespace Designer.CodeGenerator
  Class DropDownListGenerator
    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "DropDownList"
    End Sub

    ''' <summary>
    ''' Returns False only when the CalendarControl option under GeneralAppOptions/PageControls is
    ''' "none" in any case. A missing option (Nothing) or any other value gives True, so "None"
    ''' gives False while "ImageButton" gives True.
    ''' </summary>
    Friend Overridable Function IsCalendarControlEnabled() As Boolean
      Dim showImageButton As String = CStr(AppInfoSettings.Current.GetOptionValue("CalendarControl", "GeneralAppOptions/PageControls"))
      If Not IsNothing(showImageButton) Then
        Select Case BaseClasses.Utils.StringUtils.InvariantLCase(showImageButton)
          Case "none"
            Return False
          Case Else
            Return True
        End Select
      End If
      Return True
    End Function

    ''' <summary>
    ''' Builds a tag id by appending the fixed suffix FvDsHyperLink to controlId. For example,
    ''' controlId "Orders" gives "OrdersFvDsHyperLink".
    ''' </summary>
    Private Function GetControlTag() As String
      Return Me.controlId & "FvDsHyperLink"
    End Function

  End Class

  ''' <summary>
  ''' Emits no tag of its own and only renders its child tags. ShouldRender is forced to True, so
  ''' the base class's ShouldRender decision is never used for this type.
  ''' </summary>
  Class ShouldRenderGenerator
    Inherits ControlGenerator

    Public Sub New()
      MyBase.New()
    End Sub

    Protected Overrides Sub RenderControl()
      Me.RenderChildTags()
    End Sub

    Friend Overrides Function ShouldRender() As Boolean
      Return True
    End Function

  End Class

  Class HyperLinkGenerator
    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "HyperLink"
    End Sub

  End Class

  Class ImageButtonGenerator
    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "ImageButton"
    End Sub

    ''' <summary>
    ''' CommandName defaults to Redirect only when none is set. The names listed below go to
    ''' MyBase.WriteControlTag as excluded properties; if building the list fails, Nothing is passed instead.
    ''' </summary>
    Protected Overrides Sub RenderControl()
  
      'Add the CommandName if it's not there.
      If Not (Me.cdfAttributes.IsPropertyExists("CommandName", True)) Then
        Me.m_Writer.AddAttribute("CommandName", "Redirect", False)
      End If

       
      Dim excludedProperties() As String = Nothing

      Try
        Dim exProps As ArrayList = New ArrayList()

        

        'Add some custom property setting support.
        exProps.Add("Consumers")
        exProps.Add("RedirectURL")
        exProps.Add("ConfirmMessage")
        exProps.Add("PostBack")
        exProps.Add("ControlToUpdate")
        exProps.Add("FieldValue")
        exProps.Add("Name")
        exProps.Add("RowDisplayAction")
        ' ToArray with a String element type returns an Object, so CType is needed to get a
        ' String() for WriteControlTag.
        excludedProperties = CType(exProps.ToArray((GetType(System.String))), String())
      Catch ex As Exception
      End Try

      MyBase.WriteControlTag(excludedProperties)
    End Sub

  End Class

  Class ImageGenerator
    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "Image"
    End Sub

    ''' <summary>
    ''' Always writes an ImageUrl attribute. When the definition has no ImageUrl, the value is the
    ''' empty string. Fields, CausesValidation, CommandName and Name are kept out of passthrough.
    ''' </summary>
    Protected Overrides Sub RenderControl()
      Dim propValue As String = ""
      Dim hyperLinkText As String = ""
      If Me.cdfAttributes.IsAttributePresent("ImageUrl") Then
        propValue = Me.cdfAttributes.GetAttribute("ImageUrl")
      End If

      Dim excludedProperties() As String = Nothing
      Try
        'Put any blocked properties here so we don't build these attributes.
        Dim exProps As ArrayList = New ArrayList
        exProps.Add("Fields") 'Fields is not an image property its an attribute of the webkeyimage control.
        exProps.Add("CausesValidation")
        exProps.Add("CommandName")
        exProps.Add("Name")
        excludedProperties = CType(exProps.ToArray((GetType(System.String))), String())
      Catch ex As Exception
      End Try

      ' ImageUrl is queued before WriteControlTag so that it lands on the same tag.
      Me.m_Writer.AddAttribute("ImageUrl", propValue, True)
      MyBase.WriteControlTag(excludedProperties)

    End Sub

  End Class

  Class ShouldRenderContainer
    Inherits ControlGenerator

    Public Sub New()
      MyBase.New()
    End Sub

    Protected Overrides Sub RenderControl()
      Me.RenderChildTags()
    End Sub

    Friend Overrides Function ShouldRender() As Boolean
      Return True
    End Function

  End Class

  Class LabelGenerator
    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "Label"
    End Sub

    ''' <summary>
    ''' Text is run through ChooseArticle and then ResolveLiteralText. When no Text property exists,
    ''' attrText stays Nothing and no Text attribute is written.
    ''' </summary>
    Protected Overrides Sub RenderControl()
      Dim attrText As String
      If Me.cdfAttributes.IsPropertyExists("Text", True) Then
        attrText = DesignerUtilities.ChooseArticle(Me.cdfAttributes.GetProperty("Text", True), False)
        'Cheating her to replace the %ISD_DEFAULT% with the proper column label
        attrText = LiteralGenerator.ResolveLiteralText(attrText, Me)

      End If

      Me.AddIdAndRunat(Me.controlId)
      If Not IsNothing(attrText) Then
        Me.m_Writer.AddAttribute("Text", attrText, True)
      End If

      ' Text and CommandName are excluded from passthrough, so the resolved Text written above is
      ' not emitted a second time and no CommandName reaches the label.
      Me.ProcessPrimaryTagPassthroughAttributes(Me.GetFinalExlusions({"Text", "CommandName"}), Nothing)
      Me.m_Writer.RenderBeginAndEndTags("asp:" & Me.BaseClassType, True)
    End Sub

    ''' <summary>
    ''' Splits the part after the token on '%', so "%ISD_DEFAULT%Orders%OrderID" gives table
    ''' "Orders" and column "OrderID", and it returns that column's Name. Unlike ResolveLiteralText,
    ''' it catches nothing, so input without a second segment raises an exception at parts(1).
    ''' </summary>
    Friend Shared Function ResolveDefaultText(ByVal theString As String, ByVal theControl As ControlGenerator) As String
      If theString.StartsWith("%ISD_DEFAULT%") Then
        Dim parts() As String = theString.Substring("%ISD_DEFAULT%".Length).Split(CChar("%"))
        Dim tableName As String = parts(0)
        Dim columnName As String = parts(1)

        Dim theTableDefinition As TableDefinition
        Dim mydefs As TableDefinitionLoader
        mydefs = theControl.GetTableLoader()
        theTableDefinition = mydefs.GetTableDefinition(tableName)

        Dim theColumn As BaseColumn
        theColumn = theTableDefinition.ColumnList.GetByAnyName(columnName)

        Return theColumn.Name
      End If
      Return theString
    End Function

  End Class

  Class LinkButtonGenerator

    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "LinkButton"
    End Sub

    ''' <summary>
    ''' Defaults CommandName to Redirect when it is absent. Only redirectURL is kept out of
    ''' passthrough before WriteControlTag.
    ''' </summary>
    Protected Overrides Sub RenderControl()
      'Add the CommandName if it's not there.
      If Not (Me.cdfAttributes.IsPropertyExists("CommandName", True)) Then
        Me.m_Writer.AddAttribute("CommandName", "Redirect", False)
      End If

      Dim excludedProperties() As String = Nothing

      Try
        Dim exProps As ArrayList = New ArrayList()

        

        'Add some custom property setting support.
        exProps.Add("redirectURL")
        excludedProperties = CType(exProps.ToArray((GetType(System.String))), String())
      Catch ex As Exception
      End Try
      MyBase.WriteControlTag(excludedProperties)
    End Sub

  End Class

  ''' <summary>
  ''' Uses the same base tag type as DropDownListGenerator and applies the same calendar option
  ''' check under a different method name.
  ''' </summary>
  Class DropDownListStyleGenerator
    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "DropDownList"
    End Sub

    ''' <summary>
    ''' Gives False only when the CalendarControl option is "none" in any case; a missing option or
    ''' any other value gives True.
    ''' </summary>
    Friend Overridable Function IsCalendarControlEnabledCheck() As Boolean
      Dim showImageButton As String = CStr(AppInfoSettings.Current.GetOptionValue("CalendarControl", "GeneralAppOptions/PageControls"))
      If Not IsNothing(showImageButton) Then
        Select Case BaseClasses.Utils.StringUtils.InvariantLCase(showImageButton)
          Case "none"
            Return False
          Case Else
            Return True
        End Select
      End If
      Return True
    End Function

    Private Function GetControlTag() As String
      Return Me.controlId & "FvDsHyperLink"
    End Function

  End Class

  Class LiteralGenerator

    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "Literal"
    End Sub

    Protected Overrides Sub RenderControl()
      Dim attrText As String
      If Me.cdfAttributes.IsPropertyExists("Text", True) Then
        attrText = DesignerUtilities.ChooseArticle(Me.cdfAttributes.GetProperty("Text", True), False)
        'Cheating her to replace the %ISD_DEFAULT% with the proper column label
        attrText = LiteralGenerator.ResolveLiteralText(attrText, Me)
      End If

      Me.AddIdAndRunat(Me.controlId)
      If Not IsNothing(attrText) Then
        Me.m_Writer.AddAttribute("Text", attrText, True)
      End If

      Me.ProcessPrimaryTagPassthroughAttributes(Me.GetFinalExlusions({"Text"}), Nothing)
      Me.m_Writer.RenderBeginAndEndTags("asp:" & Me.BaseClassType, True)
      ' Make sure we don't mess up the copyright build.
      If Me.ComponentName.ToLower = "copyright" Then
        Me.m_Writer.WriteLine(FeatureChecker.s())
      End If
    End Sub

    ''' <summary>
    ''' Splits at the first '%' after the token: "%ISD_DEFAULT%Orders%OrderID" gives temp
    ''' "Orders%OrderID", table "Orders" and column "OrderID". It returns the found column's Name,
    ''' or columnName when the column is Nothing or the lookup throws. When temp has no '%',
    ''' Substring(0, -1) throws and the outer Catch returns the input unchanged. Strings without the
    ''' token are also returned unchanged.
    ''' </summary>
    Friend Shared Function ResolveLiteralText(ByVal theString As String, ByVal theControl As ControlGenerator) As String
      Try
        If theString.StartsWith("%ISD_DEFAULT%") Then
          Dim temp As String = theString.Substring("%ISD_DEFAULT%".Length)
          Dim tableName As String = temp.Substring(0, temp.IndexOf("%"))
          Dim columnName As String = temp.Substring(temp.IndexOf("%") + 1)
          Try
            Dim theTableDefinition As TableDefinition
            Dim mydefs As TableDefinitionLoader
            mydefs = theControl.GetTableLoader()
            theTableDefinition = mydefs.GetTableDefinition(tableName)
            Dim theColumn As BaseColumn
            theColumn = theTableDefinition.ColumnList.GetByAnyName(columnName)
            If theColumn Is Nothing Then
              Return columnName
            Else
              Return theColumn.Name
            End If
          Catch ex As Exception
            Return columnName
          End Try
        End If
      Catch ex As Exception
      End Try
      Return theString
    End Function

  End Class

  Class EmptyPageGenerator
    Inherits ComponentCodeGenerator

    Public Sub New()
      MyBase.New()
    End Sub

  End Class

  Class ScriptManagerPageGenerator
    Inherits ComponentCodeGenerator

    ''' <summary>
    ''' Both regexes are shared and compiled once. FormTagRegex matches any text containing
    ''' "&lt;form" in any case, and ScriptManagerTagRegex detects a ScriptManager already present in
    ''' the same text.
    ''' </summary>
    Friend Shared FormTagRegex As New Regex("<form", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
    Friend Shared ScriptManagerTagRegex As New Regex("asp:ScriptManager", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    Public Sub New()
      MyBase.New()
    End Sub

    Protected Overrides Sub RenderControl()
      RenderPanelContents()
    End Sub

    Protected Overrides Sub AddAllDirectives()
      MyBase.AddAllDirectives()
    End Sub

    ''' <summary>
    ''' Writes only a blank line and does not call the base OnInitialize.
    ''' </summary>
    Protected Overrides Sub OnInitialize()
      Me.m_Writer.WriteLine("")
    End Sub

    ''' <summary>
    ''' The base call writes the text first, so the scripts below follow the form opening. A
    ''' right-to-left app theme gets setRTL, and any other theme gets clearRTL.
    ''' </summary>
    Protected Overrides Sub WriteXmlText(ByVal passthroughText As System.Xml.XmlText, Optional ByRef isScriptManagerAdded As Boolean = False)
      MyBase.WriteXmlText(passthroughText)

      If FormTagRegex.IsMatch(passthroughText.Value) AndAlso SharedUtils.IsAppThemeRightToLeft(SharedUtils.GetApplicationDirectory(), Nothing) Then
        Me.m_Writer.WriteLine("<script language=""JavaScript"" type=""text/javascript"">setRTL()</script>")
      ElseIf FormTagRegex.IsMatch(passthroughText.Value) Then
        Me.m_Writer.WriteLine("<script language=""JavaScript"" type=""text/javascript"">clearRTL()</script>")
      End If

      ' The ScriptManager is added only when all of these hold: the framework is neither Net10 nor
      ' Net11, at least one of the three options is true (each defaults to True), the text opens a
      ' form, the text does not already contain a ScriptManager, and isScriptManagerAdded is
      ' False. Because the flag is ByRef, a caller that passes the same variable gets at most one
      ' ScriptManager across calls.
      If AppInfoSettings.Current.GetFrameworkFromString() <> DesignerSettings.WhichFrameworkVersion.Net10 AndAlso AppInfoSettings.Current.GetFrameworkFromString() <> DesignerSettings.WhichFrameworkVersion.Net11 Then
        If AppInfoSettings.Current.GetOptionBoolean("SmoothPanelUpdate", "GeneralAppOptions/PageControls", True) Or AppInfoSettings.Current.GetOptionBoolean("ImageFieldPopup", "GeneralAppOptions/PopupImageControls", True) Or AppInfoSettings.Current.GetOptionBoolean("DisplayPopupForStringField", "GeneralAppOptions/PopupTextControls", True) Then
          If FormTagRegex.IsMatch(passthroughText.Value) AndAlso Not ScriptManagerTagRegex.IsMatch(passthroughText.Value) AndAlso Not isScriptManagerAdded Then
            ' The writer's indent is raised by 2 here and is not lowered in this method.
            Me.m_Writer.Indent += 2
            Me.m_Writer.WriteLine("<asp:ScriptManager ID=""scriptManager1"" runat=""server"" EnablePartialRendering=""True"" EnablePageMethods=""True"" EnableScriptGlobalization=""True"" EnableScriptLocalization=""True"" />")
            isScriptManagerAdded = True
          End If
        End If
      End If
    End Sub

    ''' <summary>
    ''' The page output, its generated class and its safe class map to the Page, PageGeneratedClass
    ''' and PageSafeClass file types.
    ''' </summary>
    Friend Overrides Function GetComponentFileType() As GeneratedFileHelper.GeneratedFileType
      Return GeneratedFileHelper.GeneratedFileType.Page
    End Function

    Friend Overrides Function GetGeneratedClassFileType() As GeneratedFileHelper.GeneratedFileType
      Return GeneratedFileHelper.GeneratedFileType.PageGeneratedClass
    End Function

    Friend Overrides Function GetSafeClassFileType() As GeneratedFileHelper.GeneratedFileType
      Return GeneratedFileHelper.GeneratedFileType.PageSafeClass
    End Function

    ''' <summary>
    ''' Returns an empty string.
    ''' </summary>
    Friend Overrides Function GetInterfaceName() As String
      Return ""
    End Function

    ''' <summary>
    ''' Empty body, so this generator produces no messages.
    ''' </summary>
    Protected Overrides Sub GenerateMessages(ByVal messages As IList, ByVal codeBehindGenerator As XslCodeGenerator, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
    End Sub

    ''' <summary>
    ''' Returns an empty string.
    ''' </summary>
    Friend Overrides Function GetFileExtension() As String
      Return ""
    End Function

  End Class

  Class PaginationControlGenerator
    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "CheckBox"
    End Sub

    Protected Overrides Sub RenderControl()
      ' paginationType stays Nothing when the attribute is absent. VB compares Nothing as "", so
      ' displayStyle becomes Label and the Select below falls to Case Else.
      Dim paginationType As String
      If Me.cdfAttributes.IsAttributePresent("PaginationType") Then
        paginationType = Me.cdfAttributes.GetAttribute("PaginationType")
      End If

      Dim displayStyle As String
      If paginationType = "PageSize" Then
        displayStyle = "TextBox"
      Else
        displayStyle = "Label"
      End If
      ' An explicit PaginationDisplayStyle overrides the default chosen above.
      If Me.cdfAttributes.IsAttributePresent("PaginationDisplayStyle") Then
        displayStyle = Me.cdfAttributes.GetAttribute("PaginationDisplayStyle")
      End If

      Dim excludedProperties() As String
      Dim attributeName As String
      Dim controlName As String
      Dim rawControlName As String
      ' The companion name comes from ControlName via ToControlId, or else is controlId &
      ' displayStyle, so "Pager" with Label gives "PagerLabel". It is fixed here, before the
      ' Select sets displayStyle to TextBox for PageSize. As a result, PageSize with
      ' PaginationDisplayStyle "Label" renders an asp:TextBox named "PagerLabel".
      If Me.cdfAttributes.IsAttributePresent("ControlName") Then
        rawControlName = Me.cdfAttributes.GetAttribute("ControlName")
        controlName = GeneratedFileHelper.ToControlId(rawControlName)
      Else
        controlName = Me.controlId & displayStyle
      End If

      Dim numberValidatorExcluded() As String
      Dim requiredValidatorExcluded() As String
      Dim numberValidatorName As String
      Dim requiredValidatorName As String

      ' Maps each pagination type to the attribute on the primary tag that names its companion
      ' control. Unknown or missing types leave attributeName as Nothing, so no such attribute is
      ' written.
      Select Case paginationType
        Case "FirstPage"
          attributeName = "FirstPageControlName"
        Case "PreviousPage"
          attributeName = "PrevPageControlName"
        Case "NextPage"
          attributeName = "NextPageControlName"
        Case "LastPage"
          attributeName = "LastPageControlName"
        Case "CurrentPage"
          attributeName = "CurrentPageControlName"
        Case "TotalPages"
          attributeName = "TotalPagesControlName"
        Case "FirstItem"
          attributeName = "FirstRecordControlName"
        Case "LastItem"
          attributeName = "LastRecordControlName"
        Case "TotalItems"
          attributeName = "TotalRecordsControlName"
        Case "PageSize"
          attributeName = "PageSizeControlName"
          displayStyle = "TextBox"
        Case Else
          attributeName = Nothing
      End Select

      Me.AddIdAndRunat(Me.controlId)
      If Not IsNothing(attributeName) Then
        Me.m_Writer.AddAttribute(attributeName, Me.GetControlNamePrefix() & controlName, False)
      End If
      ' When attributeName is Nothing, this array holds a single Nothing entry.
      excludedProperties = New String() {attributeName}
      Me.ProcessPrimaryTagPassthroughAttributes(excludedProperties, Nothing)
      Me.m_Writer.RenderBeginAndEndTags("asp:" & Me.BaseClassType, True)

      ' The navigation types FirstPage, PreviousPage, NextPage and LastPage emit only the primary
      ' tag. Value types also emit the companion control, whose id matches the name written into
      ' the primary tag's attribute.
      If paginationType = "CurrentPage" OrElse paginationType = "TotalPages" OrElse paginationType = "FirstItem" OrElse paginationType = "LastItem" OrElse paginationType = "TotalItems" OrElse paginationType = "PageSize" Then
        Me.AddIdAndRunat(controlName)
        Me.ProcessPassthroughAttributes(controlName)
        Me.m_Writer.RenderBeginAndEndTags("asp:" & displayStyle, True)
      End If

      ' PageSize adds two validators, both targeting the prefixed companion name. Each gets the
      ' default error message only when no "<validatorName>:ErrorMessage" property exists.
      ' MinValue 1 with MaxDecimalPlaces 0 limits input to positive integers.
      If paginationType = "PageSize" Then
        requiredValidatorName = controlName & "RequiredFieldValidator"
        Me.AddIdAndRunat(requiredValidatorName)
        Me.m_Writer.AddAttribute("ControlToValidate", Me.GetControlNamePrefix() & controlName, False)
        If Not Me.cdfAttributes.IsPropertyExists(requiredValidatorName & ":ErrorMessage", True) Then
          Me.m_Writer.AddAttribute("ErrorMessage", "Page size must be a positive integer.", True)
        End If
        ' These attributes were set explicitly above, so they are excluded to keep passthrough
        ' from writing them again.
        requiredValidatorExcluded = New String() {"ControlToValidate"}
        Me.ProcessPassthroughAttributes(requiredValidatorName, requiredValidatorExcluded, Nothing)
        Me.m_Writer.RenderBeginAndEndTags("asp:RequiredFieldValidator", False)

        numberValidatorName = controlName & "NumberValidator"
        Me.AddIdAndRunat(numberValidatorName)
        Me.m_Writer.AddAttribute("ControlToValidate", Me.GetControlNamePrefix() & controlName, False)
        Me.m_Writer.AddAttribute("MaxDecimalPlaces", "0", False)
        Me.m_Writer.AddAttribute("MinValue", "1", False)
        If Not Me.cdfAttributes.IsPropertyExists(numberValidatorName & ":ErrorMessage", True) Then
          Me.m_Writer.AddAttribute("ErrorMessage", "Page size must be a positive integer.", True)
        End If
        numberValidatorExcluded = New String() {"ControlToValidate", "MaxDecimalPlaces", "MinValue"}
        Me.ProcessPassthroughAttributes(numberValidatorName, numberValidatorExcluded, Nothing)
        Me.m_Writer.RenderBeginAndEndTags("asp:NumberValidator", True)
      End If
    End Sub

  End Class

  Class ButtonGenerator
    Inherits ControlGenerator

    Friend Sub New()
      MyBase.New()
      Me.BaseClassType = "Button"
    End Sub

    ''' <summary>
    ''' Defaults CommandName to Redirect when the definition has none, then leaves the rest of the
    ''' rendering to the base RenderControl.
    ''' </summary>
    Protected Overrides Sub RenderControl()
      'Add the CommandName if it's not there.
      If Not (Me.cdfAttributes.IsPropertyExists("CommandName", True)) Then
        Me.m_Writer.AddAttribute("CommandName", "Redirect", False)
      End If
      MyBase.RenderControl()
    End Sub

  End Class
End Namespace
