' Renders an asp:Label whose Text may be a %ISD_DEFAULT% placeholder resolved to a column name.
' The class also holds ParseFieldLabelText, a resolver for that placeholder format. Text is added
' to the writer before the remaining passthroughs, which are processed with Text excluded.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlBuilder
Imports BaseClasses.Data.BaseApplicationException
Imports BaseClasses.Resources
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Procedures.SiteApplicationProcedure
Imports BaseClasses.EventHandlerParser

Namespace Designer.CodeGenerator

     Public Class ImlLabelComponent
         Inherits ImlComponent

         Public Sub New()
             Me.BaseClassType = "Label"
         End Sub

         Protected Overrides Sub RenderPrimaryTag()
             Dim textAttr As String

             If Me.cdfAttributes.IsPassthroughAttributePresent("Text", True) Then
                 textAttr = Me.cdfAttributes.GetPassthroughAttribute("Text", True)
                 textAttr = ImlLiteral.ParseFieldLabelText(textAttr, Me)
             End If

             Me.AddIdAndRunat(Me.controlId)
             ' textAttr stays Nothing when there is no Text passthrough, so no Text attribute is
             ' written.
             If Not IsNothing(textAttr) Then
                 Me.uiWriter.AddAttribute("Text", textAttr, True)
             End If

             Me.ProcessPrimaryTagPassthroughAttributes(Me.GetFinalExlusions("Text"), Nothing)

             Me.uiWriter.RenderBeginAndEndTags("asp:" & Me.BaseClassType, True)
         End Sub

         ''' <summary>
         ''' Resolves "%ISD_DEFAULT%table%field%" text to the column's Name, using the requester's
         ''' table loader. For example, "%ISD_DEFAULT%Orders%ShipDate%" splits into Orders and
         ''' ShipDate, and ShipDate is looked up with GetByAnyName on the Orders columns. Any other
         ''' text is returned unchanged. The text after the prefix needs at least one % separator,
         ''' or reading nameArray(1) fails.
         ''' </summary>
         Friend Shared Function ParseFieldLabelText(ByVal fieldLabelText As String, _
             ByVal requester As ImlComponent) As String

             If fieldLabelText.StartsWith("%ISD_DEFAULT%") Then
                 ' remove the %ISD_DEFAULT% text from the front
                 Dim nameArray As String() = _
                     fieldLabelText.Substring("%ISD_DEFAULT%".Length).Split("%".ToCharArray)

                 Dim tableName As String = nameArray(0)
                 Dim fieldName As String = nameArray(1)

                 Dim tableLoader As TableDefinitionLoader = requester.GetTableLoader
                 Dim tableDefn As BaseClasses.Data.TableDefinition = tableLoader.GetTableDefinition(tableName)

                 Dim colDefn As BaseClasses.Data.BaseColumn = tableDefn.ColumnList.GetByAnyName(fieldName)

                 Return colDefn.Name
             Else
                 Return fieldLabelText
             End If

         End Function

     End Class

End Namespace
