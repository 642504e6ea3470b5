' Turns layout XML elements into ready ImlComponent objects for the code generator. The class is
' chosen from the element's tag and, where the component definition has a compositor entry under
' the element's NAME attribute, also from that entry's Type. GetImlComponent is the entry point.
' It sends panel-like tags to GetImlPanelComponent, which uses GetImlPanelHelper to map a
' ComponentType name to a panel class, and sends every other known tag to GetImlNonPanelComponent.
' Every non-Nothing result has already had InitializeState called with the same element and
' definition, so callers receive either an initialized object or an exception.
Imports System.Web.UI

Imports BaseClasses.Procedures.SiteApplicationProcedure

Imports GalvaVik.Globalization

Namespace Designer.CodeGenerator

    ''' <summary>
    ''' Holds no state; every member is Shared, so the factory is used without an instance.
    ''' </summary>
    Public Class ImlComponentFactory

        ''' <summary>
        ''' Tells whether a tag is one of the eight nested panel tags that GetImlComponent routes to
        ''' GetImlPanelComponent alongside the root element. The comparison goes through
        ''' InvariantUCase, so "footer" and "FOOTER" both return True. The five Case lines form a
        ''' single set: every listed name returns True and anything else falls through to False.
        ''' </summary>
        Public Shared Function IsUseTagOrAlias(ByVal genTagType As String) As Boolean
            Select Case BaseClasses.Utils.StringUtils.InvariantUCase(genTagType)
                Case "USE", "BUTTON", "FOOTER"
                    Return True
                Case "HEADER", "MENU"
                    Return True
                Case "PAGINATION"
                    Return True
                Case "RANGEFILTER", "SEARCH"
                    Return True
            End Select
            Return False
        End Function

        Public Shared Function GetImlComponent(ByVal layoutElement As System.Xml.XmlElement, _
                                                ByVal compDefinition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) _
                 As ImlComponent

            ' A missing element gives Nothing rather than an exception, so callers must check the
            ' result before using it.
            If IsNothing(layoutElement) Then
                Return Nothing
            End If
            Dim element As System.Xml.XmlElement = layoutElement
            Dim component As ImlComponent = Nothing

            ' Tag names are upper-cased with the invariant culture, so tag matching ignores case
            ' in the XML. Attribute names read later through GetAttributeValue are still matched
            ' exactly.
            Select Case CType(element.LocalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture), String)
                ' ISDROOTELEMENT is the layout's root and takes its panel type from the definition
                ' itself. The other eight tags are nested panels typed by their compositor entry.
                Case "ISDROOTELEMENT", "USE", "MENU", "HEADER", "FOOTER", "RANGEFILTER", "SEARCH", "PAGINATION", "BUTTON"
                    Return GetImlPanelComponent(layoutElement, compDefinition)

                Case "TEMPLATE", "INSERT", "GROUP", "CONTROL", "PUSHBUTTON", "LINKBUTTON", "IMAGEBUTTON", "FIELDVALUE", "CATEGORYFILTER", _
                    "FIELDFILTER", "FIELDLABEL", "SEARCHFILTER", "LITERAL", "HTML", "HYPERLINK", "IMAGE", "LABEL", "TEXT", "TEXTBOX", _
                    "RECORD", "TABLE", "FIELDSTATISTIC", "TABLESTATISTIC", "PAGINGCONTROL", "SELECTION", "RECORD"
                    Return GetImlNonPanelComponent(layoutElement, compDefinition)

                ' Any other tag still becomes a component, an ImlUnrecognized, so an unfamiliar
                ' element does not stop generation at this point.
                Case Else
                    component = New ImlUnrecognized
                    component.InitializeState(layoutElement, compDefinition)
                    Return component
            End Select

        End Function


        ''' <summary>
        ''' Builds a control-level component. The class comes from the tag, but for CONTROL,
        ''' CATEGORYFILTER, FIELDFILTER and FIELDLABEL the compositor Type, when present, refines or
        ''' replaces it; the other tags ignore typeVal. For example, a FIELDLABEL named Sort1 whose
        ''' compositor Type is FieldSort becomes an ImlFieldSort. One with no compositor entry
        ''' becomes an ImlLabelComponent, and one typed Button throws an ArgumentException.
        ''' </summary>
        Private Shared Function GetImlNonPanelComponent(ByVal layoutElement As System.Xml.XmlElement, _
                                                        ByVal compDefinition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) _
                 As ImlComponent

            Dim component As ImlComponent
            Dim typeVal As String

            Dim compName As String = ImlComponentFactory.GetAttributeValue(layoutElement, "NAME")
            ' An empty value here means no compositor entry; the typed cases below test Length > 0
            ' to fall back to their default class.
            typeVal = ""

            If compDefinition.IsCompositorExisting(compName) Then
                ' If there is already a compositor entry for this object, use the specified Component 
                ' Type instead of looking at the literal tag definition in the RLP file. 
                ' For example an INSERT tag may specify a derivative which is a Record, etc.
                typeVal = compDefinition.GetCompositorAttribute(compName, "Type")
            End If


            Dim element As System.Xml.XmlElement = layoutElement

            Select Case CType(element.LocalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture), String)
                Case "TEMPLATE"
                    component = New ImlTemplateComponent
                Case "INSERT"
                    component = New ImlInsertComponent
                Case "GROUP"
                    component = New ImlGroupComponent
                Case "CONTROL"
                    ' A CONTROL bound to a paging control or push button (a Pagination layout's) is one.
                    If typeVal = "PagingControl" Then
                        component = New ImlPagination
                    ElseIf typeVal = "PushButton" Then
                        component = New ImlPushButton
                    Else
                        ' Any other or missing Type, such as Header or Footer, gives the plain
                        ' container, whose RenderPrimaryTag handles Header, Footer and Pagination
                        ' layouts.
                        component = New ImlControlComponent
                    End If
                Case "PUSHBUTTON"
                    component = New ImlPushButton
                Case "LINKBUTTON"
                    component = New ImlLinkButton
                Case "IMAGEBUTTON"
                    component = New ImlImageButton
                Case "FIELDVALUE"
                    component = New ImlFieldValueComponent

                Case "CATEGORYFILTER"
                    ' With a compositor Type, only CategoryFilter or SubCategoryFilter is
                    ' accepted, and both produce the same class; any other Type throws.
                    If typeVal.Length > 0 Then
                        Select Case typeVal
                            Case ComponentDefinitions.Generated.ComponentType.SubCategoryFilter.ToString(), ComponentDefinitions.Generated.ComponentType.CategoryFilter.ToString()
                                component = New ImlCategoryFilter
                            Case Else
                                Throw New ArgumentException("Type " & typeVal & " is not supported for FieldFilter")
                        End Select
                    Else
                        component = New ImlCategoryFilter
                    End If

                Case "FIELDFILTER"
                    ' FieldFilter gives ImlFieldValueFilter, whose default base class is a
                    ' DropDownList, and DateFilter gives the text box with date selector. With no
                    ' compositor Type, the date filter is the default.
                    If typeVal.Length > 0 Then
                        Select Case typeVal
                            Case ComponentDefinitions.Generated.ComponentType.FieldFilter.ToString()
                                component = New ImlFieldValueFilter
                            Case ComponentDefinitions.Generated.ComponentType.DateFilter.ToString()
                                component = New ImlDateFieldValueFilter
                            Case Else
                                Throw New ArgumentException("Type " & typeVal & " is not supported for FieldFilter")
                        End Select
                    Else
                        component = New ImlDateFieldValueFilter
                    End If

                Case "FIELDLABEL"
                    If typeVal.Length > 0 Then
                        Select Case typeVal
                            Case ComponentDefinitions.Generated.ComponentType.Label.ToString()
                                component = New ImlLabelComponent
                            Case ComponentDefinitions.Generated.ComponentType.Literal.ToString()
                                component = New ImlLiteral
                            Case ComponentDefinitions.Generated.ComponentType.FieldSort.ToString()
                                component = New ImlFieldSort
                            Case Else
                                Throw New ArgumentException("Type " & typeVal & " is not supported for FieldLabel")
                        End Select
                    Else
                        component = New ImlLabelComponent
                    End If

                Case "SEARCHFILTER"
                    component = New ImlSearchFilter
                ' LITERAL and HTML tags share a single class.
                Case "LITERAL", "HTML"
                    component = New ImlLiteral
                Case "HYPERLINK"
                    component = New ImlHyperLink
                Case "IMAGE"
                    component = New ImlImageComponent
                Case "LABEL"
                    component = New ImlLabelComponent
                Case "TEXT"
                    component = New ImlText
                Case "RECORD"
                    component = New ImlRecordComponent
                Case "TABLE"
                    component = New ImlTableComponent
                Case "FIELDSTATISTIC"
                    component = New ImlFieldStatistic
                Case "TABLESTATISTIC"
                    component = New ImlTableStatistic
                Case "PAGINGCONTROL"
                    component = New ImlPagination
                Case "SELECTION"
                    component = New ImlSelection
                Case "TEXTBOX"
                    component = New ImlTextBoxComponent
                ' Cannot be reached while this Select and GetImlComponent's non-panel list name
                ' the same tags; it guards against a tag being added to one list but not the
                ' other.
                Case Else
                    Throw New ArgumentException("Unknown GEN component type " & element.LocalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture))
            End Select

            ' Every branch that did not throw reaches this single InitializeState call, with the
            ' original element and definition.
            component.InitializeState(layoutElement, compDefinition)

            Return component
        End Function

        ' Returns the component based on its type since it can be a Template, Page, or User control
        Private Shared Function GetImlPanelComponent(ByVal layoutElement As System.Xml.XmlElement, _
                                                ByVal compDefinition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) _
                 As ImlBasePanelComponent

            Dim panelImlComponent As ImlBasePanelComponent = Nothing
            ' An exception here, such as an unsupported panel type from GetImlPanelHelper or a
            ' failing InitializeState, reaches the caller, so the Build reports it.
            Try
                Dim rootElement As System.Xml.XmlElement = layoutElement
                Dim compName As String = ImlComponentFactory.GetAttributeValue(rootElement, "NAME")
                Dim element As System.Xml.XmlElement = layoutElement

                Select Case CType(element.LocalName.ToUpper(System.Globalization.CultureInfo.InvariantCulture), String)
                    Case "ISDROOTELEMENT"
                        ' The root's type comes from the definition's own Type attribute; for
                        ' example, Page yields an ImlPageComponent.
                        Dim typeVal As String = compDefinition.GetSelfAttribute("Type")
                        panelImlComponent = GetImlPanelHelper(typeVal, compDefinition)
                        panelImlComponent.InitializeState(layoutElement, compDefinition)

                    Case "USE", "MENU", "FOOTER", "PAGINATION", "HEADER", "RANGEFILTER", "SEARCH", "BUTTON"
                        Dim typeVal As String
                        ' A nested panel with a compositor under its NAME is typed by that entry.
                        ' Without one it becomes an ImlUnboundPanelComponent, so an unbound panel
                        ' produces a component instead of reaching GetImlPanelHelper's exception.
                        If compDefinition.IsCompositorExisting(compName) Then
                            typeVal = compDefinition.GetCompositorAttribute(compName, "Type")
                            panelImlComponent = GetImlPanelHelper(typeVal, compDefinition)
                            panelImlComponent.InitializeState(layoutElement, compDefinition)
                        Else
                            panelImlComponent = New ImlUnboundPanelComponent
                            panelImlComponent.InitializeState(layoutElement, compDefinition)
                        End If


                End Select
                ' Every tag that reaches this private method matches one of the two Cases, so the
                ' result has been set and initialized by this point.
                Return panelImlComponent
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Maps a ComponentType name, compared exactly against the enum member names, to a panel
        ''' class. Page and Menu have their own classes, and the eight other listed types share
        ''' ImlBasePanelComponent. Any other value throws, with the component definition file path
        ''' in the message so the offending file can be found.
        ''' </summary>
        Private Shared Function GetImlPanelHelper(ByVal panelType As String, ByVal compDef As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) _
                    As ImlBasePanelComponent

            Select Case panelType
                Case ComponentDefinitions.Generated.ComponentType.Page.ToString()
                    Return New ImlPageComponent

                Case ComponentDefinitions.Generated.ComponentType.UserControl.ToString()
                    Return New ImlBasePanelComponent

                Case ComponentDefinitions.Generated.ComponentType.Menu.ToString()
                    Return New ImlMenuComponent()

                Case ComponentDefinitions.Generated.ComponentType.Button.ToString()
                    Return New ImlBasePanelComponent

                Case ComponentDefinitions.Generated.ComponentType.Footer.ToString()
                    Return New ImlBasePanelComponent

                Case ComponentDefinitions.Generated.ComponentType.Pagination.ToString()
                    Return New ImlBasePanelComponent

                Case ComponentDefinitions.Generated.ComponentType.Header.ToString()
                    Return New ImlBasePanelComponent

                Case ComponentDefinitions.Generated.ComponentType.RangeFilter.ToString()
                    Return New ImlBasePanelComponent

                Case ComponentDefinitions.Generated.ComponentType.Search.ToString()
                    Return New ImlBasePanelComponent

                Case ComponentDefinitions.Generated.ComponentType.Table.ToString()
                    Return New ImlBasePanelComponent

                Case Else
                    Throw New ArgumentException("Panel type " & panelType & " is not yet supported. Check file " & compDef.GetCdfPath())
            End Select
        End Function

        ''' <summary>
        ''' Returns the value of the first attribute whose local name equals attrName exactly,
        ''' ignoring namespace and respecting case. Returns an empty string when there is no such
        ''' attribute.
        ''' </summary>
        Private Shared Function GetAttributeValue(ByVal layoutElement As System.Xml.XmlElement, _
                                                  ByVal attrName As String) As String

            Dim attr As System.Xml.XmlAttribute
            Dim attrs As System.Xml.XmlAttributeCollection = layoutElement.Attributes
            For Each attr In attrs
                If attr.LocalName.Equals(attrName) Then
                    Return attr.Value
                End If
            Next attr
            Return ""
        End Function
    End Class

End Namespace
