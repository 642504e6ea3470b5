' Shared helpers for the designer's binding screens test tag and command names against fixed lists
' and read or set combo box selections by item value. They also pick table compositors out of a
' component definition and rewrite its self event bindings. Name checks compare strings after
' passing both sides through InvariantLCase, and the EventTypes enum doubles as the list of
' built-in commands. Nothing here keeps state. Each method works only on its arguments and, for
' the last one, on the table data the application returns.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions


Namespace Designer

    ''' <summary>
    ''' In general, this will include static methods refactored from the Binder class
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BinderUtils

        ''' <summary>
        ''' this static event-type definition is intentionally not exclusive - 
        ''' a comprehensive list can be added for consistency, if needed.
        ''' GalvaVik.Designer.BinderUtils.EventTypes
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum EventTypes
            ''' <summary>
            ''' Custom is an enum member, but IsBuiltInCommand rejects it before scanning the names,
            ''' so it never counts as built-in. Every other member, including any added later, is
            ''' accepted there by name.
            ''' </summary>
            Custom

            ' table events
            AddRecord
            DataChanged
            DataReaderCreated
            DeleteRecord
            ExportData
            FilterData
            LogOut
            Redirect
            ResetData
            ResetFilters
            Search
            UpdateData
        End Enum

        ''' <summary>
        ''' Wraps the ComponentAttributeGroup constructor so callers get a compositor with the given
        ''' name and type and no other attributes set here.
        ''' </summary>
        Public Shared Function CreateDefaultCompositor(ByVal name As String, ByVal type As String) As ComponentDefinitions.ComponentAttributeGroup
            Return New ComponentAttributeGroup(name, type)
        End Function

        ''' <summary>
        '''   Static method that determines, by specific exclusion, if the given
        '''   tag type refers to a place which is not bindable through the property
        '''   editor.
        ''' </summary>
        ''' <remarks>refactored directly from the Binder class</remarks>
        Public Shared Function TagTypeIsBindable(ByVal tagTypeName As String) As Boolean
            ' Both the input and each excluded name pass through InvariantLCase, so matching is
            ' done on the normalized forms. For example "itemtemplate" and "ItemTemplate" both
            ' return False, while "Panel" returns True.
            Dim baddie As String = BaseClasses.Utils.StringUtils.InvariantLCase(tagTypeName)
            If baddie = BaseClasses.Utils.StringUtils.InvariantLCase("AlternatingItemTemplate") OrElse _
               baddie = BaseClasses.Utils.StringUtils.InvariantLCase("FooterTemplate") OrElse _
               baddie = BaseClasses.Utils.StringUtils.InvariantLCase("Group") OrElse _
               baddie = BaseClasses.Utils.StringUtils.InvariantLCase("HeaderTemplate") OrElse _
               baddie = BaseClasses.Utils.StringUtils.InvariantLCase("ItemTemplate") OrElse _
               baddie = BaseClasses.Utils.StringUtils.InvariantLCase("SeparatorTemplate") OrElse _
               baddie = BaseClasses.Utils.StringUtils.InvariantLCase("Page") Then
                ' Only the seven names listed above are excluded; anything else, including an
                ' empty name, is treated as bindable.
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        '''   Static method that encapsulates the code that extracts the Selected
        '''   Item from a combobox.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Function GetSelectedItemValue(ByVal comboList As ComboBox) As String
            If comboList.SelectedItem IsNot Nothing Then
                ' RichListItem is checked first, and any other selected item is cast to a web
                ' ListItem. With no selection the method returns Nothing rather than an empty
                ' string.
                If TypeOf (comboList.SelectedItem) Is RichListItem Then
                    Return CType(comboList.SelectedItem, RichListItem).Value
                Else
                    Return CType(comboList.SelectedItem, System.Web.UI.WebControls.ListItem).Value
                End If
            End If
            Return Nothing
        End Function

        Public Shared Sub SetSelectedItemValue(ByRef comboList As ComboBox, ByVal val As String, Optional ByVal itemTypeIsRichListItem As Boolean = False)
            ' The flag picks which item type the loop casts to, so it must match what the combo
            ' box holds. Items are scanned in order and the first whose Value equals val is
            ' selected; if none matches, the current selection is left as it was.
            If Not itemTypeIsRichListItem Then
                Dim index As Integer = 0
                For Each listItem As System.Web.UI.WebControls.ListItem In comboList.Items
                    If listItem.Value = val Then
                        ' index counts positions in Items, so a match on the third item sets
                        ' SelectedIndex to 2.
                        comboList.SelectedIndex = index
                        Return
                    End If
                    index += 1
                Next
            Else
                Dim index As Integer = 0
                For Each listItem As RichListItem In comboList.Items
                    If listItem.Value = val Then
                        comboList.SelectedIndex = index
                        Return
                    End If
                    index += 1
                Next
            End If
        End Sub

        ''' <summary>
        ''' Walks every attribute group of the definition and collects the keys of those whose Type
        ''' attribute is "Table". The list comes back empty rather than Nothing when none match.
        ''' </summary>
        Public Shared Function FindTableCompositorNames(ByVal cbf As ComponentDefinition) As ArrayList
            Dim compositorNames As ArrayList = New ArrayList()
            Dim de As DictionaryEntry
            For Each de In cbf.GetAttributeGroups()
                If (CType(de.Value, ComponentAttributeGroup).GetAttribute("Type") = "Table") Then
                    compositorNames.Add(de.Key)
                End If
            Next
            Return compositorNames
        End Function

        ''' <summary>
        ''' Replaces the definition's self event bindings with a copy that drops every pair whose
        ''' producer equals pName and whose consumer equals cName. Pairs that match on only one end
        ''' are kept.
        ''' </summary>
        Public Shared Sub DeleteEventBindingFromSelf(ByVal cbf As ComponentDefinition, ByVal pName As String, ByVal cName As String)
            'Note that if you're not binding to sources at design time then you want to do a fairly heavy handed delete here, eg
            'Remove all event bindings to this view-compositor.
            Dim bindList As ArrayList = CType(cbf.GetEventBindingsForSelf(), ArrayList)
            Dim pair As ComponentDefinitionTypes.ProducerConsumerPair

            'Remove current producer consumer pair...
            Dim newList As ArrayList = New ArrayList()
            For Each pair In bindList
                If pair.Producer.ToString <> pName OrElse pair.Consumer.ToString <> cName Then
                    ' Kept pairs are rebuilt from the string forms of their producer and consumer,
                    ' so the new list holds fresh pair objects.
                    newList.Add(New ComponentDefinitionTypes.ProducerConsumerPair(pair.Producer.ToString, pair.Consumer.ToString))
                End If
            Next

            ' The whole list is written back at once, so a matching pair stored twice is removed
            ' in both places.
            cbf.setEventBindingsInSelf(newList)
        End Sub

        ''' <summary>
        ''' Decides by name, after InvariantLCase on both sides, whether a command is one of the
        ''' EventTypes members other than Custom. For example "search" returns True, while "custom"
        ''' and "Print" return False.
        ''' </summary>
        Public Shared Function IsBuiltInCommand(ByVal commandName As String) As Boolean
            ' don't re-implement this in codebehind - put it here
            If BaseClasses.Utils.StringUtils.InvariantLCase(commandName) = BaseClasses.Utils.StringUtils.InvariantLCase("Custom") Then
                Return False
            End If

            Dim builtInCommands As String() = System.Enum.GetNames(GetType(BinderUtils.EventTypes))

            Dim ev As String
            For Each ev In builtInCommands
                If BaseClasses.Utils.StringUtils.InvariantLCase(ev) = BaseClasses.Utils.StringUtils.InvariantLCase(commandName) Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Maps a use type, compared after InvariantLCase, to the canonical compositor type
        ''' spelling, e.g. "menu" gives "Menu". "Any", "UserControl" and any unrecognized value all
        ''' give "UserControl", so every branch returns a non-empty name.
        ''' </summary>
        Public Shared Function ConvertUseTypeToCompositorType(ByVal useType As String) As String
            If BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("Any") Then
                Return "UserControl"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("Button") Then
                Return "Button"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("Footer") Then
                Return "Footer"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("Header") Then
                Return "Header"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("Menu") Then
                Return "Menu"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("Pagination") Then
                Return "Pagination"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("RangeFilter") Then
                Return "RangeFilter"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("Search") Then
                Return "Search"
            ElseIf BaseClasses.Utils.StringUtils.InvariantLCase(useType) = BaseClasses.Utils.StringUtils.InvariantLCase("UserControl") Then
                Return "UserControl"
            Else
                Return "UserControl"
            End If
        End Function


        Public Shared Function GetDBConnectionNameFromGivenTable(ByVal tableName As String) As String

            Dim connectionName As String
            ' Under Visual Basic string comparison Nothing equals "", so both an empty name and
            ' Nothing skip the lookup and return an empty string.
            If tableName <> "" Then
                Dim tableDef As SchemaManagement.XmlTableDefinition = ApplicationFunctions.GetTableData(tableName, False)

                connectionName = tableDef.ConnectionName
                Return connectionName
            End If

            Return ""
        End Function

    End Class

End Namespace
