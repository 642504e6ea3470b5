' Generates the markup for a date filter: an asp:TextBox carrying the filter's control id,
' optionally followed by a Selectors:FvDsHyperLink that points back at it. RenderPrimaryTag writes
' the text box first. It then calls RenderStandardDateSelectorLink only when
' IsRendersWithDateSelectorLink allows it. Each tag's attributes are added to the shared uiWriter
' before that tag's RenderBeginAndEndTags call.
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

     Public Class ImlDateFieldValueFilter
         Inherits ImlComponent

         Public Sub New()
             Me.BaseClassType = "TextBox"
         End Sub

         Protected Overrides Sub RenderPrimaryTag()
             Me.AddIdAndRunat(Me.controlId)

             ' generate tag passthrough attributes
             Me.ProcessPrimaryTagPassthroughAttributes(Me.Exclusions, Nothing)

             ' The defaults are added after the passthrough pass and only when the user set no
             ' such attribute, so a user value such as Columns="20" is never replaced by the 14
             ' here.
             If Not Me.cdfAttributes.IsPassthroughAttributePresent("Columns", True) Then
                 Me.uiWriter.AddAttribute("Columns", "14", False)
             End If
             If Not Me.cdfAttributes.IsPassthroughAttributePresent("AutoPostback", True) Then
                 Me.uiWriter.AddAttribute("AutoPostback", "False", False)
             End If
             If Not Me.cdfAttributes.IsPassthroughAttributePresent("style", True) Then
                 Me.uiWriter.AddAttribute("style", "vertical-align:middle", True)
             End If

             ' start tag
             Me.uiWriter.RenderBeginAndEndTags("asp:" & Me.BaseClassType, True)


             ' The selector is a separate tag, written on its own line after the text box.
             If Me.IsRendersWithDateSelectorLink Then
                 ' End of tag. Render newline
                 Me.uiWriter.WriteLine()
                 Me.RenderStandardDateSelectorLink()
             End If

         End Sub

         ''' <summary>
         ''' Writes the selector link with id controlId &amp; "FvDsHyperLink", so StartDate gives
         ''' StartDateFvDsHyperLink, and sets ControlToUpdate to the text box's id. Unless the user
         ''' supplied one, Text comes from the DS:Text resource expression, falling back to "select"
         ''' when that expression comes back empty.
         ''' </summary>
         Private Sub RenderStandardDateSelectorLink()
             Dim dateSelectorId As String = Me.GetDateSelectorLinkId
             Me.AddIdAndRunat(dateSelectorId)
             Me.uiWriter.AddAttribute("ControlToUpdate", Me.controlId, False)

             Dim textVal As String

             ' set Text if not specified by user
             If Not Me.cdfAttributes.IsPassthroughAttributePresent(dateSelectorId & ":Text", True) Then
                 textVal = GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("DS:Text", New Hashtable)
                 If Len(textVal) < 1 Then
                     textVal = "select"
                 End If
                 Me.uiWriter.AddAttribute("Text", textVal, True)
             End If

             ' set Visible based on the filter component's Visible property
             Dim compVisibleAttr As String
             ' A Visible set on the selector itself takes precedence. Otherwise the filter's
             ' Visible, then controlId:Visible, is copied over. Only a case-insensitive "false"
             ' writes Visible="False", so a hidden filter also hides its selector.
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


             ' Passthroughs prefixed with the selector id are applied last, after the defaults
             ' above.
             Me.ProcessPassthroughAttributes(dateSelectorId, Me.Exclusions, Nothing)


             Me.uiWriter.RenderBeginAndEndTags("Selectors:FvDsHyperLink", False)
         End Sub

         ' Helper Methods

         Public Overridable Function IsRendersWithDateSelectorLink() As Boolean
             ' Follows the GenerateDateSelector setting; because the method is Overridable, a
             ' subclass can change this.
             If DesignerApplicationSettings.Current.GenerateDateSelector = False Then
                 Return False
             End If
             Return True
         End Function

         Private Function GetDateSelectorLinkId() As String
             Return Me.controlId + "FvDsHyperLink"
         End Function

     End Class

End Namespace
