' Models a designer page as an XML-serializable object graph: on/off flags for page regions, the
' region controls themselves, and arrays of menus, panels, buttons and third-party controls. A
' page comes from the parameterless constructor with its defaults, from a copy of a prototype
' page, or from a record set with a shared name dictionary; XmlSerializer turns it into and out of
' strings and files. The lookup helpers scan the Panels or Menus arrays one by one and return the
' first match. PageSearchControl and PageTotalControl are smaller serializable records, and each
' has its own field-by-field CopyFrom.
Imports GalvaVik.DesignerUI.Editing
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer

''' <summary>
''' This is the class which saves the structure related information about the Page.
''' </summary>
<System.Xml.Serialization.XmlRoot(Namespace:="", IsNullable:=True), System.Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class PageDefinition

    ''' <summary>
    ''' Backing fields for the serialized properties below; the XmlSerializer reaches them only
    ''' through those public properties.
    ''' </summary>
    Private selfField As SelfControl

    Private hasSkipNavigationLinkField As Boolean

    Private hasMenuField As Boolean

    ''' <summary>
    ''' Arrays stay Nothing until assigned, and the lookup methods treat Nothing as "no entries".
    ''' </summary>
    Private menusField() As MenuInfo

    Private hasHeaderField As Boolean

    Private headerField As HeaderFooterControl

    Private panelsField() As PanelControl

    Private hasFooterField As Boolean

    Private footerField As HeaderFooterControl

    Private pageButtonsField() As ButtonControl

    Private hasRecordPanelField As Boolean

    ''' <summary>
    ''' Layout name for child panels, set to "Stacked" by the parameterless constructor.
    ''' </summary>
    Private childPanelLayoutStyleField As String

    Private thirdPartiesField() As ThirdPartyControl

    ''' <summary>
    ''' Placeholder token that ReplaceTableName swaps for a real table name.
    ''' </summary>
    Public Const SUBST_TABLENAME As String = "{TABLE_NAME}"
    ''' <summary>
    ''' These strings are the same as the names of the matching Boolean properties on this class.
    ''' </summary>
    Public Const HAS_SKIPNAVIGLINK As String = "HasSkipNavigationLink"
    Public Const HAS_HEADER As String = "HasHeader"
    Public Const HAS_MENU As String = "HasMenu"
    Public Const HAS_FOOTER As String = "HasFooter"

    ''' <summary>
    ''' XmlSerializer builds objects through this constructor, so any element missing from the XML
    ''' keeps these defaults: every Has flag True except HasRecordPanel, and the "Stacked" layout
    ''' style.
    ''' </summary>
    Public Sub New()
        Me.hasSkipNavigationLinkField = True
        Me.hasMenuField = True
        Me.hasHeaderField = True
        Me.hasFooterField = True
        Me.hasRecordPanelField = False
        Me.childPanelLayoutStyleField = "Stacked"
    End Sub
    ''' <summary>
    ''' This constructor does not run the defaults above, so a Nothing prototype leaves every flag
    ''' False and ChildPanelLayoutStyle Nothing.
    ''' </summary>
    Public Sub New(pgproto As PageDefinition)
        CopyFrom(pgproto)
    End Sub

    ''' <summary>
    ''' Stores the shared name dictionary before the record-set overload of CopyFrom runs.
    ''' </summary>
    Friend Sub New(pageInfo As RecordSet, compDefinition As ComponentDefinition, MasterDictionary As Collections.Hashtable)
        SetUniqueNameList(MasterDictionary)
        CopyFrom(pageInfo, compDefinition)
    End Sub

    ''' <summary>
    ''' Backing field for LayoutDef, declared apart from the others but serialized the same way
    ''' through its property.
    ''' </summary>
    Private _layoutDef As LayoutDefinition
    ''' <summary>
    ''' Holds the caller's Hashtable reference itself, so changes made through either side are seen
    ''' by both.
    ''' </summary>
    Private uniqueNameList As Collections.Hashtable

    Public Property Self() As SelfControl
        Get
            Return Me.selfField
        End Get
        Set(ByVal value As SelfControl)
            Me.selfField = value
        End Set
    End Property

    Public Property HasSkipNavigationLink() As Boolean
        Get
            Return Me.hasSkipNavigationLinkField
        End Get
        Set(ByVal value As Boolean)
            Me.hasSkipNavigationLinkField = value
        End Set
    End Property

    Public Property HasMenu() As Boolean
        Get
            Return Me.hasMenuField
        End Get
        Set(ByVal value As Boolean)
            Me.hasMenuField = value
        End Set
    End Property

    ''' <summary>
    ''' The array is written as a Menus element holding one Menu element per entry, and IsNullable
    ''' False means a Nothing entry is left out rather than written as nil.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Menu", IsNullable:=False)> _
    Public Property Menus() As MenuInfo()
        Get
            Return Me.menusField
        End Get
        Set(ByVal value As MenuInfo())
            Me.menusField = value
        End Set
    End Property

    Public Property HasHeader() As Boolean
        Get
            Return Me.hasHeaderField
        End Get
        Set(ByVal value As Boolean)
            Me.hasHeaderField = value
        End Set
    End Property

    Public Property Header() As HeaderFooterControl
        Get
            Return Me.headerField
        End Get
        Set(ByVal value As HeaderFooterControl)
            Me.headerField = value
        End Set
    End Property

    ''' <summary>
    ''' Same array-wrapping scheme as Menus, with each entry written as a Panel element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Panel", IsNullable:=False)> _
    Public Property Panels() As PanelControl()
        Get
            Return Me.panelsField
        End Get
        Set(ByVal value As PanelControl())
            Me.panelsField = value
        End Set
    End Property

    Public Property HasFooter() As Boolean
        Get
            Return Me.hasFooterField
        End Get
        Set(ByVal value As Boolean)
            Me.hasFooterField = value
        End Set
    End Property

    Public Property Footer() As HeaderFooterControl
        Get
            Return Me.footerField
        End Get
        Set(ByVal value As HeaderFooterControl)
            Me.footerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("PageButton", IsNullable:=False)> _
    Public Property PageButtons() As ButtonControl()
        Get
            Return Me.pageButtonsField
        End Get
        Set(ByVal value As ButtonControl())
            Me.pageButtonsField = value
        End Set
    End Property

    Public Property HasRecordPanel() As Boolean
        Get
            Return Me.hasRecordPanelField
        End Get
        Set(ByVal value As Boolean)
            Me.hasRecordPanelField = value
        End Set
    End Property

    Public Property ChildPanelLayoutStyle() As String
        Get
            Return Me.childPanelLayoutStyleField
        End Get
        Set(ByVal value As String)
            Me.childPanelLayoutStyleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("ThirdParty", IsNullable:=False)> _
    Public Property ThirdParties() As ThirdPartyControl()
        Get
            Return Me.thirdPartiesField
        End Get
        Set(ByVal value As ThirdPartyControl())
            Me.thirdPartiesField = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the dictionary reference with no merging; passing Nothing clears it.
    ''' </summary>
    Public Sub SetUniqueNameList(MasterDictionary As Collections.Hashtable)
        uniqueNameList = MasterDictionary
    End Sub

    ''' <summary>
    ''' Returns the same reference that was stored, not a copy.
    ''' </summary>
    Friend Function GetUniqueNameList() As Collections.Hashtable
        Return uniqueNameList
    End Function

    ''' <summary>
    ''' Delegates to the four-argument overload, passing inputStr as both the first and second
    ''' arguments and the literal 1 as the third.
    ''' </summary>
    Public Function ResolveText(inputStr As String, Optional defaultToInputStr As Boolean = True) As String
        Return ResolveText(inputStr, inputStr, 1, defaultToInputStr)
    End Function

    ''' <summary>
    ''' Example: "Edit {TABLE_NAME}" with "Orders" gives "Edit Orders"; every occurrence of the
    ''' token is replaced.
    ''' </summary>
    Public Function ReplaceTableName(inputStr As String, tableName As String) As String
        ' Nothing, blank or token-free input is returned unchanged, so the call is harmless on any
        ' string.
        If (Not inputStr Is Nothing) AndAlso inputStr.Trim() <> "" AndAlso inputStr.IndexOf(PageDefinition.SUBST_TABLENAME) >= 0 Then
            Return inputStr.Replace(PageDefinition.SUBST_TABLENAME, tableName)
        End If
        Return inputStr
    End Function

    ''' <summary>
    ''' Deserializes the passed in string and creates a PageDefinition object out of it
    ''' </summary>
    ''' <param name="serializedPageDef">The input string</param>
    ''' <returns>The deserialized PageDefinition object</returns>
    Public Shared Function DeserializeFromXml(serializedPageDef As String) As PageDefinition
        Dim defType As Type
        Dim serializer As XmlSerializer
        Dim sr As StringReader
        defType = GetType(PageDefinition)

        ' A fresh serializer for the PageDefinition type is built on every call.
        serializer = New XmlSerializer(defType)
        sr = New StringReader(serializedPageDef)
        ' Assigning to the function name sets the return value; the Object from Deserialize is
        ' converted to PageDefinition on return.
        DeserializeFromXml = serializer.Deserialize(sr)
        sr.Close()
    End Function

    ''' <summary>
    ''' Deserializes the passed in file and converts it to an PageDefinition object
    ''' </summary>
    ''' <param name="file">Location of file on disk</param>
    ''' <returns>The deserialized PageDefinition object</returns>
    Public Shared Function LoadFromFile(file As FileInfo) As PageDefinition
        Dim defType As Type
        Dim serializer As XmlSerializer
        Dim sr As StreamReader
        defType = GetType(PageDefinition)

        serializer = New XmlSerializer(defType)
        ' Opens the file by its full path for reading; a missing file makes the StreamReader
        ' constructor throw before any deserializing starts.
        sr = New StreamReader(file.FullName)
        ' The Finally block closes the reader even when the XML cannot be deserialized, so the
        ' file handle is released before the exception propagates.
        Try
            LoadFromFile = serializer.Deserialize(sr)
        Finally
            sr.Close()
        End Try
    End Function

    ''' <summary>
    ''' Serialize an PageDefinition object into a file on the disk
    ''' </summary>
    ''' <param name="filePath">The location where the object needs to be saved</param>
    ''' <param name="objPageDefinition">The object to be saved</param>
    ''' <returns>True on success False otherwise</returns>
    Public Shared Function SaveToFile(filePath As String, objPageDefinition As PageDefinition) As Boolean
        Dim defType As Type
        Dim serializer As XmlSerializer
        Dim sw As StreamWriter

        ' The file is written only when this check returns True; otherwise the method returns
        ' False without touching the path.
        If MigrationHelpers.CheckIfSaveSuccess(filePath, False, True, "saved") Then
            defType = GetType(PageDefinition)
            serializer = New XmlSerializer(defType)
            ' StreamWriter with only a path overwrites any existing file instead of appending to
            ' it.
            sw = New StreamWriter(filePath)
            serializer.Serialize(sw, objPageDefinition)
            sw.Close()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Serialize an PageDefinition object in to a string
    ''' </summary>
    ''' <param name="objPageDefinition">The object to be serialized</param>
    ''' <returns>The serialized string</returns>
    Public Shared Function SerializeToXml(objPageDefinition As PageDefinition) As String
        Dim defType As Type
        Dim serializer As XmlSerializer
        Dim sw As StringWriter

        defType = GetType(PageDefinition)
        serializer = New XmlSerializer(defType)
        ' Because a StringWriter reports UTF-16 as its encoding, the XML declaration in the
        ' returned string names utf-16.
        sw = New StringWriter
        serializer.Serialize(sw, objPageDefinition)
        SerializeToXml = sw.ToString
        sw.Close()
    End Function

    Friend Sub CopyFrom(pgproto As PageDefinition)
        ' A Nothing prototype leaves this object exactly as it was.
        If IsNothing(pgproto) Then Exit Sub

        ' Self is always replaced with a new SelfControl, so it is never Nothing after the copy,
        ' even when the prototype's Self was.
        Self = New SelfControl()
        If Not IsNothing(pgproto.Self) Then
            Self.CopyFrom(pgproto.Self)
        End If

        Dim bSet As Boolean

        ' A Boolean passed to IsNothing is boxed and is never Nothing, so each of these flags is
        ' copied in every case.
        bSet = pgproto.HasRecordPanel
        If Not IsNothing(bSet) Then
            HasRecordPanel = bSet
        End If

        bSet = pgproto.HasSkipNavigationLink
        If Not IsNothing(bSet) Then
            HasSkipNavigationLink = bSet
        End If

        bSet = pgproto.HasHeader
        If Not IsNothing(bSet) Then
            HasHeader = bSet
        End If

        ' Header and Footer are cleared first and then rebuilt as new objects, so the copy never
        ' shares a header or footer instance with the prototype.
        Header = Nothing
        If Not IsNothing(pgproto.Header) Then
            Header = New HeaderFooterControl()
            Header.CopyFrom(pgproto.Header)
        End If

        bSet = pgproto.HasFooter
        If Not IsNothing(bSet) Then
            HasFooter = bSet
        End If

        Footer = Nothing
        If Not IsNothing(pgproto.Footer) Then
            Footer = New HeaderFooterControl()
            Footer.CopyFrom(pgproto.Footer)
        End If

        ' Menus ends up Nothing when the prototype has none or an empty array; otherwise each
        ' entry is a new MenuInfo filled by its own CopyFrom.
        Menus = Nothing

        If Not IsNothing(pgproto.Menus) AndAlso pgproto.Menus.Length <> 0 Then
            Menus = Array.CreateInstance(GetType(MenuInfo), pgproto.Menus.Length)
            For i As Integer = 0 To pgproto.Menus.Length - 1
                Menus(i) = New MenuInfo()
                Menus(i).CopyFrom(pgproto.Menus(i))
            Next
        End If

        ' Buttons and panels are not carried over from the prototype; both arrays are left
        ' Nothing.
        PageButtons = Nothing
        Panels = Nothing

    End Sub

    ''' <summary>
    ''' LayoutDef property is of the type LayoutDefinition.
    ''' </summary>
    <XmlElement("LayoutDef", IsNullable:=True)> _
    Public Property LayoutDef() As LayoutDefinition
        Get
            ' Nothing here is written as a LayoutDef element marked xsi:nil, because the element
            ' is declared nullable.
            Return _layoutDef
        End Get
        Set(ByVal Value As LayoutDefinition)
            _layoutDef = Value
        End Set


    End Property

    ''' <summary>
    ''' Linear scan of Panels for the first panel whose ID equals id; Nothing or empty Panels gives
    ''' False.
    ''' </summary>
    Public Function HasPanelWithId(id As Integer) As Boolean
        If IsNothing(Panels) Then Return False

        For Each panel As PanelControl In Panels
            If panel.ID = id Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same scan as HasPanelWithId, but it returns the matching panel itself, or Nothing when there
    ''' is none.
    ''' </summary>
    Public Function GetPanelById(id As Integer) As PanelControl
        If IsNothing(Panels) Then Return Nothing

        For Each panel As PanelControl In Panels
            If panel.ID = id Then
                Return panel
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' True when at least one panel has the given PanelsLocation value.
    ''' </summary>
    Public Function HasPanelAtLocation(location As PanelsLocationType) As Boolean
        If IsNothing(Panels) Then Return False

        For Each panel As PanelControl In Panels
            If panel.PanelsLocation = location Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetPanelAt(index As Integer) As PanelControl
        ' Bounds are checked before indexing, so a bad index returns Nothing instead of throwing;
        ' with three panels, index 3 or -1 returns Nothing and index 2 returns the last panel.
        If IsNothing(Panels) OrElse index < 0 OrElse index >= Panels.Length Then
            Return Nothing
        End If
        Return Panels(index)
    End Function

    ''' <summary>
    ''' Returns the first panel whose Name equals panelName by VB string equality; duplicates after
    ''' the first are never reached.
    ''' </summary>
    Public Function FindPanelByName(panelName As String) As PanelControl
        If IsNothing(Panels) Then Return Nothing

        For Each panel As PanelControl In Panels
            If panel.Name = panelName Then
                Return panel
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same first-match rule as FindPanelByName, applied to Menus.
    ''' </summary>
    Public Function FindMenuByName(menuName As String) As MenuInfo
        If IsNothing(Menus) Then Return Nothing

        For Each menu As MenuInfo In Menus
            If menu.Name = menuName Then
                Return menu
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' With no argument it looks for ID 1; apart from that it behaves like GetPanelById.
    ''' </summary>
    Public Function FirstPanelWithId(Optional id As Integer = 1) As PanelControl
        If IsNothing(Panels) OrElse Panels.Length = 0 Then Return Nothing

        For Each panel As PanelControl In Panels
            If panel.ID = id Then
                Return panel
            End If
        Next
        Return Nothing
    End Function


End Class


''' <summary>
''' Settings for a search control: the table and fields it searches, the button and text it uses,
''' its operator and case sensitivity, and where it sits under a parent.
''' </summary>
<System.Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class PageSearchControl

    ''' <summary>
    ''' String fields start empty and Operator starts as "Contains", so an object that is never
    ''' copied into still has usable values.
    ''' </summary>
    Private nameField As String = ""

    Private indexField As Integer = 0

    Private parentNameField As String = ""

    Private tableNameField As String = ""

    Private searchButtonNameField As String = ""

    Private searchForTextField As String = ""

    Private fieldsField() As String

    Private isCaseSensitiveField As Boolean = False

    Private operatorField As String = "Contains"

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return Me.indexField
        End Get
        Set(ByVal Value As Integer)
            Me.indexField = Value
        End Set
    End Property
    Public Property ParentName() As String
        Get
            Return Me.parentNameField
        End Get
        Set(ByVal value As String)
            Me.parentNameField = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return Me.tableNameField
        End Get
        Set(ByVal value As String)
            Me.tableNameField = value
        End Set
    End Property

    Public Property SearchButtonName() As String
        Get
            Return Me.searchButtonNameField
        End Get
        Set(ByVal value As String)
            Me.searchButtonNameField = value
        End Set
    End Property

    Public Property SearchForText() As String
        Get
            Return Me.searchForTextField
        End Get
        Set(ByVal value As String)
            Me.searchForTextField = value
        End Set
    End Property

    ''' <summary>
    ''' The search field names are written as Field elements inside a Fields wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Field", IsNullable:=False)> _
    Public Property Fields() As String()
        Get
            Return Me.fieldsField
        End Get
        Set(ByVal value As String())
            Me.fieldsField = value
        End Set
    End Property

    Public Property IsCaseSensitive() As Boolean
        Get
            Return Me.isCaseSensitiveField
        End Get
        Set(ByVal value As Boolean)
            Me.isCaseSensitiveField = value
        End Set
    End Property
    Public Property [Operator]() As String
        Get
            Return Me.operatorField
        End Get
        Set(ByVal value As String)
            Me.operatorField = value
        End Set
    End Property

    ''' <summary>
    ''' Copies values from the prototype; a Nothing prototype changes nothing.
    ''' </summary>
    Friend Sub CopyFrom(pgproto As PageSearchControl)
        If IsNothing(pgproto) Then Exit Sub

        Dim s As String
        Dim b As Boolean
        Dim flds() As String
        Dim i As Integer

        flds = pgproto.Fields
        If Not IsNothing(s) Then
            Me.Fields = flds
        End If


        ' Fields is rebuilt as a new array with the same strings, so changing an element of the
        ' prototype's array later does not reach this copy; an empty or Nothing source array
        ' leaves Fields Nothing.
        Fields = Nothing
        If Not IsNothing(pgproto.Fields) AndAlso (pgproto.Fields.Length > 0) Then
            Fields = Array.CreateInstance(GetType(String), pgproto.Fields.Length)
            For i = 0 To pgproto.Fields.Length - 1
                Fields(i) = pgproto.Fields(i)
            Next
        End If


        ' Index and IsCaseSensitive are value types, so the IsNothing checks pass and both are
        ' always copied.
        i = pgproto.Index
        If Not IsNothing(i) Then
            Me.Index = i
        End If
        b = pgproto.IsCaseSensitive
        If Not IsNothing(b) Then
            Me.IsCaseSensitive = b
        End If

        ' String values that are Nothing are skipped, so the target keeps its current value (the
        ' empty default, or "Contains" for Operator) rather than taking Nothing.
        s = pgproto.Name
        If Not IsNothing(s) Then
            Me.Name = s
        End If
        s = pgproto.Operator
        If Not IsNothing(s) Then
            Me.Operator = s
        End If
        s = pgproto.ParentName
        If Not IsNothing(s) Then
            Me.ParentName = s
        End If
        s = pgproto.SearchButtonName
        If Not IsNothing(s) Then
            Me.SearchButtonName = s
        End If
        s = pgproto.SearchForText
        If Not IsNothing(s) Then
            Me.SearchForText = s
        End If
        s = pgproto.TableName
        If Not IsNothing(s) Then
            Me.TableName = s
        End If

    End Sub

End Class

''' <summary>
''' Structure for Summary/Controls/PageTotal
''' </summary>
<System.Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class PageTotalControl

    ''' <summary>
    ''' All three fields start as empty strings.
    ''' </summary>
    Private fieldNameField As String = ""

    Private nameField As String = ""

    Private tableNameField As String = ""

    Public Property FieldName() As String
        Get
            Return Me.fieldNameField
        End Get
        Set(ByVal value As String)
            Me.fieldNameField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return Me.tableNameField
        End Get
        Set(ByVal value As String)
            Me.tableNameField = value
        End Set
    End Property

    ''' <summary>
    ''' Copies each string that is not Nothing from the prototype; Nothing strings leave the
    ''' target's current values in place.
    ''' </summary>
    Friend Sub CopyFrom(pgproto As PageTotalControl)
        If IsNothing(pgproto) Then Exit Sub

        Dim s As String

        s = pgproto.FieldName
        If Not IsNothing(s) Then
            Me.FieldName = s
        End If
        s = pgproto.Name
        If Not IsNothing(s) Then
            Me.Name = s
        End If
        s = pgproto.TableName
        If Not IsNothing(s) Then
            Me.TableName = s
        End If

    End Sub

End Class

End Namespace
