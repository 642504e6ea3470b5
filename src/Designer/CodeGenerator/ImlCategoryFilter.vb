' Writes the markup for a category filter control. It writes a hidden "All" link button, label and
' separator. Then, for each listed field the table has, it writes a hidden caption label, an
' auto-posting drop-down list, a link button, two labels and a separator. Without the Fields and
' InternalUse:Table passthrough attributes it writes nothing. Every tag's id is controlId plus a
' suffix added by a Render helper. Each helper sets the id and attributes on uiWriter before
' RenderBeginAndEndTags writes the tag, so any new attribute must be added ahead of that call.
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.Globalization
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer.SchemaManagement.Common


Namespace Designer.CodeGenerator

Public Class ImlCategoryFilter

    Inherits ImlComponent

    ''' <summary>
    ''' Records CategoryFilterControl as the BaseClassType of this component.
    ''' </summary>
    Public Sub New()
        Me.BaseClassType = "CategoryFilterControl"
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        Dim allFieldsAsAttribute As String
        Dim allFields() As String
        Dim field As String
        Dim tableDefinitionLoader As TableDefinitionLoader
        Dim tableDefinition As BaseClasses.Data.TableDefinition
        Dim thisSchemaTableDefinition As SchemaManagement.XmlTableDefinition
        Dim thisColumnDefinition As SchemaManagement.ColumnDefinition
        Dim thisColumn As BaseClasses.Data.BaseColumn
        Dim baseControlId As String
        Dim currentDisplayValue As String

		' so this why category filter becomes invisible
		If Not (cdfAttributes.IsPassthroughAttributePresent("Fields")) Then
			Return
		End If

        ' Table Name
        If Not (cdfAttributes.IsPassthroughAttributePresent("InternalUse:Table")) Then Exit Sub

        ' Fields
        allFieldsAsAttribute = cdfAttributes.GetPassthroughAttribute("Fields")
        ' Fields is split on commas with no trimming, so "Region, City" yields " City", which is
        ' looked up exactly as written.
        allFields = Split(allFieldsAsAttribute, ",")
        If allFields.Length = 0 Then Exit Sub

        ' One resource expression for the Txt:All key, built with no parameters, is the text of
        ' both the controlId_All_LB link button and the controlId_All_L label.
        currentDisplayValue = GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("Txt:All", New Hashtable())
        RenderLinkButton(controlId + "_All", currentDisplayValue)
        RenderLabel(controlId + "_All", currentDisplayValue)

		' The same table is read twice: the cached runtime definition supplies the columns and
		' their identifiers, and the schema definition supplies each column's display name.
		tableDefinitionLoader = CacheUtils.GetTableDefinitionLoader("primary")
		tableDefinition = tableDefinitionLoader.GetTableDefinition(cdfAttributes.GetPassthroughAttribute("InternalUse:Table"))
		thisSchemaTableDefinition = SchemaMgr.GetCurrentlyLinkedTableDefinition(cdfAttributes.GetPassthroughAttribute("InternalUse:Table"))

		RenderSeparator(controlId + "_All")
		For Each field In allFields
			' A field the table does not have is skipped and writes no tags.
			thisColumn = tableDefinition.ColumnList.GetByAnyName(field)
			If Not thisColumn Is Nothing Then
				' Example: controlId "cf1" and column identifier "Region" give "cf1_Region", so
				' the tags are cf1_Region_DDLL, cf1_Region_DDL, cf1_Region_LB, cf1_Region_L,
				' cf1_RegionValue_L and cf1_Region_Sep.
				baseControlId = Me.controlId + "_" + NamingPolicy.GetColumnIdentifier(thisColumn)
				thisColumnDefinition = thisSchemaTableDefinition.GetColumnByAnyName(field)
				RenderDropDownListLabel(baseControlId, thisColumnDefinition.DisplayName)
				RenderDropDownList(baseControlId)
				RenderLinkButton(baseControlId)
				RenderLabel(baseControlId)
				RenderLabel(baseControlId + "Value")
				RenderSeparator(baseControlId)
			End If
		Next

    End Sub


    ''' <summary>
    ''' The parameter hides the controlId field, and the tag id is the caller's group id plus
    ''' "_Sep". The text comes from the ValSep:Text passthrough when present; otherwise it is a
    ''' "&gt;" between two non-breaking spaces.
    ''' </summary>
    Private Sub RenderSeparator(ByVal controlId As String)
        Dim text As String
        Dim completeControlId As String

        If Not (Me.cdfAttributes.IsPassthroughAttributePresent("ValSep:Text", True)) Then
            text = "&nbsp;&gt;&nbsp;"
        Else
            text = Me.cdfAttributes.GetPassthroughAttribute("ValSep:Text", True)
        End If

        completeControlId = controlId + "_Sep"
        Me.AddIdAndRunat(completeControlId)
        Me.uiWriter.AddAttribute("Visible", Boolean.FalseString)
        Me.uiWriter.AddAttribute("Text", text)
        Me.uiWriter.RenderBeginAndEndTags("asp:Literal", False)
    End Sub

    ''' <summary>
    ''' Captions a field's drop-down. The Text attribute is left out when the display name is
    ''' Nothing or only whitespace.
    ''' </summary>
    Private Sub RenderDropDownListLabel(ByVal controlId As String, ByVal defaultValue As String)
        Dim completeControlId As String
        completeControlId = controlId + "_DDLL"
        AddIdAndRunat(completeControlId)
        uiWriter.AddAttribute("Visible", Boolean.FalseString)

        ' Default Text
        If Not IsNothing(defaultValue) AndAlso defaultValue.Trim <> "" Then
            uiWriter.AddAttribute("Text", defaultValue, True)
        End If

        ' css class attribute.  A nice name like "subcategory" would be better
        Me.uiWriter.AddAttribute("CssClass", "subcategory_label")

        ' render
        uiWriter.RenderBeginAndEndTags("asp:Label", False)
    End Sub

    Private Sub RenderDropDownList(ByVal controlId As String)
        Dim completeControlId As String

        completeControlId = controlId + "_DDL"

        Me.AddIdAndRunat(completeControlId)
        Me.uiWriter.AddAttribute("Visible", Boolean.FalseString)

        ' css class attribute.  A nice name like "subcategory" would be better
        Me.uiWriter.AddAttribute("CssClass", "Filter_Input")

        ' AutoPostBack makes every selection change post the page back.
        Me.uiWriter.AddAttribute("AutoPostBack", Boolean.TrueString)

        ' render
        Me.uiWriter.RenderBeginAndEndTags("asp:DropDownList", False)
    End Sub

    ''' <summary>
    ''' Text is written only when defaultValue is non-blank; the per-field buttons are rendered
    ''' without it.
    ''' </summary>
    Private Sub RenderLinkButton(ByVal controlId As String, Optional ByVal defaultValue As String = Nothing)
        Dim completeControlId As String

        completeControlId = controlId + "_LB"

        Me.AddIdAndRunat(completeControlId)

        ' setting visible to false is important for migrating pages, hide the button intially and show them by running *_WRITE_ code in prior form.
        Me.uiWriter.AddAttribute("Visible", Boolean.FalseString)

        If Not IsNothing(defaultValue) AndAlso defaultValue.Trim <> "" Then
            Me.uiWriter.AddAttribute("Text", defaultValue, True)
        End If

        ' render
        Me.uiWriter.RenderBeginAndEndTags("asp:LinkButton", False)
    End Sub

    ''' <summary>
    ''' Follows the same text rule as RenderLinkButton but appends "_L", so a "Value" base id
    ''' becomes, for example, cf1_RegionValue_L.
    ''' </summary>
    Private Sub RenderLabel(ByVal controlId As String, Optional ByVal defaultValue As String = Nothing)
        Dim completeControlId As String

        completeControlId = controlId + "_L"

        Me.AddIdAndRunat(completeControlId)
        Me.uiWriter.AddAttribute("Visible", Boolean.FalseString)

        ' Default Text
        If Not IsNothing(defaultValue) AndAlso defaultValue.Trim <> "" Then
            Me.uiWriter.AddAttribute("Text", defaultValue, True)
        End If

        ' render
        Me.uiWriter.RenderBeginAndEndTags("asp:Label", False)
    End Sub

End Class

End Namespace
