Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlBuilder
Imports BaseClasses.Data.BaseApplicationException
Imports BaseClasses.Resources
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Procedures.SiteApplicationProcedure
Imports GalvaVik.Designer.Globalization

Namespace Designer.CodeGenerator

     ''' <summary>
     ''' Field filter whose control type comes from the FieldDisplayStyle attribute, starting from
     ''' asp:DropDownList. Date columns can also get a date-picker link.
     ''' </summary>
     Public Class ImlFieldValueFilter
         Inherits ImlComponent

         Public Sub New()
             Me.BaseClassType = "DropDownList"
         End Sub

         Protected Overrides Sub RenderPrimaryTag()

             ' If FieldDisplayStyle cannot be read, the exception is ignored and the type set in
             ' the constructor is kept.
             Try
                 ' Sometimes the filter display type chosen by the user can be different. So, we need to make sure
                 ' what should be the display for a FieldValueFilter since sometimes we set it to LookupDropDown.
                 ' This information should only come from GEN.
                 Me.BaseClassType = Me.cdfAttributes.GetAttribute("FieldDisplayStyle")
             Catch ex As Exception
             End Try

             Me.AddIdAndRunat(Me.controlId)

             ' generate tag passthrough attributes
             Me.ProcessPrimaryTagPassthroughAttributes(Me.Exclusions, Nothing)

             ' Only a drop-down gets the AutoPostBack default; other display styles are left as
             ' configured.
             If Me.BaseClassType = "DropDownList" AndAlso Not Me.cdfAttributes.IsPassthroughAttributePresent("AutoPostBack") Then
                 ' For a drop down, we want to postback when a value is selected, unless
                 ' AutoPostback property is explictly set. If AutoPostBack attribute needs
                 ' to be False, user sets the property accordingly.
                 Me.uiWriter.AddAttribute("AutoPostBack", "True", False)
             End If

             ' start tag
             Me.uiWriter.RenderBeginAndEndTags("asp:" & Me.BaseClassType, True)

             ' The column type lookup needs both the field and its table. If either is missing, no
             ' link is rendered.
             If Me.cdfAttributes.IsPassthroughAttributePresent("Field") AndAlso _
                 Me.cdfAttributes.IsPassthroughAttributePresent("InternalUse:Table") Then

                 Dim tableName As String = Me.cdfAttributes.GetPassthroughAttribute("InternalUse:Table")
                 Dim fieldName As String = Me.cdfAttributes.GetPassthroughAttribute("Field")

                 Dim colDef As SchemaManagement.ColumnDefinition = SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedColumnDefinition(tableName, fieldName)
                 ' Only "Date" and "Credit Card Date" columns get the date-picker link.
                 If colDef.Type = "Date" OrElse colDef.Type = "Credit Card Date" Then
                     If Me.IsRendersWithDateSelectorLink Then
                         ' End of tag. Render newline
                         Me.uiWriter.WriteLine()
                         Me.RenderStandardDateSelectorLink()
                     End If
                 End If
             End If
         End Sub

         Private Sub RenderStandardDateSelectorLink()
             Dim dateSelectorId As String = Me.GetDateSelectorLinkId
             Me.AddIdAndRunat(dateSelectorId)
             ' Points the link at the filter control it fills in.
             Me.uiWriter.AddAttribute("ControlToUpdate", Me.controlId, False)

             Dim textVal As String

             ' set Text if not specified by user
             If Not Me.cdfAttributes.IsPassthroughAttributePresent(dateSelectorId & ":Text", True) Then
                 ' Falls back to "select" when the localized "DS:Text" string is empty or missing.
                 textVal = GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("DS:Text", New Hashtable)
                 If Len(textVal) < 1 Then
                     textVal = "select"
                 End If
                 Me.uiWriter.AddAttribute("Text", textVal, True)
             End If

             ' set Visible based on the filter component's Visible property
             Dim compVisibleAttr As String
             ' A link-level Visible setting wins. Otherwise the filter's own Visible, or
             ' controlId:Visible, is copied. Only "false" is written, because controls are visible
             ' by default.
             If Not Me.cdfAttributes.IsPassthroughAttributePresent(dateSelectorId & ":Visible", True) Then
                 If Me.cdfAttributes.IsPassthroughAttributePresent("Visible", True) Then
                     compVisibleAttr = Me.cdfAttributes.GetPassthroughAttribute("Visible", True)
                 ElseIf Me.cdfAttributes.IsPassthroughAttributePresent(controlId + ":Visible", True) Then
                     compVisibleAttr = Me.cdfAttributes.GetPassthroughAttribute(controlId + ":Visible", True)
                 End If
                 If Not IsNothing(compVisibleAttr) Then
                     Select Case StringUtils.InvariantLCase(compVisibleAttr)
                         Case "true"
                             ' Visibility is by default, so set nothing.
                         Case "false"
                             Me.uiWriter.AddAttribute("Visible", "False", False)
                     End Select
                 End If
             End If

             ' Applies the attributes scoped to the link id to the link tag.
             Me.ProcessPassthroughAttributes(dateSelectorId, Me.Exclusions, Nothing)

             Me.uiWriter.RenderBeginAndEndTags("Selectors:FvDsHyperLink", False)

         End Sub

         ' Helper Methods

         Public Overridable Function IsRendersWithDateSelectorLink() As Boolean
             ' Turning off the global GenerateDateSelector setting removes the link from every
             ' filter. The method is overridable for subclasses.
             If DesignerApplicationSettings.Current.GenerateDateSelector = False Then
                 Return False
             End If
             Return True
         End Function

         ''' <summary>
         ''' For example, controlId "Region" gives "RegionFvDsHyperLink".
         ''' </summary>
         Private Function GetDateSelectorLinkId() As String
             Return Me.controlId + "FvDsHyperLink"
         End Function

     End Class

End Namespace
