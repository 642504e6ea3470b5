' Turns one element of a component-definition XML tree into the ControlGenerator that will write
' its code. CreateComponent upper-cases the element's local name and routes it one of three ways.
' Page roots and container tags go to ParseGenDRoot, which picks a generator from the panel Type
' stored in the ComponentDefinition. Known control tags go to ParseAppDefinedControl, which picks
' a writer by tag and, for filters and field labels, also by the compositor's Type. Any other tag
' gets a NullControlWriter. Each generator is initialized with the same element and definition
' before it is returned, and an unsupported Type raises ArgumentException.
Imports BaseClasses.Utils
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.Generated

Namespace Designer.CodeGenerator
    Friend Class ComponentLoader

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Forwards to ComponentGenerator2.CreateComponent, so the element's tag alone decides
        ''' which generator comes back, and a null element yields Nothing.
        ''' </summary>
        Friend Shared Function CreateComponent(ByVal parent As System.Xml.XmlElement, ByVal cdf As ComponentDefinition, ByVal isDRoot As Boolean) As ControlGenerator
            Return ComponentGenerator2.CreateComponent(parent, cdf)
        End Function
    End Class

    Partial Friend Class ComponentGenerator2

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Compares the tag, after StringUtils.InvariantUCase, with the eight container names that
        ''' CreateComponent also sends to ParseGenDRoot; that branch additionally takes
        ''' ISDROOTELEMENT, which this test does not count.
        ''' </summary>
        Friend Shared Function IsContainerTag(ByVal tagName As String) As Boolean
            Select Case StringUtils.InvariantUCase(tagName)
                Case "USE", "BUTTON", "FOOTER", "HEADER", "MENU", "PAGINATION", "RANGEFILTER", "SEARCH"
                    Return True
            End Select
            Return False
        End Function

        Friend Shared Function CreateComponent(ByVal parent As System.Xml.XmlElement, ByVal cdf As ComponentDefinition) As ControlGenerator
            ' A missing element yields Nothing rather than an exception, so callers must check the
            ' result.
            If IsNothing(parent) Then
                Return Nothing
            End If

            ' Upper-casing with the invariant culture makes the match independent of the tag's
            ' case and of the current culture, so "Label", "label" and "LABEL" all pick the same
            ' branch.
            Dim tagName As Object = parent.LocalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
            Dim gen As ControlGenerator
            Select Case tagName
                ' Page roots and container tags are resolved from the panel Type in the
                ' definition, not from the tag itself.
                Case "ISDROOTELEMENT", "USE", "MENU", "HEADER", "FOOTER", "RANGEFILTER", "SEARCH", "PAGINATION", "BUTTON"
                    Return ParseGenDRoot(parent, cdf)
                ' This list must stay in step with the cases in ParseAppDefinedControl, whose Case
                ' Else throws for any tag routed here but not handled there.
                Case "TEMPLATE", "INSERT", "GROUP", "CONTROL", "PUSHBUTTON", "LINKBUTTON", "IMAGEBUTTON", "FIELDVALUE", "CATEGORYFILTER", "FIELDFILTER", "FIELDLABEL", "SEARCHFILTER", "LITERAL", "HTML", "HYPERLINK", "IMAGE", "LABEL", "TEXT", "TEXTBOX", "RECORD", "TABLE", "FIELDSTATISTIC", "TABLESTATISTIC", "PAGINGCONTROL", "SELECTION", "UPDATEPANEL", "TABCONTAINER", "TABPANEL"
                    Return ParseAppDefinedControl(parent, cdf)
                Case Else
                    ' Unrecognised tags are not an error: they get a NullControlWriter,
                    ' initialized like any other generator.
                    gen = New NullControlWriter
                    gen.Init(parent, cdf)
                    Return gen
            End Select
        End Function

        Private Shared Function ParseAppDefinedControl(ByVal parent As System.Xml.XmlElement, ByVal cdf As ComponentDefinition) As ControlGenerator
            Dim gen As ControlGenerator
            ' NAME ties the element to its compositor entry in the definition, and the lookup is
            ' exact, so an attribute spelled "name" is not found and yields an empty string.
            Dim name As String = GetAttributeValue(parent, "NAME")
            Dim type As String = ""
            ' Type stays empty when the definition has no compositor of that name, which sends the
            ' filter and label cases below to their default writers.
            If (cdf.IsCompositorExisting(name)) Then
                type = cdf.GetCompositorAttribute(name, "Type")
            End If

            Dim tagName As Object = parent.LocalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
            Dim id As String
            Select Case tagName
                Case "TEMPLATE"
                    gen = New DefaultContainerWriter
                Case "INSERT"
                    gen = New ShouldRenderContainer
                Case "GROUP"
                    gen = New ShouldRenderGenerator
                Case "CONTROL"
                    gen = New ContainerControlWriter
                Case "PUSHBUTTON"
                    gen = New ButtonGenerator
                Case "LINKBUTTON"
                    gen = New LinkButtonGenerator
                Case "IMAGEBUTTON"
                    gen = New ImageButtonGenerator
                Case "FIELDVALUE"
                    gen = New FieldValueComponent
                Case "CATEGORYFILTER"
                    ' When a Type is set, it must match the FieldFilter or DisplayDropDownFilter
                    ' member name of ComponentType or an exception is thrown; an empty Type falls
                    ' back to CategoryFilterRenderer.
                    If (type.Length > 0) Then
                        id = type
                        If id = ComponentType.FieldFilter.ToString Then
                            gen = New DropDownListGenerator
                        ElseIf id = ComponentType.DisplayDropDownFilter.ToString Then
                            gen = New CategoryFilterRenderer
                        Else
                            Throw New System.ArgumentException(String.Concat("Type ", type, " is not supported for FieldFilter"))
                        End If
                    Else
                        gen = New CategoryFilterRenderer
                    End If

                Case "FIELDFILTER"
                    If (type.Length > 0) Then
                        id = type
                        If id = ComponentType.DisplayFieldFilter.ToString Then
                            gen = New DropDownListGenerator
                            ' A FieldValueStyle of exactly "ListBox" swaps the drop-down writer
                            ' for DropDownListStyleGenerator; any other style, or none, keeps
                            ' DropDownListGenerator.
                            If cdf.IsCompositorAttributeExisting(name, "FieldValueStyle") AndAlso cdf.GetCompositorAttribute(name, "FieldValueStyle").Equals("ListBox") Then
                                gen = New DropDownListStyleGenerator
                            End If
                        ElseIf id = ComponentType.DisplayDateFilter.ToString Then
                            gen = New CalendarTextBoxRenderer
                        Else
                            ' The definition's path is read only for the message, so the error
                            ' names the file that holds the bad setting.
                            Dim path As String = cdf.GetCdfPath
                            Throw New System.ArgumentException(("The " + name + " control’s type in File '" + path + "' is currently set to '" + type + "'. It must be set to either FieldFilter, or DateFilter.Select Tools, Properties, select the " + name + " control from the tree on the left. Click Remove Properties to reset the properties of this control. Reselect the control, and click on the Display tab. Select the type as Hyperlink, Label or Literal. Click on the Binding tab and set the field."))
                        End If
                    Else
                        ' With no Type, a field filter is written as a date filter.
                        gen = New CalendarTextBoxRenderer
                    End If

                Case "FIELDLABEL"
                    If (type.Length > 0) Then
                        id = type
                        ' Here an empty Type gives LabelGenerator, and any Type other than the
                        ' three display names throws.
                        If id = ComponentType.DisplayHyperlink.ToString Then
                            gen = New LinkButtonRenderer
                        ElseIf id = ComponentType.DisplayLiteral.ToString Then
                            gen = New LiteralGenerator
                        ElseIf id = ComponentType.DisplayLabel.ToString Then
                            gen = New LabelGenerator
                        Else
                            Dim path As String = cdf.GetCdfPath
                            Throw New System.ArgumentException(("The " + name + " control’s display style in File '" + path + "' is currently set to '" + type + "'. It must be set to either Hyperlink, Label or Literal.Select Tools, Properties, select the " + name + " control from the tree on the left. Click Remove Properties to reset the properties of this control. Reselect the control, and click on the Display tab. Select the type as Hyperlink, Label or Literal. Click on the Binding tab and set the field."))
                        End If
                    Else
                        gen = New LabelGenerator
                    End If
                Case "SEARCHFILTER"
                    gen = New GenSearchFilter
                ' HTML and LITERAL share one writer.
                Case "LITERAL", "HTML"
                    gen = New LiteralGenerator
                Case "HYPERLINK"
                    gen = New HyperLinkGenerator
                Case "IMAGE"
                    gen = New ImageGenerator
                Case "LABEL"
                    gen = New LabelGenerator
                Case "TEXT"
                    gen = New TextContentWriter
                Case "RECORD"
                    gen = New GenRecord
                Case "TABLE"
                    gen = New NameEncoder
                Case "FIELDSTATISTIC"
                    gen = New LabelRenderer
                Case "TABLESTATISTIC"
                    gen = New LabelControlWriter
                Case "PAGINGCONTROL"
                    gen = New PaginationControlGenerator
                Case "SELECTION"
                    gen = New GenSelection
                Case "TEXTBOX"
                    gen = New TextBoxWriter
                Case "TABCONTAINER"
                    gen = New TabContainerRenderer
                Case "TABPANEL"
                    gen = New TabPanelWriter
                Case "UPDATEPANEL"
                    gen = New UpdatePanelWriter
                Case Else
                    ' Reached only if CreateComponent routes a tag that has no case here.
                    Throw New System.ArgumentException("Unknown GEN component type " & tagName)
            End Select
            ' Every branch above either assigns gen or throws, so Init always runs on a fresh
            ' generator before it is returned.
            gen.Init(parent, cdf)
            Return gen
        End Function

        ''' <summary>
        ''' An exception, such as the unsupported panel type error from CreateCompositeBlockPage,
        ''' reaches the caller, so the Build reports it.
        ''' </summary>
        Private Shared Function ParseGenDRoot(ByVal parent As System.Xml.XmlElement, ByVal cdf As ComponentDefinition) As ComponentCodeGenerator
            ' Throw with no operand rethrows the same exception with its stack trace intact, so
            ' this Try adds no handling of its own.
            Try
                Dim gen As ComponentCodeGenerator
                Dim name As String = GetAttributeValue(parent, "NAME")
                Dim tagName As Object = parent.LocalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                Select Case tagName
                    Case "ISDROOTELEMENT"
                        ' The root's own Type in the definition selects the page generator; for
                        ' example "Page" gives a ScriptManagerPageGenerator.
                        Dim lPageType As String = cdf.GetSelfAttribute("Type")
                        gen = CreateCompositeBlockPage(lPageType, cdf)
                        gen.Init(parent, cdf)
                    Case "USE", "MENU", "FOOTER", "PAGINATION", "HEADER", "RANGEFILTER", "SEARCH", "BUTTON"
                        ' A container tag whose NAME has no compositor is not an error: it gets an
                        ' EmptyControlWriter instead of a page generator.
                        If (cdf.IsCompositorExisting(name)) Then
                            Dim type As String = cdf.GetCompositorAttribute(name, "Type")
                            gen = CreateCompositeBlockPage(type, cdf)
                            gen.Init(parent, cdf)
                        Else
                            gen = New EmptyControlWriter
                            gen.Init(parent, cdf)
                        End If
                End Select
                ' The Select has no Case Else, so gen is set only for the tags listed;
                ' CreateComponent sends no other tags here.
                Return gen
            Catch ex As System.Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Compares the Type with ComponentType member names, which is what Enum.ToString returns,
        ''' and returns a new generator on each call: BlockPage and Page need a
        ''' ScriptManagerPageGenerator, ActionTable an EmptyPageGenerator, and the other listed
        ''' types the plain ComponentCodeGenerator.
        ''' </summary>
        Private Shared Function CreateCompositeBlockPage(ByVal type As String, ByVal cdf As ComponentDefinition) As ComponentCodeGenerator
            Dim id As String = type
            Select Case id
                Case ComponentType.BlockPage.ToString, ComponentType.Page.ToString
                    Return New ScriptManagerPageGenerator
                Case ComponentType.UserControl.ToString
                    Return New ComponentCodeGenerator
                Case ComponentType.Record.ToString
                    Return New ComponentCodeGenerator
                Case ComponentType.ActionTable.ToString
                    Return New EmptyPageGenerator
                Case ComponentType.ReportTable.ToString
                    Return New ComponentCodeGenerator
                Case ComponentType.TabContainerPage.ToString
                    Return New ComponentCodeGenerator
                Case ComponentType.CardPanel.ToString
                    Return New ComponentCodeGenerator
                Case ComponentType.Search.ToString
                    Return New ComponentCodeGenerator
                Case ComponentType.FilterPanel.ToString
                    Return New ComponentCodeGenerator
                Case ComponentType.Pagination.ToString
                    Return New ComponentCodeGenerator
                Case ComponentType.Button.ToString
                    Return New ComponentCodeGenerator
            End Select

            ' Any Type not matched above, including an empty one, ends here, with the definition's
            ' path in the message.
            Throw New System.ArgumentException(("Panel type " + type + " is not yet supported. Check file " + cdf.GetCdfPath))
        End Function

        ''' <summary>
        ''' Scans the attributes in order and returns the value of the first whose local name equals
        ''' name by an ordinal, case-sensitive match that ignores any prefix; if none matches, it
        ''' returns an empty string.
        ''' </summary>
        Private Shared Function GetAttributeValue(ByVal node As System.Xml.XmlElement, ByVal name As String) As String
            Dim attr As System.Xml.XmlAttribute
            Dim attrs As System.Xml.XmlAttributeCollection = node.Attributes
            For Each attr In attrs
                If attr.LocalName.Equals(name) Then
                    Return attr.Value
                End If
            Next
            Return ""
        End Function
    End Class
End Namespace
