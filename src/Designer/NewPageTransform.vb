' Generates page output from a page definition and merges a regenerated component definition into
' an existing one. Generation saves the definition as a temporary XML file, then runs one of two
' compiled XSLT stylesheets on it. Initialize must run first: it loads the page stylesheet and the
' layout stylesheet into shared fields, which BuildFromXSL and BuildLayoutDef then use.
' BuildPageHtml first builds or merges panel layouts through CreateLayoutDefintion,
' GetLyoutDefForPanel and MergeLayoutDef, then transforms. BuildPageCBF skips the layout step and
' passes a path-derived key instead. UpdateCdf rewrites table-dependent children, removes deleted
' containers and their children, copies chosen settings through UpdateCDFComponent and
' UpdateAttributes, and adds new controls; every field is shared, and the argument list is
' replaced on each transform.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Xsl
Imports BaseClasses
Imports Cdf = GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.Editing

Namespace Designer
    ''' <summary>
    ''' This class performs the XSL Transformation on the page definition file to produce a final page file.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class NewPageTransform

        ''' <summary>
        ''' The chosen member's name is upper-cased and passed to the page stylesheet as
        ''' gOutputType, so Html is sent as "HTML" and Cbf as "CBF".
        ''' </summary>
        Friend Enum PageType
            Cbf
            Html
        End Enum
        Private Shared _schemaManager As Schema.ApplicationDataCache
        'Constants
