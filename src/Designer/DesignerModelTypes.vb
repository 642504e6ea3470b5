Imports System.Xml
Imports System.Xml.Serialization

Namespace Designer

    ''' <summary>
    ''' A page or panel template of a design theme, and the catalog of the button actions templates
    ''' offer. Templates sort by description, then by file path (DesignTemplateHelper sorts a theme's
    ''' templates with the first one as comparer).
    ''' </summary>
    Public Class ButtonActionCatalog
        Implements IComparer

        ''' <summary>
        ''' PanelTemplate.Item answers for each member of this enum, and AreAnyButtonsSupported
        ''' walks every member through Enum.GetValues. A member added here is therefore offered by
        ''' no panel until Item gets a Case for it.
        ''' </summary>
        <Global.System.Serializable(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
        Public Enum ButtonActionTypes
            ''' <summary>
            ''' No member has an explicit value, so declaration order sets the numbers. Inserting a
            ''' member mid-list shifts every later value.
            ''' </summary>
            AddButton
            CancelButton
            CopyButton
            DeleteButton
            DialogEditButton
            EditButton
            ExportButton
            ExportExcelButton
            NewButton
            OKButton
            RefreshButton
            PDFButton
            WordButton
            ResetButton
            SaveButton
            SaveAndNewButton
            ViewButton
            RowDeleteButton
            RowEditButton
            RowNewButton
            RowViewButton
            RowCopyButton
            AddRecordLink
            ImportButton
            RowExpandCollapseRowButton
            RowUpdatePanelsButton
        End Enum

        ''' <summary>
        ''' Both fields start as "" and both setters map Nothing to "", so FilePath and Description
        ''' never return Nothing.
        ''' </summary>
        Private m_FilePath As String = ""
        Private m_Description As String = ""

        Public Property FilePath() As String
            Get
                Return m_FilePath
            End Get
            Set(ByVal value As String)
                m_FilePath = If(value, "")
            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_Description
            End Get
            Set(ByVal value As String)
                m_Description = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' Any instance works as the comparer, because only the two arguments are read. An argument
        ''' that is not a ButtonActionCatalog throws InvalidCastException, and a Nothing argument
        ''' fails when its Description is read.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim a As ButtonActionCatalog = CType(x, ButtonActionCatalog)
            Dim b As ButtonActionCatalog = CType(y, ButtonActionCatalog)
            ' The comparison is ordinal and ignores case, so it gives the same order in every
            ' culture. For example, "Grid" and "grid" tie, and then file paths decide, putting
            ' "a.xml" before "b.xml".
            Dim result As Integer = String.Compare(a.Description, b.Description, StringComparison.OrdinalIgnoreCase)
            If result = 0 Then result = String.Compare(a.FilePath, b.FilePath, StringComparison.OrdinalIgnoreCase)
            Return result
        End Function

    End Class

    ''' <summary>
    ''' A panel template: what a panel of its PanelType ("Show Multiple Records", "Edit Multiple
    ''' Records", "Show One Record", "Edit One Record", "Add One Record") supports.
    ''' </summary>
    Partial Public Class PanelTemplate
        Inherits ButtonActionCatalog

        ''' <summary>
        ''' An empty PanelType matches neither suffix, so IsKnown is False. Every Supported property
        ''' and every Item answer is then False.
        ''' </summary>
        Private m_PanelType As String = ""

        Public Property PanelType() As String
            Get
                Return m_PanelType
            End Get
            Set(ByVal value As String)
                m_PanelType = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' This is a suffix test that ignores case. "Show Multiple Records" and "Edit Multiple
        ''' Records" are both table types, and the second one also counts as editing.
        ''' </summary>
        Private ReadOnly Property IsTable() As Boolean
            Get
                Return m_PanelType.EndsWith("Multiple Records", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>
        ''' This is a prefix test, so "Add One Record", "Edit One Record" and "Edit Multiple
        ''' Records" are editing types, while the two "Show" types are not.
        ''' </summary>
        Private ReadOnly Property IsEditing() As Boolean
            Get
                Return m_PanelType.StartsWith("Edit", StringComparison.OrdinalIgnoreCase) OrElse m_PanelType.StartsWith("Add", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>
        ''' Only the suffix is checked, so any text ending in "One Record" or "Multiple Records"
        ''' counts as known, whatever comes before it.
        ''' </summary>
        Private ReadOnly Property IsKnown() As Boolean
            Get
                Return IsTable OrElse m_PanelType.EndsWith("One Record", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>
        ''' Fields are offered for every known type, whether it shows one record or many.
        ''' </summary>
        Public ReadOnly Property AreFieldsSupported() As Boolean
            Get
                Return IsKnown
            End Get
        End Property

        ''' <summary>
        ''' Search, the two filter kinds, page totals and grand totals all follow IsTable. They are
        ''' offered only for the "Multiple Records" types.
        ''' </summary>
        Public ReadOnly Property IsSearchSupported() As Boolean
            Get
                Return IsTable
            End Get
        End Property

        Public ReadOnly Property AreAboveTableFiltersSupported() As Boolean
            Get
                Return IsTable
            End Get
        End Property

        Public ReadOnly Property AreAboveColumnFiltersSupported() As Boolean
            Get
                Return IsTable
            End Get
        End Property

        Public ReadOnly Property ArePageTotalsSupported() As Boolean
            Get
                Return IsTable
            End Get
        End Property

        Public ReadOnly Property AreGrandTotalsSupported() As Boolean
            Get
                Return IsTable
            End Get
        End Property

        ''' <summary>Child tables hang below a single record.</summary>
        Public ReadOnly Property AreChildTablesSupported() As Boolean
            Get
                ' Known but not a table means the type ends in "One Record", which covers Show,
                ' Edit and Add.
                Return IsKnown AndAlso Not IsTable
            End Get
        End Property

        ''' <summary>True when a panel of this type offers the button.</summary>
        Public Function Item(ByVal button As ButtonActionTypes) As Boolean
            ' An unknown panel type offers no button at all.
            If Not IsKnown Then Return False
            ' Worked cases: "Edit One Record" and "Add One Record" give Save and Cancel. "Show One
            ' Record" gives only OK. "Show Multiple Records" gives Add, New, Edit, Delete, Export
            ' and View. "Edit Multiple Records" gives Save, Cancel, Add, New, Edit, Delete and
            ' Export, but not View.
            Select Case button
                Case ButtonActionTypes.SaveButton, ButtonActionTypes.CancelButton
                    Return IsEditing
                Case ButtonActionTypes.OKButton
                    Return Not IsEditing AndAlso Not IsTable
                Case ButtonActionTypes.AddButton, ButtonActionTypes.NewButton, ButtonActionTypes.EditButton, ButtonActionTypes.DeleteButton, ButtonActionTypes.ExportButton
                    Return IsTable
                Case ButtonActionTypes.ViewButton
                    Return IsTable AndAlso Not IsEditing
            End Select
            ' Members without a Case, such as PDFButton or the Row buttons, return False for every
            ' panel type.
            Return False
        End Function

        ''' <summary>True when a panel of this type offers any button; the wizards ask it before their Buttons step.</summary>
        Public Function AreAnyButtonsSupported(ByVal isRecordWizard As Boolean) As Boolean
            ' This stops at the first member Item accepts. Each of the five known types accepts at
            ' least one button (see the cases in Item), so the result equals IsKnown.
            For Each button As ButtonActionTypes In [Enum].GetValues(GetType(ButtonActionTypes))
                If Item(button) Then Return True
            Next
            Return False
        End Function

    End Class

    ''' <summary>The named sections of a panel layout (DataLayout.Name).</summary>
    Public Enum SectionNameType
        ''' <summary>
        ''' GetLayoutSection and UpdateLayoutDefinition compare member.ToString() with
        ''' DataLayout.Name. Renaming a member therefore stops it matching sections already saved
        ''' under the old name.
        ''' </summary>
        None
        A
        B
        C
        D
        Body
        Button
        Footer
        Header
        Menu
        Panel
        RecCtrl
        SecRecCtrl
        TaSection
        TblCtrl
        TfSection
        ThSection
        ToggleSection
        TopSection
    End Enum

    ''' <summary>The layout of a panel: its named sections, each rows of cells holding markup.</summary>
    <Serializable(), XmlRoot("LayoutDefinition")> _
    Public Class LayoutDefinition

        ''' <summary>
        ''' This may be Nothing, for example on a LayoutDefinition that was never given a Layout.
        ''' Every method below checks for that before using it.
        ''' </summary>
        Private layoutField As DataLayout()

        ''' <summary>
        ''' Each section is written as its own repeated Layout element directly under the
        ''' LayoutDefinition root, with no wrapping element.
        ''' </summary>
        <XmlElement("Layout")> Public Property Layout() As DataLayout()
            Get
                Return layoutField
            End Get
            Set(ByVal value As DataLayout())
                layoutField = value
            End Set
        End Property

        ''' <summary>A new cell with the given markup.</summary>
        Public Shared Function CreateCell(ByVal value As String) As ColumnControl
            ' The cell gets no attributes; its markup becomes the text of its Cell element when
            ' serialized.
            Dim cell As New ColumnControl
            cell.Value = value
            Return cell
        End Function

        ''' <summary>The section of that name, or Nothing.</summary>
        Public Function GetLayoutSection(ByVal section As SectionNameType) As DataLayout
            If layoutField Is Nothing Then Return Nothing
            ' When two sections share a name, the first one in the array is returned.
            For Each region As DataLayout In layoutField
                If region.Name = section.ToString() Then Return region
            Next
            Return Nothing
        End Function

        ''' <summary>Takes the section of that name from previous in place of this layout's own one.</summary>
        Public Sub UpdateLayoutDefinition(ByVal previous As DataLayout(), ByVal section As SectionNameType)
            ' Nothing changes when either array is missing.
            If previous Is Nothing OrElse layoutField Is Nothing Then Return
            ' Each matching section from previous is stored into every same-named slot here. If
            ' previous holds two such sections, the later one ends up in the slots. A section
            ' absent from this layout is not added.
            For Each old As DataLayout In previous
                If old.Name <> section.ToString() Then Continue For
                For i As Integer = 0 To layoutField.Length - 1
                    ' The object itself is stored, so both arrays then hold the same DataLayout,
                    ' and a later edit to it shows in both.
                    If layoutField(i).Name = old.Name Then layoutField(i) = old
                Next
            Next
        End Sub

        ''' <summary>Every cell of every section, in order.</summary>
        Public Function GetAllCell() As ArrayList
            ' The result holds the layout's own ColumnControl objects. Changing a returned cell's
            ' Value changes the layout. Sections without rows and rows without cells are skipped.
            Dim cells As New ArrayList
            If layoutField Is Nothing Then Return cells
            For Each region As DataLayout In layoutField
                If region.Row Is Nothing Then Continue For
                For Each row As RowControl In region.Row
                    If row.Cell IsNot Nothing Then cells.AddRange(row.Cell)
                Next
            Next
            Return cells
        End Function

    End Class

    ''' <summary>
    ''' Name is written as an XML attribute, and each row as a repeated Row element.
    ''' </summary>
    <Serializable()> _
    Public Class DataLayout

        Private nameField As String
        Private rowField As RowControl()

        <XmlAttribute()> Public Property Name() As String
            Get
                Return nameField
            End Get
            Set(ByVal value As String)
                nameField = value
            End Set
        End Property

        <XmlElement("Row")> Public Property Row() As RowControl()
            Get
                Return rowField
            End Get
            Set(ByVal value As RowControl())
                rowField = value
            End Set
        End Property

        ''' <summary>The number of block rows of the section.</summary>
        Public Function GetNumOfBlockInRow() As Integer
            ' A section with no rows gives 0 rather than failing.
            If rowField Is Nothing Then Return 0
            Return rowField.Length
        End Function

    End Class

    ''' <summary>Holds the HTML attributes of a layout row or cell, written as its XML attributes.</summary>
    <Serializable()> _
    Public MustInherit Class LayoutItemAttributes

        ''' <summary>
        ''' XmlAnyAttribute collects every attribute of the Row or Cell element that has no property
        ''' of its own. This is how the HTML attributes are read back and written again.
        ''' </summary>
        Private anyAttrField As XmlAttribute()

        <XmlAnyAttribute()> Public Property AnyAttr() As XmlAttribute()
            Get
                Return anyAttrField
            End Get
            Set(ByVal value As XmlAttribute())
                anyAttrField = value
            End Set
        End Property

        Public Sub AddAttribute(ByVal name As String, ByVal value As String)
            ' Each attribute comes from a new XmlDocument. Adding a name that is already present
            ' appends a second attribute of that name; UpdateAttribute changes an existing one
            ' instead.
            Dim attr As XmlAttribute = New XmlDocument().CreateAttribute(name)
            attr.Value = value
            Dim list As New ArrayList
            If anyAttrField IsNot Nothing Then list.AddRange(anyAttrField)
            list.Add(attr)
            ' The array is rebuilt on every call, so adding n attributes copies the list n times.
            anyAttrField = CType(list.ToArray(GetType(XmlAttribute)), XmlAttribute())
        End Sub

        Public Sub AddAttribute(ByVal name As String, ByVal value As Integer)
            ' Formatting uses the invariant culture, so the written text does not depend on the
            ' current culture; -5 is always written "-5".
            AddAttribute(name, value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Sub

        ''' <summary>Changes the attribute's value; adds it when it is absent.</summary>
        Public Sub UpdateAttribute(ByVal name As String, ByVal value As String)
            ' Only the first attribute whose name equals the given one is changed, in place. When
            ' none matches, the attribute is appended.
            If anyAttrField IsNot Nothing Then
                For Each attr As XmlAttribute In anyAttrField
                    If attr.Name = name Then
                        attr.Value = value
                        Return
                    End If
                Next
            End If
            AddAttribute(name, value)
        End Sub

    End Class

    <Serializable()> _
    Public Class RowControl
        Inherits LayoutItemAttributes

        ''' <summary>
        ''' Each cell is written as a repeated Cell element inside its Row element.
        ''' </summary>
        Private cellField As ColumnControl()

        <XmlElement("Cell")> Public Property Cell() As ColumnControl()
            Get
                Return cellField
            End Get
            Set(ByVal value As ColumnControl())
                cellField = value
            End Set
        End Property

    End Class

    <Serializable()> _
    Public Class ColumnControl
        Inherits LayoutItemAttributes

        Private valueField As String

        ''' <summary>
        ''' XmlText stores the markup as the element's text. The serializer escapes it on write and
        ''' restores the same string on read.
        ''' </summary>
        <XmlText()> Public Property Value() As String
            Get
                Return valueField
            End Get
            Set(ByVal value As String)
                valueField = value
            End Set
        End Property

    End Class

    ''' <summary>A design theme as the options dialogs list it.</summary>
    Public Class ThemeProperties
        Private ReadOnly m_ThemeName As String
        Private ReadOnly m_ThemeImageURL As String
        Private ReadOnly m_Checked As Boolean

        ''' <summary>
        ''' DesignTemplateHelper.GetAvailableThemes builds these from the installed theme names. It
        ''' passes each theme's thumbnail path, and sets checked by comparing the name with the
        ''' selected theme without regard to case.
        ''' </summary>
        Friend Sub New(ByVal themeName As String, ByVal themeImageURL As String, ByVal checked As Boolean)
            m_ThemeName = themeName
            m_ThemeImageURL = themeImageURL
            m_Checked = checked
        End Sub

        Public ReadOnly Property ThemeName() As String
            Get
                Return m_ThemeName
            End Get
        End Property

        Public ReadOnly Property ThemeImageURL() As String
            Get
                Return m_ThemeImageURL
            End Get
        End Property

        ''' <summary>True for the theme currently chosen.</summary>
        Public ReadOnly Property Checked() As Boolean
            Get
                Return m_Checked
            End Get
        End Property
    End Class

    ''' <summary>One entry of the application menu: its text and the page it leads to.</summary>
    Public Class MenuProperties
        Private ReadOnly m_MenuText As String
        Private ReadOnly m_RedirectURL As String

        ''' <summary>
        ''' Both values are kept exactly as passed, and they cannot be changed afterwards.
        ''' </summary>
        Friend Sub New(ByVal menuText As String, ByVal redirectURL As String)
            m_MenuText = menuText
            m_RedirectURL = redirectURL
        End Sub

        Public ReadOnly Property MenuText() As String
            Get
                Return m_MenuText
            End Get
        End Property

        Public ReadOnly Property RedirectURL() As String
            Get
                Return m_RedirectURL
            End Get
        End Property
    End Class

    ''' <summary>A reserved word and the name it is written as instead (see ReservedWords).</summary>
    Public Class Word
        Private ReadOnly m_Name As String
        Private ReadOnly m_MapTo As String
        Private ReadOnly m_Prefix As String
        Private ReadOnly m_Suffix As String

        ''' <summary>
        ''' The four values are stored as passed; of these, only MapTo has a property here.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal mapTo As String, ByVal prefix As String, ByVal suffix As String)
            m_Name = name
            m_MapTo = mapTo
            m_Prefix = prefix
            m_Suffix = suffix
        End Sub

        Public ReadOnly Property MapTo() As String
            Get
                Return m_MapTo
            End Get
        End Property
    End Class

    ''' <summary>Comment markers of the languages code is generated in.</summary>
    Friend Class CodeGenUtils
        ''' <summary>
        ''' VB gets "'", and every other CodeLanguage value gets the C-style "//".
        ''' </summary>
        Friend Shared Function GetCommentPrefix(ByVal language As System.Management.CodeLanguage) As String
            If language = System.Management.CodeLanguage.VB Then Return "'"
            Return "//"
        End Function

        ''' <summary>
        ''' This follows the same rule as GetCommentPrefix: "'''" for VB and "///" for everything
        ''' else.
        ''' </summary>
        Friend Shared Function GetDocCommentPrefix(ByVal language As System.Management.CodeLanguage) As String
            If language = System.Management.CodeLanguage.VB Then Return "'''"
            Return "///"
        End Function
    End Class

End Namespace

Namespace Designer

    ''' <summary>The page template of a page being designed.</summary>
    Public Class PageTemplate
        Inherits ButtonActionCatalog
    End Class

End Namespace