#Region "Constants"
        Private Const RecordControl As String = "RecordControl"
        Private Const TableControl As String = "TableControl"
        ''' <summary>
        ''' TabContainer and TabPanel are compared with compositor Type values in UpdateCdf,
        ''' UpdateCDFComponent and UpdateAttributes, so they must match the type strings stored in
        ''' the component definition.
        ''' </summary>
        Private Const TabContainer As String = "TabContainer"
        Private Const TabPanel As String = "TabPanel"
        Private Const TABLE As String = "TABLE"
        Private Const RECORD As String = "RECORD"
#End Region
        'Common Envirnment Variables
        Private Shared _pageDef As PageDefinition
        ''' <summary>
        ''' Both compiled transforms stay Nothing until Initialize runs. Calling BuildFromXSL or
        ''' BuildLayoutDef before that fails when Transform is called on a missing object.
        ''' </summary>
        Private Shared _XSLTransform As XslCompiledTransform
        Private Shared _XSLLayoutTransform As XslCompiledTransform
        ''' <summary>
        ''' Replaced with a fresh list on every BuildFromXSL and BuildLayoutDef call, so it only
        ''' ever holds the parameters of the transform currently running.
        ''' </summary>
        Private Shared _XslArgs As XsltArgumentList
        ''' <summary>
        ''' The two True arguments are XsltSettings' enableDocumentFunction and enableScript, so
        ''' both stylesheets may use document() and embedded script blocks. The resolver is used to
        ''' resolve their includes and imports.
        ''' </summary>
        Private Shared _XSLSettings As New XsltSettings(True, True)
        Private Shared _XSLResolver As New XmlUrlResolver

        Friend Shared Sub Initialize()
            ' Returns early only when both transforms are already loaded. If either one is
            ' missing, both are rebuilt and reloaded.
            If IsNothing(_XSLTransform) = False AndAlso IsNothing(_XSLLayoutTransform) = False Then
                Exit Sub
            End If
            Dim enableTemplateInstrumentation As Boolean = False
            _XSLTransform = New XslCompiledTransform(enableTemplateInstrumentation)
            ' Measures only how long the page stylesheet takes to compile and writes it to the
            ' console in seconds. The timing has no effect on the loaded transform.
            Dim st As DateTime = DateTime.Now
            _XSLTransform.Load(SharedUtils.GetCombinedPath("PageTemplates", "", "Page.xsl"), _XSLSettings, _XSLResolver)
            Dim tm As TimeSpan = DateTime.Now.Subtract(st)
            Console.WriteLine("'''''''''''LOADED PAGE in" & tm.TotalSeconds.ToString & "SECONDS")


            ' The Boolean passed to XslCompiledTransform is its debug flag. False builds the
            ' layout stylesheet without debug information, the same as the page stylesheet above.
            enableTemplateInstrumentation = False
            _XSLLayoutTransform = New XslCompiledTransform(enableTemplateInstrumentation)
            ' The layout stylesheet lives in a separate template folder but is also named
            ' Page.xsl. It uses the same settings and resolver as the page stylesheet.
            _XSLLayoutTransform.Load(SharedUtils.GetCombinedPath("Layout Templates", "", "Page.xsl"), _XSLSettings, _XSLResolver)
        End Sub

        ''' <summary>
        ''' XSL Transform the page from the pageDefinition to the final html output.
        ''' </summary>
        ''' <param name="pgDef">page definition</param>
        ''' <param name="htmPath">the path to the .htm file for the page</param>
        ''' <param name="cdfPath">the path to the .cdf file for the page</param>
        ''' <returns>html text</returns>
        Friend Shared Function BuildPageHtml(ByVal pgDef As PageDefinition, ByVal htmPath As String, _
                                             ByVal cdfPath As String, ByVal schemaMan As Schema.ApplicationDataCache, _
                                             Optional ByVal pnlListForLayoutDef As Hashtable = Nothing) As String
            Dim result As String = ""
            ' Holds the temp folder path, not a file name. The file name Po.xml is joined to it
            ' below.
            Dim pageDefFilename As String = BaseClasses.Utils.FileUtils.GetWindowsTempFolder
            'The Version from AppInfoSettings should be used to update the Page.Self.Version
            Dim appVer As New Version(AppInfoSettings.Current.GetOptionString("Version", Nothing, ""))
            ' Parsing through Version normalises the option text before comparison; for example an
            ' option of "2.0" against a page version of "1.5" sets the page to "2.0". A value that
            ' cannot be parsed as a version makes the constructor throw before anything is saved.
            ' The page definition is changed in place, so the caller's object carries the new
            ' version.
            If Not pgDef.Self.Version.Equals(appVer.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                pgDef.Self.Version = appVer.ToString
            End If

            ' Runs before the save so that layouts built or merged for the panels and the page are
            ' part of the XML file the stylesheet receives.
            CreateLayoutDefintion(pgDef, schemaMan, pnlListForLayoutDef)

            ' Generate the intermediate Page.xml file
            Dim tmpPageDefFile As String = System.IO.Path.Combine(pageDefFilename, "Po.xml")
            ' The temp file name is fixed, so each build overwrites the previous intermediate
            ' file; the transform then reads this file by path.
            PageDefinition.SaveToFile(tmpPageDefFile, pgDef)
            Try
                Dim namingFns As NewPageTransformCodeGen = _
                    New NewPageTransformCodeGen(pgDef, schemaMan)
                ' HTML output gets an empty checksum parameter; only BuildPageCBF supplies a key.
                result = NewPageTransform.BuildFromXSL(tmpPageDefFile, NewPageTransform.PageType.Html, namingFns, "")
            Catch e As Exception
                ' Any failure from building or transforming reaches the caller, and no partial
                ' result is returned.
                Throw e
            Finally
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same save-and-transform path as BuildPageHtml, but no layout step runs, the output type
        ''' is Cbf, and a key derived from the page's display path is passed to the stylesheet as
        ''' gCheckSum.
        ''' </summary>
        Friend Shared Function BuildPageCBF(ByVal pgDef As PageDefinition, ByVal htmPath As String, _
                            ByVal cdfPath As String, ByVal schemaMan As Schema.ApplicationDataCache) As String
            Dim result As String = ""
            Dim pageDefFilename As String = BaseClasses.Utils.FileUtils.GetWindowsTempFolder
            'The Version from AppInfoSettings should be used to update the Page.Self.Version
            Dim appVer As New Version(AppInfoSettings.Current.GetOptionString("Version", Nothing, ""))
            If Not pgDef.Self.Version.Equals(appVer.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                pgDef.Self.Version = appVer.ToString
            End If

            ' Generate the intermediate Page.xml file
            Dim tmpPageDefFile As String = System.IO.Path.Combine(pageDefFilename, "Po.xml")
            PageDefinition.SaveToFile(tmpPageDefFile, pgDef)
            Try
                Dim contentStr As String = DesignerUtilities.ToDisplayPath(htmPath)
                ' The key is the display path's String.GetHashCode, a dash, and the path length.
                ' For example, a hash of -51234 and a 20-character path give "-51234-20".
                Dim key As String = CStr(contentStr.GetHashCode) & "-" & CStr(contentStr.Length)
                Dim namingFns As NewPageTransformCodeGen = _
                    New NewPageTransformCodeGen(pgDef, schemaMan)
                result = NewPageTransform.BuildFromXSL(tmpPageDefFile, NewPageTransform.PageType.Cbf, namingFns, key)
            Catch ex As Exception
                Throw ex
            Finally
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Merges component definition XML regenerated for the page (content) into the definition
        ''' stored at cdfPath and returns the merged XML. When controlName is set and that control's
        ''' table changed, its children's table and field references are rewritten first. Deleted
        ''' containers and their children are then removed, surviving compositors are updated by
        ''' type, and new ones are added.
        ''' </summary>
        Friend Shared Function UpdateCdf(ByVal cdfPath As String, ByVal origCdf As ComponentDefinitions.ComponentDefinition _
                        , ByVal content As String, ByVal controlName As String) As String
            ' With no existing file there is nothing to merge, so the new content is returned
            ' unchanged.
            If System.IO.File.Exists(cdfPath) = False Then
                Return content
            End If

            Dim origCdfPath As String = ""
            If IsNothing(origCdf) = False Then
                origCdfPath = origCdf.GetCdfPath
            End If
            ' The supplied definition is reused only when it was loaded from the same path.
            ' Otherwise the original is read again from cdfPath.
            If IsNothing(origCdf) OrElse (cdfPath <> origCdfPath) Then
                origCdf = New ComponentDefinitions.ComponentDefinition(cdfPath)
            End If
            Dim newCdf As New ComponentDefinitions.ComponentDefinition
            ' The object built by New is replaced by the one GetCompDefFromXMLStr returns.
            newCdf = newCdf.GetCompDefFromXMLStr(content)
            If Not controlName Is Nothing Then
                Dim origCag As ComponentDefinitions.ComponentAttributeGroup = Nothing
                Dim origTable As String = ""
                ' origTable is only read when the original definition has the control; otherwise
                ' it keeps its initial value and the table-change block below is skipped.
                If origCdf.IsCompositorExisting(controlName) Then
                    origCag = origCdf.GetCompositor(controlName)
                    origTable = origCag.GetAttribute("Table")
                End If
                Dim newCag As ComponentDefinitions.ComponentAttributeGroup = newCdf.GetCompositor(controlName)
                Dim newTable As String = ""
                If newCag IsNot Nothing Then
                    newTable = newCag.GetAttribute("Table")
                End If
                Dim lstControlNames As New ArrayList
                ' Children are rewritten only when the control's table has changed. An original
                ' with no table set skips this whole block, as does a table that is unchanged or
                ' a control the new definition no longer has.
                If newCag IsNot Nothing AndAlso origTable <> "" _
                    AndAlso origTable <> newTable Then

                    ' Each child of the original that also exists in the new definition is checked
                    ' for values that still refer to the old table.
                    For Each ag As DictionaryEntry In origCdf.subComponentAttributeGroups
                        Dim curCag As ComponentDefinitions.ComponentAttributeGroup = CType(ag.Value, ComponentDefinitions.ComponentAttributeGroup)
                        Dim insideCtrl As String = ""
                        If curCag.IsAttributePresent("InsideControl") Then
                            insideCtrl = curCag.GetAttribute("InsideControl")
                        End If
                        Dim gName As String = curCag.GetAttribute("Name")
                        'If cdf contains control then
                        If newCdf.IsCompositorExisting(gName) Then
                            ' Inside this block controlName is always set, so this test always
                            ' passes. With a named control, only children whose InsideControl is
                            ' that control are rewritten.
                            If IsNothing(controlName) = False Then
                                If controlName = "" Then 'when page is changed, then perform the action for all controls 
                                    'to get the fields from page which are not controls in panels
                                ElseIf insideCtrl <> controlName Then
                                    Continue For
                                End If
                            End If
                            Dim newCURCag As ComponentDefinitions.ComponentAttributeGroup = _
                                            newCdf.GetCompositor(gName)
                            Dim attributeModified As Boolean = False 'flag to indicate, attribute
                            'value is changed, and cdf needs to be updated.
                            Dim lstChanges As New ArrayList
                            ' Any attribute whose value equals the old table name takes the new
                            ' one; for example, with origTable "Orders" and newTable "Invoices",
                            ' an attribute holding "Orders" becomes "Invoices". Field and
                            ' InternalUse:Field attributes with other values take the new
                            ' definition's value for the same key.
                            For Each attributeEntry As DictionaryEntry In curCag.GetAttributes()
                                Dim attrValue As String = CStr(attributeEntry.Value)
                                If attrValue = origTable Then
                                    lstChanges.Add(New DictionaryEntry(attributeEntry.Key, newTable))
                                Else
                                    Select Case CStr(attributeEntry.Key)
                                        Case "Field", "InternalUse:Field"
                                            Dim pValue As String = newCURCag.GetAttribute(CStr(attributeEntry.Key))
                                            lstChanges.Add(New DictionaryEntry(attributeEntry.Key, pValue))
                                    End Select
                                End If
                            Next
                            ' Changes are applied only after the enumeration ends, because
                            ' updating attributes while GetAttributes is being enumerated could
                            ' change that collection mid-loop.
                            If lstChanges.Count > 0 Then
                                For Each attributeEntry As DictionaryEntry In lstChanges
                                    curCag.UpdateAttribute(CStr(attributeEntry.Key), CStr(attributeEntry.Value))
                                Next
                                attributeModified = True
                            End If
                            'Passthrough property..
                            For Each pt As DictionaryEntry In curCag.PassthroughList
                                Dim pVal As ComponentDefinitions.PassthroughValue = CType(pt.Value, ComponentDefinitions.PassthroughValue)
                                Dim pValue As String
                                ' The same old-to-new table swap as for attributes applies here.
                                ' Field values are copied only when the new compositor has that
                                ' property.
                                If pVal.Value = origTable Then
                                    pVal.Value = newTable
                                    attributeModified = True
                                Else
                                    Select Case CStr(pt.Key)
                                        Case "Field", "InternalUse:Field"
                                            If newCURCag.IsPropertyExists(CStr(pt.Key), False) Then
                                                pValue = newCURCag.GetProperty(CStr(pt.Key), False).Value
                                                pVal.Value = pValue
                                                attributeModified = True
                                            End If
                                        Case "RedirectURL"
                                            ' A RedirectURL is copied only for an ImageButton, and
                                            ' only when the new compositor defines it.
                                            If newCURCag.IsPropertyExists(CStr(pt.Key), False) Then
                                                Dim rValue As String = newCURCag.GetProperty(CStr(pt.Key), False).Value
                                                'Update only if hyperlink of imageButton type
                                                If curCag.IsAttributePresent("Type") _
                                                    AndAlso curCag.GetAttribute("Type") = "ImageButton" Then
                                                    pVal.Value = rValue
                                                    attributeModified = True
                                                End If
                                            End If
                                        Case Else 'nothing to update for others
                                    End Select
                                End If
                            Next
                            ' Records the name of each child that had at least one attribute or
                            ' passthrough value changed.
                            If attributeModified Then
                                lstControlNames.Add(gName)
                            End If
                        End If
                    Next
                    ' The control's own compositor is replaced only after its children have been
                    ' processed, so the loop above read the original entry.
                    origCdf.RemoveCompositor(controlName)
                    origCdf.AddCompositor(controlName, newCag)
                    lstControlNames.Add(newCag.GetAttribute("Name"))
                End If
            End If

            ' Collects the keys of Record, Table and Menu compositors in the original that the new
            ' definition no longer contains, so these are treated as deleted containers.
            Dim lstRecords As New ArrayList()
            For Each entry As DictionaryEntry In origCdf.subComponentAttributeGroups
                Dim curCag As ComponentDefinitions.ComponentAttributeGroup = CType(entry.Value, ComponentDefinitions.ComponentAttributeGroup)
                Dim ctrlType As String = curCag.GetAttribute("Type")
                Select Case ctrlType
                    Case "Record", "Table"
                        If newCdf.IsCompositorExisting(CStr(entry.Key)) = False Then
                            lstRecords.Add(entry.Key)
                        End If
                    Case "Menu"
                        If newCdf.IsCompositorExisting(CStr(entry.Key)) = False Then
                            lstRecords.Add(entry.Key)
                        End If
                End Select
            Next
            'Following loop collect those control which needs to updated
            Dim lstKeysToRemove As New ArrayList
            ' Finds children placed inside a deleted container that are also absent from the new
            ' definition. Removal is deferred until enumeration ends.
            For Each entry As DictionaryEntry In origCdf.subComponentAttributeGroups
                Dim recordCtrlPresent As Boolean = True
                Dim curCag As ComponentDefinitions.ComponentAttributeGroup = CType(entry.Value, ComponentDefinitions.ComponentAttributeGroup)
                Dim compType As String = curCag.GetAttribute("Type")
                Dim insideCtrl As String = ""
                If curCag.IsAttributePresent("InsideControl") Then
                    insideCtrl = curCag.GetAttribute("InsideControl")
                End If
                If IsNothing(controlName) = False Then
                    If controlName = "" Then 'when page is changed, then perform the action for all controls 
                        'to get the fields from page which are not controls in panels
                    ElseIf lstRecords.Contains(insideCtrl) = False Then
                        Continue For
                    End If
                End If
                ' A child is marked for removal only when it sits inside controlName and that
                ' control was deleted. For example, with "Rec1" deleted, a child "Fld1" inside
                ' "Rec1" and missing from the new definition is removed, while "Fld2" inside
                ' "Rec1" but still in the new definition is kept. HyperLink, Header, Footer and
                ' Menu children otherwise skip to the next entry.
                If insideCtrl = controlName AndAlso lstRecords.Contains(insideCtrl) Then
                    recordCtrlPresent = False
                Else
                    Select Case compType
                        Case "HyperLink", "Header", "Footer", "Menu"
                            Continue For
                        Case ""
                            'Control Attr can be "", and if Record Ctrl is also deleted from a panel
                    End Select
                End If
                If recordCtrlPresent = False AndAlso newCdf.IsCompositorExisting(CStr(entry.Key)) = False Then
                    lstKeysToRemove.Add(entry.Key)
                End If
            Next

            ' The deleted containers are removed along with their children. A key may be queued
            ' twice, which the existence check before removal tolerates.
            For Each rec As String In lstRecords
                lstKeysToRemove.Add(rec)
            Next
            For Each rKey As String In lstKeysToRemove
                'Remove Controls which needs to updated
                If origCdf.IsCompositorExisting(rKey) Then
                    origCdf.RemoveCompositor(rKey)
                End If
            Next
            ' Compositors present in both definitions are updated selectively, according to the
            ' new definition's type. Types not listed keep their original settings entirely.
            For Each entry As DictionaryEntry In origCdf.subComponentAttributeGroups
                If newCdf.IsCompositorExisting(CStr(entry.Key)) Then
                    Dim cnewCag As ComponentDefinitions.ComponentAttributeGroup = newCdf.GetCompositor(CStr(entry.Key))
                    Dim newType As String = cnewCag.GetAttribute("Type")
                    Select Case newType
                        Case "list all types to be updated here", "SearchFilter", "Table", "Record", "FieldSort", "Literal", "FieldValue", TabPanel, TabContainer, "Selection"
                            UpdateCDFComponent(origCdf, CStr(entry.Key), cnewCag)
                        Case Else
                    End Select
                End If
            Next
            ' Controls found only in the new definition are added using the new definition's
            ' compositor objects.
            For Each entry As DictionaryEntry In newCdf.subComponentAttributeGroups
                Dim cdfKey As String = CStr(entry.Key)
                If Not origCdf.IsCompositorExisting(cdfKey) Then
                    origCdf.AddCompositor(cdfKey, CType(entry.Value, ComponentDefinitions.ComponentAttributeGroup))
                End If
            Next
            origCdf = MigrationHelpers.RemoveUnregisteredCompositors(origCdf)
            ' The merged result takes its page definition reference from the new definition.
            Dim pageDefFilename As String = newCdf.GetPageDefinition
            origCdf.SetPageDefinition(pageDefFilename, True)
            ' Returns the merged definition as XML text; nothing is written to cdfPath here.
            Return origCdf.ToStrXml
        End Function
        ''' <summary>
        ''' This function updates the attributes of compositor in ORIG cdf by comaring 
        ''' the compositor from NEW CDF.
        ''' </summary>
        ''' <param name="origCdf"></param>
        ''' <param name="cName"></param>
        ''' <param name="newCag"></param>
        ''' <remarks></remarks>
        Private Shared Sub UpdateCDFComponent(ByVal origCdf As ComponentDefinitions.ComponentDefinition, _
                                           ByVal cName As String, _
                                           ByVal newCag As ComponentDefinitions.ComponentAttributeGroup)
            ' No change is made when the original has no compositor under this name.
            Dim origCag As ComponentDefinitions.ComponentAttributeGroup = origCdf.GetCompositor(cName)
            If IsNothing(origCag) Then
                Exit Sub
            End If
            Dim newCompo As String = newCag.GetAttribute("Type")
            Select Case newCompo
                ' Queries and the query definition are copied before the attributes. Types not
                ' listed here are left untouched.
                Case "Table", "Record"
                    'Update query first,  and then call UpdateAttributes
                    origCag.querys = newCag.querys
                    origCag.QueryDefinition = newCag.QueryDefinition
                    UpdateAttributes(newCompo, origCag, newCag)
                Case "SearchFilter", "FieldSort", "Literal", "FieldValue", "Selection"
                    UpdateAttributes(newCompo, origCag, newCag)
                Case TabPanel, TabContainer
                    UpdateAttributes(newCompo, origCag, newCag)
            End Select
        End Sub
        ''' <summary>
        ''' Updates attributes of the COMPONENT ATTRIBUTES of a paticular TYPE between CURRENT and NEW CDF.COMPONENT
        ''' </summary>
        ''' <param name="attrType"></param>
        ''' <param name="origCag"></param>
        ''' <param name="newCag"></param>
        ''' <remarks></remarks>
        Private Shared Sub UpdateAttributes(ByVal attrType As String, _
                                            ByRef origCag As ComponentDefinitions.ComponentAttributeGroup, ByRef newCag As ComponentDefinitions.ComponentAttributeGroup)
            ' For types other than FieldSort and Literal, nothing is copied unless the original's
            ' Type matches the new one; for example, an original "Record" whose new type is
            ' "Table" stays as it was. FieldSort and Literal skip this check because their case
            ' copies the Type itself.
            If Not attrType.Equals("FieldSort") AndAlso _
                Not attrType.Equals("Literal") AndAlso _
                attrType <> origCag.GetAttribute("Type") Then

                Exit Sub
            End If
            Dim pVal As ComponentDefinitions.PassthroughValue
            Select Case attrType
                ' For tables, the sort, page size, parent link and HideDataUntilSearched
                ' properties are copied only when the new compositor has them; otherwise the
                ' original values stay. Pagination properties and the InsideControl and
                ' InsideItemTemplate attributes mirror the new compositor and are removed when it
                ' lacks them.
                Case "Table"
                    If newCag.IsAttributePresent("Table") Then
                        origCag.UpdateAttribute("Table", newCag.GetAttribute("Table"))
                    End If
                    pVal = newCag.GetProperty("PageSize", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PageSize", pVal.GetRawValue, False)
                    End If
                    pVal = newCag.GetProperty("DataReaderSortBy", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("DataReaderSortBy", pVal.GetRawValue, False)
                    End If
                    pVal = newCag.GetProperty("DataReaderAlwaysSortBy", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("DataReaderAlwaysSortBy", pVal.GetRawValue, False)
                    End If

                    pVal = newCag.GetProperty("ParentIdField", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("ParentIdField", pVal.GetRawValue, False)
                    End If
                    pVal = newCag.GetProperty("ParentControlName", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("ParentControlName", pVal.GetRawValue, False)
                    End If
                    pVal = newCag.GetProperty("HideDataUntilSearched", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("HideDataUntilSearched", pVal.GetRawValue, False)
                    End If

                    'Pagination related properties
                    pVal = newCag.GetProperty("PaginationCurrentPage", True)
                    ' Pagination settings mirror the new compositor exactly, so one the designer
                    ' dropped is removed from the original instead of being kept.
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PaginationCurrentPage", pVal.GetRawValue, False)
                    Else
                        origCag.RemoveProperty("PaginationCurrentPage", False)
                    End If

                    pVal = newCag.GetProperty("PaginationTotalItems", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PaginationTotalItems", pVal.GetRawValue, False)
                    Else
                        origCag.RemoveProperty("PaginationTotalItems", False)
                    End If

                    pVal = newCag.GetProperty("PaginationTotalPages", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PaginationTotalPages", pVal.GetRawValue, False)
                    Else
                        origCag.RemoveProperty("PaginationTotalPages", False)
                    End If

                    pVal = newCag.GetProperty("PaginationPageSize", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PaginationPageSize", pVal.GetRawValue, False)
                    Else
                        origCag.RemoveProperty("PaginationPageSize", False)
                    End If

                    ' Placement attributes follow the new compositor, so a control moved out of a
                    ' container loses its InsideControl value.
                    If newCag.IsAttributePresent("InsideControl") Then
                        origCag.CreateOrUpdateAttribute("InsideControl", newCag.GetAttribute("InsideControl"))
                    ElseIf origCag.IsAttributePresent("InsideControl") Then
                        origCag.RemoveAttribute("InsideControl")
                    End If
                    If newCag.IsAttributePresent("InsideItemTemplate") Then
                        origCag.CreateOrUpdateAttribute("InsideItemTemplate", newCag.GetAttribute("InsideItemTemplate"))
                    ElseIf origCag.IsAttributePresent("InsideItemTemplate") Then
                        origCag.RemoveAttribute("InsideItemTemplate")
                    End If
                ' For records, InternalUse:DataSource and InternalUse:DataSourceArg are set when
                ' the new compositor has them and removed when it does not. Sort and search
                ' settings are copied only when present, while pagination and placement mirror the
                ' new compositor as they do for tables.
                Case "Record"
                    If newCag.IsAttributePresent("Table") Then
                        origCag.UpdateAttribute("Table", newCag.GetAttribute("Table"))
                    End If

                    If newCag.IsPropertyExists("InternalUse:DataSource", False) Then
                        origCag.CreateOrUpdatePassthroughAttribute("InternalUse:DataSource", _
                                            newCag.GetPropertyString("InternalUse:DataSource", False))
                    Else
                        origCag.RemoveProperty("InternalUse:DataSource", True)
                    End If

                    If newCag.IsPropertyExists("InternalUse:DataSourceArg", False) Then
                        origCag.CreateOrUpdatePassthroughAttribute("InternalUse:DataSourceArg", _
                                            newCag.GetPropertyString("InternalUse:DataSourceArg", False))
                    Else
                        origCag.RemoveProperty("InternalUse:DataSourceArg", True)
                    End If

                    pVal = newCag.GetProperty("DataReaderSortBy", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("DataReaderSortBy", pVal.GetRawValue, False)
                    End If
                    pVal = newCag.GetProperty("DataReaderAlwaysSortBy", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("DataReaderAlwaysSortBy", pVal.GetRawValue, False)
                    End If
                    pVal = newCag.GetProperty("HideDataUntilSearched", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("HideDataUntilSearched", pVal.GetRawValue, False)
                    End If

                    'Pagination related properties
                    pVal = newCag.GetProperty("PaginationCurrentPage", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PaginationCurrentPage", pVal.GetRawValue, False)
                    Else
                        origCag.RemoveProperty("PaginationCurrentPage", False)
                    End If

                    pVal = newCag.GetProperty("PaginationTotalItems", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PaginationTotalItems", pVal.GetRawValue, False)
                    Else
                        origCag.RemoveProperty("PaginationTotalItems", False)
                    End If

                    pVal = newCag.GetProperty("PaginationTotalPages", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PaginationTotalPages", pVal.GetRawValue, False)
                    Else
                        origCag.RemoveProperty("PaginationTotalPages", False)
                    End If

                    pVal = newCag.GetProperty("PaginationPageSize", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("PaginationPageSize", pVal.GetRawValue, False)
                    Else
                        origCag.RemoveProperty("PaginationPageSize", False)
                    End If

                    If newCag.IsAttributePresent("InsideControl") Then
                        origCag.CreateOrUpdateAttribute("InsideControl", newCag.GetAttribute("InsideControl"))
                    ElseIf origCag.IsAttributePresent("InsideControl") Then
                        origCag.RemoveAttribute("InsideControl")
                    End If
                    If newCag.IsAttributePresent("InsideItemTemplate") Then
                        origCag.CreateOrUpdateAttribute("InsideItemTemplate", newCag.GetAttribute("InsideItemTemplate"))
                    ElseIf origCag.IsAttributePresent("InsideItemTemplate") Then
                        origCag.RemoveAttribute("InsideItemTemplate")
                    End If
                ' Search filter settings are copied only when present and are never removed from
                ' the original.
                Case "SearchFilter"
                    pVal = newCag.GetProperty("CaseSensitive", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("CaseSensitive", pVal.GetRawValue, False)
                    End If
                    pVal = newCag.GetProperty("Fields", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("Fields", pVal.GetRawValue, False)
                    End If
                    pVal = newCag.GetProperty("FilterOperator", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("FilterOperator", pVal.GetRawValue, False)
                    End If
                ' Only the Type attribute is copied, which can change a FieldSort into a Literal
                ' or the reverse.
                Case "FieldSort", "Literal"
                    If newCag.IsAttributePresent("Type") Then
                        origCag.UpdateAttribute("Type", newCag.GetAttribute("Type"))
                    End If
                Case "FieldValue"
                    ' RedirectURL is updated only when both compositors already have it; it is
                    ' never added or removed here.
                    If newCag.IsPropertyExists("RedirectURL", False) AndAlso _
                        origCag.IsPropertyExists("RedirectURL", False) Then
                        origCag.CreateOrUpdatePassthroughAttribute("RedirectURL", newCag.GetPropertyString("RedirectURL", False))
                    End If
                ' Tab panels and containers take only their placement attributes from the new
                ' compositor.
                Case TabPanel, TabContainer
                    If newCag.IsAttributePresent("InsideControl") Then
                        origCag.CreateOrUpdateAttribute("InsideControl", newCag.GetAttribute("InsideControl"))
                    ElseIf origCag.IsAttributePresent("InsideControl") Then
                        origCag.RemoveAttribute("InsideControl")
                    End If
                    If newCag.IsAttributePresent("InsideItemTemplate") Then
                        origCag.CreateOrUpdateAttribute("InsideItemTemplate", newCag.GetAttribute("InsideItemTemplate"))
                    ElseIf origCag.IsAttributePresent("InsideItemTemplate") Then
                        origCag.RemoveAttribute("InsideItemTemplate")
                    End If
                ' onclick is copied when present and is kept in the original when the new
                ' compositor lacks it.
                Case "Selection"
                    pVal = newCag.GetProperty("onclick", True)
                    If Not IsNothing(pVal) Then
                        origCag.AddOrModifyProperty("onclick", pVal.GetRawValue, False)
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' This function executes XSLT of Page against CDF.XML and recieves ASPX/Cbf output file 
        ''' </summary>
        ''' <param name="pageDefFilename"></param>
        ''' <param name="outputType"></param>
        ''' <param name="namingFns"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function BuildFromXSL( _
            ByVal pageDefFilename As String, _
            ByVal outputType As PageType, _
            ByVal namingFns As NewPageTransformCodeGen, Optional ByVal checkSum As String = "") _
            As String

            Dim sw As New StringWriter
            'Create an XslArgumentList and a XslExtensions object to allow for extensions.
            _XslArgs = New XsltArgumentList

            ' Both parameters are added in the empty namespace, so the stylesheet declares them
            ' without a prefix. For example, PageType.Cbf arrives as "CBF".
            _XslArgs.AddParam("gOutputType", "", BaseClasses.Utils.StringUtils.InvariantUCase(outputType.ToString))
            _XslArgs.AddParam("gCheckSum", "", checkSum)
            ' Reads the input by file path and writes the result into the StringWriter, whose text
            ' is returned.
            _XSLTransform.Transform(pageDefFilename, _XslArgs, sw)

            Return sw.ToString

        End Function 'BuildFromXSL
#Region "LAYOUT_TRANSFORMATION"
        Private Shared Sub CreateLayoutDefintion(ByRef pageDef As PageDefinition, _
                                                    ByVal schema As Schema.ApplicationDataCache, _
                                                    Optional ByVal pnlListForLayoutDef As Hashtable = Nothing)
            ' For each panel, a new layout is generated when the panel has none or when its name
            ' is a key in pnlListForLayoutDef; the values in that table are never read. Other
            ' panels keep their layout. IsLayoutProforma is cleared for kept panels, and for
            ' regenerated ones only when a layout was produced.
            If pageDef Is Nothing Then Return
            'STEP 1 : Create Layout definiton for all Panels on the page.
            Dim pnl As PanelControl
            Dim lytDef As LayoutDefinition
            If Not IsNothing(pageDef.Panels) AndAlso pageDef.Panels.Length > 0 Then
                For Each pnl In pageDef.Panels
                    If IsNothing(pnl.LayoutDef) OrElse (Not IsNothing(pnlListForLayoutDef) AndAlso _
                        pnlListForLayoutDef.ContainsKey(pnl.Name)) Then
                        lytDef = GetLyoutDefForPanel(pnl, pageDef, schema)
                        If Not lytDef Is Nothing AndAlso Not pnl Is Nothing Then
                            MergeLayoutDef(pnl, lytDef, pageDef)
                            pnl.IsLayoutProforma = False
                        End If
                    Else
                        pnl.IsLayoutProforma = False
                    End If
                Next
            End If
            'If Page does not have any control directly, then Layout of Page 
            'should be generated independently.
            If pageDef.LayoutDef Is Nothing AndAlso Not pageDef.Panels Is Nothing AndAlso pageDef.Panels.Length > 0 Then
                ' A Nothing panel tells GetLyoutDefForPanel to save the whole page, not a single
                ' panel. The variable exists because the parameter is ByRef.
                Dim assignPnl As PanelControl = CType(Nothing, PanelControl)
                Dim pageLayout As LayoutDefinition = GetLyoutDefForPanel(assignPnl, pageDef, schema)
                pageDef.LayoutDef = pageLayout
            End If
        End Sub

        Friend Shared Function GetLyoutDefForPanel(ByRef pnl As PanelControl, ByVal pageDef As PageDefinition, _
                                                    ByVal schema As Schema.ApplicationDataCache) As LayoutDefinition
            ' Returns Nothing only when both the panel and the page are missing.
            If pnl Is Nothing AndAlso pageDef Is Nothing Then
                Return Nothing
            End If

            Try
                Dim tmpDir As String = BaseClasses.Utils.FileUtils.GetWindowsTempFolder()
                ' The temp file name is fixed, so each call overwrites the previous panel or page
                ' input.
                Dim tmpPanelDefFile As String = System.IO.Path.Combine(tmpDir, "tmp_pnlyt_601.xml")

                If Not pnl Is Nothing Then
                    Dim aType As Type = GetType(PanelControl)
                    Dim ser As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(aType)
                    ' The writer is closed before the transform reads the file; without Close,
                    ' buffered output might not yet be on disk.
                    Dim sw As New System.IO.StreamWriter(tmpPanelDefFile)
                    ser.Serialize(sw, pnl)
                    sw.Close()
                Else
                    PageDefinition.SaveToFile(tmpPanelDefFile, pageDef)
                End If


                Dim gen As New LayoutTransformCodeGen(pnl, pageDef, schema)
                Dim isRecPanel As Boolean = False
                If Not pnl Is Nothing Then
                    ' Only a panel whose type IsOneRecordPanel accepts is flagged as a record
                    ' panel; a page-level layout always passes False.
                    isRecPanel = DesignTemplateHelper.IsOneRecordPanel(pnl.PanelType)
                End If
                Dim result As String = BuildLayoutDef(tmpPanelDefFile, isRecPanel)
                Dim stringReader As New StringReader(result)
                Dim reader As New XmlTextReader(stringReader)
                ' With no resolver, no external DTD or entity named in the generated text is
                ' fetched while it is deserialized.
                reader.XmlResolver = Nothing
                Dim s As XmlSerializer = New XmlSerializer(GetType(LayoutDefinition))
                Dim lytDef As LayoutDefinition = CType(s.Deserialize(reader), LayoutDefinition)

                If Not lytDef Is Nothing AndAlso _
                    Not lytDef.Layout Is Nothing Then

                    ' Trims whitespace the stylesheet leaves around each cell value; for example,
                    ' "  Name " becomes "Name". Null values are skipped.
                    For Each dtht As DataLayout In lytDef.Layout
                        If Not dtht.Row Is Nothing Then
                            For Each rCtrl As RowControl In dtht.Row
                                If Not rCtrl.Cell Is Nothing Then
                                    For Each cCtrol As ColumnControl In rCtrl.Cell
                                        If Not cCtrol.Value Is Nothing Then
                                            cCtrol.Value = cCtrol.Value.Trim
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
                reader.Close()
                s = Nothing
                Return lytDef
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Installs a freshly generated layout on a panel. When the panel already has a layout,
        ''' child panels are first removed through MigrationHelpers, and sections of regions the
        ''' user has edited are passed from the previous layout to the new one.
        ''' </summary>
        Friend Shared Sub MergeLayoutDef(ByVal panel As PanelControl, ByVal lytDef As LayoutDefinition, ByVal pageDef As PageDefinition)
            ' A panel's first layout is simply assigned with no merging.
            If panel.LayoutDef Is Nothing Then
                panel.LayoutDef = lytDef
                Exit Sub
            End If
            MigrationHelpers.RemoveChildPanels(panel, pageDef)

            'find sections from tpage.
            If Not panel.EditedPanelRegions Is Nothing AndAlso panel.EditedPanelRegions.Length > 0 Then
                Dim prevLytDef As LayoutDefinition = panel.LayoutDef
                If Array.IndexOf(panel.EditedPanelRegions, EditedRegionsType.Button) >= 0 Then
                    lytDef.UpdateLayoutDefinition(prevLytDef.Layout, SectionNameType.Button)
                End If
                If Array.IndexOf(panel.EditedPanelRegions, EditedRegionsType.DataGrid) >= 0 Then
                    If DesignTemplateHelper.IsOneRecordPanel(panel.PanelType) Then
                        lytDef.UpdateLayoutDefinition(prevLytDef.Layout, SectionNameType.RecCtrl)
                    Else
                        lytDef.UpdateLayoutDefinition(prevLytDef.Layout, SectionNameType.RecCtrl)
                        lytDef.UpdateLayoutDefinition(prevLytDef.Layout, SectionNameType.TblCtrl)
                        lytDef.UpdateLayoutDefinition(prevLytDef.Layout, SectionNameType.SecRecCtrl)
                    End If
                End If
                If Array.IndexOf(panel.EditedPanelRegions, EditedRegionsType.SearchandFilter) >= 0 Then
                    lytDef.UpdateLayoutDefinition(prevLytDef.Layout, SectionNameType.TopSection)
                End If
            End If
            ' Regions that were not edited take the generated layout as it stands.
            panel.LayoutDef = lytDef
        End Sub 'MergeLayoutDef
        ''' <summary>
        ''' Runs the layout stylesheet on the saved panel or page file. Initialize must have loaded
        ''' it first.
        ''' </summary>
        Private Shared Function BuildLayoutDef(ByVal pnlFileName As String, ByVal isRecordPanel As Boolean) As String

            Dim sw As New StringWriter
            'Create an XslArgumentList and a XslExtensions object to allow for extensions.
            _XslArgs = New XsltArgumentList
            'This param isRecordPanel tells if the call is being made for an Pagelayout used for a Record Control
            'In this case, we donot want to create anay row > DetailRecCtrl row
            _XslArgs.AddParam("gIsRecordPanel", "", isRecordPanel)
            _XSLLayoutTransform.Transform(pnlFileName, _XslArgs, sw)

            Return sw.ToString

        End Function
#End Region
        ''' <summary>
        ''' Layout is a file path. The file is rewritten from its parsed form only when it may be
        ''' written and is otherwise left untouched.
        ''' </summary>
        Friend Shared Sub PrettyXMLWriter(ByVal Layout As String)
            Dim MyXmlDoc As XmlDocument
            ' The file is rewritten only when CheckIfSaveSuccess accepts it.
            If MigrationHelpers.CheckIfSaveSuccess(Layout, False, True, "saved") Then
                MyXmlDoc = New XmlDocument
                ' With no resolver, no external DTD or entity named in the file is fetched while
                ' parsing.
                MyXmlDoc.XmlResolver = Nothing
                ' Content is read through DesignerCache, not directly from disk. If it is not
                ' well-formed XML, LoadXml throws before anything is written, so the file is left
                ' unchanged.
                MyXmlDoc.LoadXml(DesignerCache.ReadCachedFile(Layout))
                SharedUtils.WriteXmlFile(Layout, MyXmlDoc)
            End If
        End Sub


    End Class 'NewPageTransform

End Namespace
