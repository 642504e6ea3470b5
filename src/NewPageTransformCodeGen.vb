' Supplies the helper functions used while turning a page definition into generated page markup.
' It answers questions about the page's panels, filters, menus, buttons and tables, rewrites
' markup fragments through an ASPX tag parser, and copies report template files next to the page.
' Panel processing keeps state: SetCurrentPanel marks a panel as processed and makes it current,
' ReturnToPanel goes back to one already processed, and GetCurrentPanel, which most panel queries
' use, checks the current panel, then the processed list, then the page's panel array.
' ConvertPanelToDelimiter must run for a layout cell before GetChildPanelNameFromList can find
' names there, and SetSearchFields and GetSearchFields pair up the same way through SearchField.
Imports System.IO
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema

''' <summary>
''' Its state accumulates across calls. Nothing in this class clears ProcessedPanelList,
''' LayoutChildPanelList or the enter-key flag, so they reflect every call made since construction.
''' </summary>
Public Class NewPageTransformCodeGen

#Region "Fields"

    ''' <summary>
    ''' This is the page whose panels, menus and layout every query reads. The panel lookups
    ''' dereference it, so it must be set before they are called.
    ''' </summary>
    Dim _pageDef As PageDefinition

    ''' <summary>
    ''' Schema cache used to look up table definitions by name in GetTableDirectoryName and
    ''' IsRightAligned.
    ''' </summary>
    Dim _schemaMgr As ApplicationDataCache

    ''' <summary>
    ''' Serialized XML of the page definition. The three-argument constructor supplies it, or
    ''' GetSeriliazedPageDefInst fills it on first use.
    ''' </summary>
    Dim _pageDefSerInst As String
    ''' <summary>
    ''' Assigning Nothing to an Integer stores 0.
    ''' </summary>
    Private _panelIndex As Integer = Nothing
    ''' <summary>
    ''' GetCurrentPanel checks this panel first. SetCurrentPanel and ReturnToPanel replace it.
    ''' </summary>
    Dim _currentPanel As PanelControl = Nothing
    ''' <summary>
    ''' Comma-terminated list built by SetSearchFields, e.g. "Name,City,", and emptied by
    ''' GetSearchFields.
    ''' </summary>
    Dim _searchField As String = ""
    Dim _isTabContainerSet As Boolean = False
    Dim _tabContainerHashTab As Hashtable
    ''' <summary>
    ''' Processed panels, keyed by the invariant upper-case name so that every lookup ignores case.
    ''' The constructor creates it.
    ''' </summary>
    Dim _processedPanelList As Hashtable = Nothing
    ''' <summary>
    ''' GetParentContainer returns this value, giving "" when it is unset.
    ''' </summary>
    Dim _currentContainer As String = ""


    Dim _aboveTableFilterCount As Integer = 0

    ''' <summary>
    ''' Maps ChildPanelKey strings to child panel names. ConvertPanelToDelimiter fills it and
    ''' GetChildPanelNameFromList reads it.
    ''' </summary>
    Dim _layoutChildPanelList As Hashtable


    ''' <summary>
    ''' Each constructor overwrites this, so Instance returns the most recently constructed object.
    ''' </summary>
    Private Shared _instance As NewPageTransformCodeGen
    ''' <summary>
    ''' Only SetGenerateEnterKeyCaptureBeginTagCreated changes this, and it only sets it to True, so
    ''' the flag stays True for the rest of the instance's life.
    ''' </summary>
    Private _isGenerateEnterKeyCaptureBeginTagCreated As Boolean = False

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The three tables are created here, so SetCurrentPanel, GetCurrentPanel and
    ''' ConvertPanelToDelimiter can call Contains and Add on them without null checks.
    ''' </summary>
    Friend Sub New(ByVal newPageDef As PageDefinition, ByVal SchemaManager As ApplicationDataCache)
        PageDef = newPageDef
        SchemaMgr = SchemaManager
        Me.ProcessedPanelList = New Hashtable
        Me.TabContainerHashTab = New Hashtable
        Me.LayoutChildPanelList = New Hashtable()
        ' Publishes this object through the shared Instance property, replacing any earlier one.
        _instance = Me
    End Sub

    ''' <summary>
    ''' Accepts a page definition that is already serialized. GetSeriliazedPageDefInst then returns
    ''' that string instead of serializing PageDef.
    ''' </summary>
    Friend Sub New(ByVal newPageDef As PageDefinition, ByVal SchemaManager As ApplicationDataCache, ByVal PageDefInst As String)
        Me.New(newPageDef, SchemaManager)
        ' Runs after the chained constructor, so the supplied string is in place before any other
        ' call.
        PageDefSerInst = PageDefInst
    End Sub

#End Region

#Region "Properites"

    Friend Property PageDef() As PageDefinition
        Get
            Return _pageDef
        End Get
        Set(ByVal Value As PageDefinition)
            _pageDef = Value
        End Set
    End Property

    Friend Property SchemaMgr() As ApplicationDataCache
        Get
            Return _schemaMgr
        End Get
        Set(ByVal Value As ApplicationDataCache)
            _schemaMgr = Value
        End Set
    End Property

    Public Property PageDefSerInst() As String
        Get
            Return _pageDefSerInst
        End Get
        Set(ByVal Value As String)
            _pageDefSerInst = Value
        End Set
    End Property


    Public Property PanelIndex() As Integer
        Get
            Return _panelIndex
        End Get
        Set(ByVal Value As Integer)
            _panelIndex = Value
        End Set
    End Property

    Friend Property CurrentPanel() As PanelControl
        Get
            Return _currentPanel
        End Get
        Set(ByVal Value As PanelControl)
            _currentPanel = Value
        End Set
    End Property

    ''' <summary>
    ''' Throws NullReferenceException while no panel has been made current.
    ''' </summary>
    Public Function GetCurrentPanelName() As String
        Return _currentPanel.Name
    End Function

    Public Property SearchField() As String
        Get
            Return _searchField
        End Get
        Set(ByVal Value As String)
            _searchField = Value
        End Set
    End Property

    Public Property IsTabContainerSet() As Boolean
        Get
            Return _isTabContainerSet
        End Get
        Set(ByVal Value As Boolean)
            _isTabContainerSet = Value
        End Set
    End Property

    Public Property TabContainerHashTab() As Hashtable
        Get
            Return _tabContainerHashTab
        End Get
        Set(ByVal Value As Hashtable)
            _tabContainerHashTab = Value
        End Set
    End Property

    Public Property ProcessedPanelList() As Hashtable
        Get
            Return _processedPanelList
        End Get
        Set(ByVal Value As Hashtable)
            _processedPanelList = Value
        End Set
    End Property

    Public Property CurrentContainer() As String
        Get
            Return _currentContainer
        End Get
        Set(ByVal Value As String)
            _currentContainer = Value
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property, so Me(pnl) reads it too. It counts the panel's filters whose
    ''' Format is AboveTable; for filters formatted AboveTable, None, AboveTable it gives 2.
    ''' </summary>
    Default Friend ReadOnly Property [AboveTableFilterCount](ByVal pnl As PanelControl) As Integer
        Get
            Dim Count As Integer = 0
            Dim fc As FilterControl
            ' A null panel, a missing filter array or an empty one all give 0.
            If (Not pnl Is Nothing AndAlso Not pnl.Filters Is Nothing AndAlso pnl.Filters.Length <> 0) Then
                'Loop through the filters in a current panel
                For Each fc In pnl.Filters
                    If fc.Format = FilterFormatType.AboveTable Then
                        Count = Count + 1
                    End If
                Next
            End If
            Return Count
        End Get
    End Property

    Public Property LayoutChildPanelList() As Hashtable
        Get
            Return _layoutChildPanelList
        End Get
        Set(ByVal Value As Hashtable)
            _layoutChildPanelList = Value
        End Set
    End Property

    Private Enum SelfAttributeName
        Name
        Type
        GenerateDirectory
        Layout
        DisplayName
        Description
    End Enum

#End Region

    ''' <summary>
    ''' Nothing until a constructor has run.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As NewPageTransformCodeGen
        Get
            Return _instance
        End Get
    End Property

    Public Function CurrentDateFormat() As String
        Return WizardHelpers.GetDateFormatScript()
    End Function

    ''' <summary>
    ''' Copies the shared PDF report template beside the page's layout file, once per button. The
    ''' layout path "Pages\Orders.html" loses its last four characters to become "Pages\Orders.",
    ''' then gains the button name, so button "Button1" gives "Pages\Orders.Button1.report".
    ''' </summary>
    Public Function CopyButtonSpecificReportsFile(ByVal button As String) As String
        Dim AppPath As String = ""
        Dim SourcePdfConfigPath As String = SharedUtils.GetCombinedPath("ProjectTemplates", _
        "Reports", "PDF.ButtonSpecific.report")
        If PageDef.Self IsNot Nothing Then
            AppPath = SharedUtils.GetApplicationPath(PageDef.Self.Layout, "")
        End If
        ' Only layout paths ending in ".html" get a copy. When PageDef.Self is Nothing, AppPath
        ' stays "" and nothing is copied.
        If (AppPath.EndsWith(".html")) Then
            Dim TargetPdfConfigPath As String = AppPath.Substring(0, AppPath.Length - 4) + button + ".report"
            ' An existing target is left alone, so later generation runs never overwrite a copy
            ' that has already been edited.
            If (File.Exists(SourcePdfConfigPath) And Not File.Exists(TargetPdfConfigPath)) Then
                File.Copy(SourcePdfConfigPath, TargetPdfConfigPath)
                ' File.Copy carries the template's attributes over to the copy, so the read-only
                ' flag is cleared on the new file.
                FileUtils.SetFileReadOnly(TargetPdfConfigPath, False)
            End If

        End If
        ' The result carries no text; the call is made for its file copy.
        Return ""

    End Function
    ''' <summary>
    ''' Works like CopyButtonSpecificReportsFile but with the Word template, so "Pages\Orders.html"
    ''' and "Button1" give "Pages\Orders.Button1.word".
    ''' </summary>
    Public Function CopyButtonSpecificWordReportsFile(ByVal button As String) As String
        Dim AppPath As String = ""
        Dim SourcePdfConfigPath As String = SharedUtils.GetCombinedPath("ProjectTemplates", _
        "Reports", "WordReport.ButtonSpecific.word")
        If PageDef.Self IsNot Nothing Then
            AppPath = SharedUtils.GetApplicationPath(PageDef.Self.Layout, "")
        End If
        If (AppPath.EndsWith(".html")) Then
            Dim TargetPdfConfigPath As String = AppPath.Substring(0, AppPath.Length - 4) + button + ".word"
            If (File.Exists(SourcePdfConfigPath) And Not File.Exists(TargetPdfConfigPath)) Then
                File.Copy(SourcePdfConfigPath, TargetPdfConfigPath)
                FileUtils.SetFileReadOnly(TargetPdfConfigPath, False)
            End If

        End If
        Return ""

    End Function

    ''' <summary>
    ''' Returns the separator placed between a panel name and a button name in the control name that
    ''' ProcessFilters passes to FindControl. Framework versions Two and Three give "$" and any
    ''' other gives ":", so "OrdersTable" and "Go" become "OrdersTable$Go" or "OrdersTable:Go".
    ''' </summary>
    Public Function GetEnterKeyBinder() As String

        Select Case AppInfoSettings.Current.GetFrameworkFromString

            Case DesignerSettings.WhichFrameworkVersion.Three
                Return "$"

            Case DesignerSettings.WhichFrameworkVersion.Two
                Return "$"

            Case Else
                Return ":"
        End Select

    End Function


    Public Function GetFieldLabelCount(ByVal panelName As String) As Integer
        Dim currentPnl As PanelControl
        currentPnl = GetCurrentPanel(panelName)
        ' An unknown panel or a panel with no labels gives 0.
        If (currentPnl IsNot Nothing AndAlso currentPnl.FieldLabels IsNot Nothing) Then
            Return currentPnl.FieldLabels.Length
        Else
            Return 0
        End If
    End Function

    Public Function GetFieldValueCount(ByVal panelName As String) As Integer
        Dim currentPnl As PanelControl
        currentPnl = GetCurrentPanel(panelName)
        ' An unknown panel or a panel with no values gives 0.
        If (currentPnl IsNot Nothing AndAlso currentPnl.FieldValues IsNot Nothing) Then
            Return currentPnl.FieldValues.Length
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns the count of the Alternation Row child Panels
    ''' </summary>
    ''' <param name="panelName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNumberOfAltRowChildPanel(ByVal panelName As String) As Integer
        Dim NumOfChildPanels As Integer = 0
        Dim currentPnl As PanelControl = GetCurrentPanel(panelName)
        Dim pnlControl As PanelControl
        For Each pnlControl In PageDef.Panels
            ' Counts every page panel placed inside the named panel at location AltRow. The named
            ' panel must exist, because its Name is read on every pass.
            If pnlControl.InsideControl = currentPnl.Name And pnlControl.PanelsLocation = PanelsLocationType.AltRow Then
                NumOfChildPanels = NumOfChildPanels + 1
            End If
        Next
        Return NumOfChildPanels
    End Function

    ''' <summary>
    ''' "AboveTable" counts only above-table filters through the default property, while "None"
    ''' returns the total of all the panel's filters, whatever their format. Any other string gives
    ''' 0.
    ''' </summary>
    Public Function GetFilterCount(ByVal filterformat As String, ByVal panelName As String) As Integer
        Dim currentPnl As PanelControl
        currentPnl = GetCurrentPanel(panelName)
        If (filterformat = FilterFormatType.AboveTable.ToString()) Then
            Return Me.AboveTableFilterCount(currentPnl)
        ElseIf (filterformat.ToString() = FilterFormatType.None.ToString() AndAlso currentPnl.Filters IsNot Nothing) Then
            Return currentPnl.Filters.Length
        Else
            Return 0
        End If
    End Function

#Region "Page Button EnterKey binder"

    ''' <summary>
    ''' Works like GetEnterKeyBinder but gives "$_" for versions Two and Three. Any other version
    ''' falls out of the Select and gets ":".
    ''' </summary>
    Public Function GetPageButtonEnterKeyBinder() As String
        Select Case AppInfoSettings.Current.GetFrameworkFromString

            Case DesignerSettings.WhichFrameworkVersion.Three
                Return "$_"
            Case DesignerSettings.WhichFrameworkVersion.Two
                Return "$_"
        End Select
        Return ":"

    End Function
#End Region

    ''' <summary>
    ''' Builds a comma-separated list of expression parts for the page title. A title without braces
    ''' is simply quoted, so Orders becomes "Orders", and a Nothing title gives "".
    ''' </summary>
    Public Function GetPageTitle(ByVal pageTitle As String) As String
        Dim result As String = ""
        Dim arr As New ArrayList
        If Not pageTitle Is Nothing Then
            'if pagetitle contains source control then generate resource label
            If pageTitle.Contains("{") Then
                ' Only the first "{" and the first "}" are used to split the title into parts.
                ' Any later braces stay inside one part.
                Dim startIndex As Int32 = pageTitle.IndexOf("{"c)
                Dim endindex As Int32 = pageTitle.IndexOf("}"c)
                ' If the brace is not at the start, the split is at the "{" and after the "}". For
                ' example "Orders {Title} List" becomes "Orders ", "{Title}" and " List".
                If startIndex > 0 Then
                    arr.Add(pageTitle.Substring(0, startIndex))
                    If endindex > startIndex Then
                        arr.Add(pageTitle.Substring(startIndex, endindex + 1 - startIndex))
                        If endindex + 1 < pageTitle.Length Then
                            arr.Add(pageTitle.Substring(endindex + 1))
                        End If
                    Else
                        arr.Add(pageTitle.Substring(startIndex, pageTitle.Length - startIndex))
                    End If
                Else
                    ' When the brace is at index 0, the parts are everything up to the first "}"
                    ' and the rest. "{Title} List" gives "{Title}" and " List", while "{Title}"
                    ' alone gives "{Title}" and an empty part that becomes "".
                    arr.Add(pageTitle.Substring(0, endindex + 1))
                    arr.Add(pageTitle.Substring(endindex + 1, pageTitle.Length - (endindex + 1)))
                End If


                ' A part starting with "{" loses its first and last characters and becomes a
                ' GetResourceValue call carrying the application name, while any other part
                ' becomes a quoted literal. "Orders {Title} List" in application "Shop" yields
                ' "Orders ",GetResourceValue("Title", "Shop")," List".
                If arr.Count > 0 Then
                    Dim commaRequired As Boolean = False
                    Dim currItem As String = ""
                    For Each currItem In arr
                        ' Every part after the first is preceded by a comma.
                        If commaRequired Then
                            result = result + ","
                        End If
                        If currItem.StartsWith("{") Then
                            Dim newItem As String
                            newItem = "GetResourceValue(""" + currItem.Substring(1, currItem.Length - 2) + """, """ + AppInfoSettings.Current.GetOptionString("Name", Nothing, "") + """)"
                            result = result + newItem
                            commaRequired = True
                        Else
                            Dim newItem As String
                            newItem = """" + currItem + """"
                            result = result + newItem
                            commaRequired = True
                        End If
                    Next
                End If
            Else
                result = """" + pageTitle + """"
            End If

        End If
        Return result
    End Function

    ''' <summary>
    ''' This is the same application name option that GetPageTitle passes to GetResourceValue.
    ''' </summary>
    Public Function GetCurrentAppName() As String
        Return AppInfoSettings.Current.GetOptionString("Name", Nothing, "")
    End Function

    Public Function GetPanelOptions(ByVal optionname As String) As String
        ' Needs a current panel, since CurrentPanel is dereferenced directly.
        Return CurrentPanel.GetPageOption(optionname).ToString()
    End Function
    ''' <summary>
    ''' Appends the field name to the list of search fields.
    ''' </summary>
    ''' <param name="fldName"></param>
    ''' <returns>returns success true</returns>
    ''' <remarks></remarks>
    Public Function SetSearchFields(ByVal fldName As String) As Boolean
        If Not (fldName Is Nothing) Then
            ' A Nothing name is skipped. Every other name is followed by a comma, including the
            ' last one.
            SearchField = SearchField + fldName + ","
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns the accumulated list without its trailing comma and clears it, so each list is read
    ''' once. After SetSearchFields("A") and SetSearchFields("B") it returns "A,B", and the next
    ''' call returns "".
    ''' </summary>
    Public Function GetSearchFields() As String

        If Not (SearchField Is Nothing) Then
            Dim SearchFieldList As String = SearchField
            SearchField = ""
            Return SearchFieldList.TrimEnd(","c)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' An unknown table gives "". Any failure is rethrown as a new exception whose message holds
    ''' the text of the inner exception, or of the caught one when it has none.
    ''' </summary>
    Public Function GetTableDirectoryName(ByVal TableName As String) As String
        Dim TableDirectoryName As String = Nothing

        Try
            Dim Table As GalvaVik.Designer.Schema.TableDefinition2 = SchemaMgr.GetTable(TableName)
            If Table IsNot Nothing Then
                TableDirectoryName = Checksums.GetTableDirectoryName(Table)
            Else
                TableDirectoryName = ""
            End If
        Catch e As System.Exception
            Throw New System.Exception("Failed to get the TableDirectory Name. " + If(e.InnerException, e).ToString)
        End Try
        Return TableDirectoryName

    End Function

    Public Function GetUIName(ByVal TableName As String) As String
        Return DesignerUtilities.FormatDisplayName(TableName)
    End Function


    Public Function IsNumeric(ByVal columnType As String) As Boolean
        If WizardHelpers.IsNumericFormat(columnType) Then
            Return True
        End If
        Return False
    End Function

    Public Function IsDate(ByVal columnType As String) As Boolean
        If WizardHelpers.IsDateFormat(columnType) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns true if the actionType is a Row Button
    ''' </summary>
    ''' <param name="ActionType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsRowButton(ByVal ActionType As String) As Boolean
        Return GalvaVik.DesignerUI.PageDesignerHelpers.IsRowButtonAction(ActionType)
    End Function
    ''' <summary>
    ''' Returns true if the actionType is a Panel Button
    ''' </summary>
    ''' <param name="ActionType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsPanelButton(ByVal ActionType As String) As Boolean
        Return GalvaVik.DesignerUI.PageDesignerHelpers.IsStandardButtonAction(ActionType)
    End Function


    ''' <summary>
    ''' When the current panel is of type "Edit Multiple Records", an empty field name is still
    ''' looked up; for any other current panel it returns False at once. A missing table gives
    ''' False, and True needs a justification of "right" in any letter case.
    ''' </summary>
    Public Function IsRightAligned(ByVal tableName As String, ByVal fieldName As String) As Boolean

        If CurrentPanel IsNot Nothing Then
            ' The empty branch lets this panel type fall through to the table lookup.
            If CurrentPanel.PanelType.Equals("Edit Multiple Records") Then

            ElseIf (fieldName = "") Then
                Return False
            End If
        End If

        Try
            Dim Table As GalvaVik.Designer.Schema.TableDefinition2 = SchemaMgr.GetTable(tableName)
            If Table Is Nothing Then
                Return False
            Else
                If (StringUtils.InvariantLCase(AppWizardUtils.GetJustification(Table, fieldName, SchemaMgr).ToString). _
                Equals("right")) Then
                    Return True
                End If
            End If
        Catch e As System.Exception
            ' The caught exception is not attached; only the field name is reported.
            Throw New System.Exception("Failed to get the Justification for in " + fieldName)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Replaces every occurrence of ToReplace. A null, empty or whitespace header gives "", as does
    ''' any failure of Replace, such as an empty or Nothing ToReplace.
    ''' </summary>
    Public Function ParsePanelHeaderText(ByVal HeaderText As String, ByVal ToReplace As String, ByVal ReplacingString As String) As String

        Try
            If Not HeaderText Is Nothing AndAlso Not HeaderText.Trim() = "" Then
                Return HeaderText.Replace(ToReplace, ReplacingString)
            End If

        Catch ex As Exception
            Return ""
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Makes the named panel current the first time only. A name already processed, a name not on
    ''' the page, or any exception returns False and leaves CurrentPanel unchanged, and names match
    ''' regardless of case.
    ''' </summary>
    Public Function SetCurrentPanel(ByVal panelName As String) As Boolean
        Dim i, Length As Integer
        Dim PanelObj As PanelControl

        Try
            If Me.ProcessedPanelList.Contains(StringUtils.InvariantUCase(panelName)) Then
                'Panel already Processed
                Return False
            Else

                Length = Me.PageDef.Panels.Length

                For i = 0 To Length - 1
                    PanelObj = CType(Me.PageDef.Panels.GetValue(i), PanelControl)

                    If (StringUtils.InvariantUCase(panelName).Equals(StringUtils.InvariantUCase(PanelObj.Name))) Then


                        ' The upper-cased key lets the Contains checks in ReturnToPanel,
                        ' IsPanelProcessed and GetCurrentPanel find the panel whatever case the
                        ' caller uses.
                        Me.ProcessedPanelList.Add(StringUtils.InvariantUCase(PanelObj.Name), PanelObj)
                        Me.CurrentPanel = PanelObj
                        Return True
                    End If

                Next
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Makes a panel taken earlier by SetCurrentPanel current again. It throws when the panel has
    ''' not been taken yet, and the "" result carries no text.
    ''' </summary>
    Public Function ReturnToPanel(ByVal panelName As String) As String

        If Me.ProcessedPanelList.Contains(StringUtils.InvariantUCase(panelName)) Then
            Me.CurrentPanel = CType(Me.ProcessedPanelList.Item(StringUtils.InvariantUCase(panelName)), PanelControl)
        Else
            Throw New System.Exception("Panel not render yet.")
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Performs the same test as IsPanelGeneratedYet.
    ''' </summary>
    Public Function IsPanelProcessed(ByVal panelName As String) As Boolean
        If Me.ProcessedPanelList.Contains(StringUtils.InvariantUCase(panelName)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gives "Tabbed" when no style is set; comparing a String with "= Nothing" is also True for
    ''' "". Without a PageDef it gives "".
    ''' </summary>
    Public Function GetChildPanelLayoutStyle() As String
        If Me.PageDef IsNot Nothing Then

            If Me.PageDef.ChildPanelLayoutStyle = Nothing Then
                Return "Tabbed"
            Else
                Return Me.PageDef.ChildPanelLayoutStyle
            End If
        End If
        Return ""
    End Function
#Region "Serialized Pagedef"
    ''' <summary>
    ''' The first call serializes PageDef and caches the text in PageDefSerInst. The CDATA wrapper
    ''' keeps the XML markup inside it from being parsed when the string is embedded in other XML.
    ''' </summary>
    Public Function GetSeriliazedPageDefInst() As String
        If PageDefSerInst Is Nothing Then
            PageDefSerInst = PageDefinition.SerializeToXml(PageDef)
        End If
        If Not PageDefSerInst Is Nothing Then
            Return "<![CDATA[" + PageDefSerInst + "]]>"
        Else
            Return ""
        End If
    End Function
#End Region
    ''' <summary>
    ''' Never returns Nothing.
    ''' </summary>
    Public Function GetParentContainer() As String
        If Not CurrentContainer Is Nothing Then
            Return CurrentContainer
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Paired with SetGenerateEnterKeyCaptureBeginTagCreated as a flag that can only be set. The
    ''' setter returns "", so its result adds no text.
    ''' </summary>
    Public Function IsGenerateEnterKeyCaptureBeginTagCreated() As Boolean
        Return Me._isGenerateEnterKeyCaptureBeginTagCreated
    End Function
    Public Function SetGenerateEnterKeyCaptureBeginTagCreated() As String
        Me._isGenerateEnterKeyCaptureBeginTagCreated = True

        Return ""
    End Function

    ''' <summary>
    ''' True when any panel whose first query prefix equals parentControlName sits at the given
    ''' location. panelsLocation must be an exact PanelsLocationType member name such as "AltRow",
    ''' or Enum.Parse throws ArgumentException; the parse only runs for panels that pass the two
    ''' earlier tests.
    ''' </summary>
    Public Function HasChildPanelIn(ByVal parentControlName As String, ByVal panelsLocation As String) As Boolean
        Dim pnl As PanelControl
        For Each pnl In PageDef.Panels
            If pnl.HasQueries() AndAlso pnl.GetFirstQueryPrefix() = parentControlName AndAlso pnl.PanelsLocation = CType([Enum].Parse(GetType(PanelsLocationType), panelsLocation), PanelsLocationType) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same match as HasChildPanelIn, but without the location test.
    ''' </summary>
    Public Function HasChildPanel(ByVal parentControlName As String) As Boolean
        Dim pnl As PanelControl
        For Each pnl In PageDef.Panels
            If pnl.HasQueries() AndAlso pnl.GetFirstQueryPrefix() = parentControlName Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetTabContainerName(ByVal controlName As String) As String
        Return PageDef.FindPanelByName(controlName).TabContainerName
    End Function

    ''' <summary>
    ''' A panel counts as driven when it has at least one query.
    ''' </summary>
    Public Function HasDriver(ByVal controlName As String) As Boolean
        Dim pnl As PanelControl = PageDef.FindPanelByName(controlName)
        If Not IsNothing(pnl.Querys) AndAlso pnl.Querys.Length > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function IsPanelGeneratedYet(ByVal controlName As String) As Boolean
        If Me.ProcessedPanelList.Contains(StringUtils.InvariantUCase(controlName)) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The driving control is the prefix of the right side of the panel's first query. A panel
    ''' without queries gives "".
    ''' </summary>
    Public Function GetDriverControlName(ByVal controlName As String) As String
        Dim pnl As PanelControl = PageDef.FindPanelByName(controlName)
        If Not IsNothing(pnl.Querys) AndAlso pnl.Querys.Length > 0 Then
            Return pnl.Querys(0).RightQueryContent.Prefix
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Upper-cases each Orientation, so any letter case matches. Returns True at the first vertical
    ''' menu, and no menus gives False.
    ''' </summary>
    Public Function HasVerticalMenu() As Boolean
        If PageDef.Menus IsNot Nothing Then
            Dim menu As MenuInfo
            For Each menu In PageDef.Menus
                If StringUtils.InvariantUCase(menu.Orientation).Equals("VERTICAL") Then
                    Return True
                End If
            Next
        Else
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Mirrors HasVerticalMenu for "HORIZONTAL".
    ''' </summary>
    Public Function HasHorizontalMenu() As Boolean
        If PageDef.Menus IsNot Nothing Then
            Dim menu As MenuInfo
            For Each menu In PageDef.Menus
                If StringUtils.InvariantUCase(menu.Orientation).Equals("HORIZONTAL") Then
                    Return True
                End If
            Next
        Else
            Return False
        End If
        Return False
    End Function

    Public Function GetString(ByVal input As String) As String
        Return input.ToString()
    End Function

    Public Function IsRecordPanel(ByVal panelType As String) As Boolean
        Return DesignTemplateHelper.IsOneRecordPanel(panelType)
    End Function

    ''' <summary>
    ''' Returns the Name attribute of the first FieldValue tag that has one. Parse errors are
    ''' swallowed, giving "" when nothing was read.
    ''' </summary>
    Public Function GetFieldValueName(ByVal fieldVal As String) As String
        Dim fieldName As String = ""
        Try
            Dim tags As ArrayList
            Dim aspxParser As New Parser.ASPXParser()
            aspxParser.Parse(fieldVal)
            tags = aspxParser.GetTagByName("FieldValue")
            Dim tag As Parser.Tag
            For Each tag In tags
                fieldName = tag.GetAttribute("Name")
                If Not IsNothing(fieldName) Then
                    Return fieldName
                End If
            Next
        Catch ex As Exception
        End Try
        Return fieldName
    End Function

    ''' <summary>
    ''' Replaces each named GEN:RECORD or GEN:TABLE tag at the current DOM level with an
    ''' ISD_PANEL_DELIMITER marker and records its name under the cell key, numbering in document
    ''' order from 0. For row "1", column "2" of "Main" holding tables A and B, it stores
    ''' "Main|1|2|0" for A and "Main|1|2|1" for B.
    ''' </summary>
    Public Function ConvertPanelToDelimiter(ByVal Value As String, ByVal controlName As String, ByVal ColumnIndex As String, ByVal RowIndex As String) As String
        Dim result As String = Value
        Dim tags As ArrayList
        Dim childIndex As Integer
        Dim aspxParser As Parser.ASPXParser
        Dim delimiterTag, tag As Parser.Tag
        Try
            aspxParser = New Parser.ASPXParser()
            aspxParser.Parse(Value)
            delimiterTag = aspxParser.ConvertToTag("ISD_PANEL_DELIMITER")
            tags = aspxParser.GenAndAspInCurrentDomLevel
            childIndex = 0
            For Each tag In tags
                If tag.Name.Equals("GEN:RECORD", StringComparison.InvariantCultureIgnoreCase) OrElse tag.Name.Equals("GEN:TABLE", StringComparison.InvariantCultureIgnoreCase) Then
                    If Not IsNothing(tag.GetAttribute("Name")) Then
                        ' The key is built by ChildPanelKey from the cell and the child number.
                        ' Hashtable.Add throws on a key that is already present, for example when
                        ' the same cell is converted twice.
                        LayoutChildPanelList.Add(ChildPanelKey(controlName, RowIndex, ColumnIndex, childIndex), tag.GetAttribute("Name"))
                        aspxParser.InsertAbove(tag.GetAttribute("Name"), "ISD_PANEL_DELIMITER")
                        aspxParser.Remove(tag, True)
                        ' The index advances only for named tags, so unnamed tags leave no gaps in
                        ' the numbering.
                        childIndex = childIndex + 1
                    End If
                End If
            Next
            result = aspxParser.ConvertToString()
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The LayoutChildPanelList key: controlName, RowIndex, ColumnIndex and child number joined by
    ''' "|". For example "Main" with row "1", column "2" and child 0 gives "Main|1|2|0".
    ''' </summary>
    Private Shared Function ChildPanelKey(ByVal controlName As String, ByVal RowIndex As String, ByVal ColumnIndex As String, ByVal index As Integer) As String
        Return controlName + "|" + RowIndex + "|" + ColumnIndex + "|" + CStr(index)
    End Function

    ''' <summary>
    ''' Parameter order is ColumnIndex before RowIndex, while the key holds the row first, so pass
    ''' the values in the same roles as for ConvertPanelToDelimiter. For the example there,
    ''' GetChildPanelNameFromList(1, "Main", "2", "1") returns "B".
    ''' </summary>
    Public Function GetChildPanelNameFromList(ByVal index As Integer, ByVal controlName As String, ByVal ColumnIndex As String, ByVal RowIndex As String) As String
        Try
            ' Builds the key with ChildPanelKey, as ConvertPanelToDelimiter does. A missing key
            ' or list gives "".
            If LayoutChildPanelList IsNot Nothing AndAlso LayoutChildPanelList.Count > 0 AndAlso LayoutChildPanelList.ContainsKey(ChildPanelKey(controlName, RowIndex, ColumnIndex, index)) Then
                Return CStr(LayoutChildPanelList(ChildPanelKey(controlName, RowIndex, ColumnIndex, index)))
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' True when the fragment contains a SEARCHFILTER tag; a parse failure gives False.
    ''' </summary>
    Public Function IsSearchFilter(ByVal Value As String) As Boolean
        Try
            Dim tags As ArrayList
            Dim aspxParser As New Parser.ASPXParser()
            aspxParser.Parse(Value)
            tags = aspxParser.GetTagByName("SEARCHFILTER")
            If tags.Count > 0 Then
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' True when the fragment contains a FIELDFILTER tag; a parse failure gives False.
    ''' </summary>
    Public Function IsDropDownFilter(ByVal Value As String) As Boolean
        Try
            Dim tags As ArrayList
            Dim aspxParser As New Parser.ASPXParser()
            aspxParser.Parse(Value)
            tags = aspxParser.GetTagByName("FIELDFILTER")
            If tags.Count > 0 Then
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' True when the fragment, turned into a tag, starts with "&lt;td" or "&lt;th" in any letter
    ''' case. Blank or unparsable input gives False, but Value must not be Nothing, because Trim
    ''' runs before the Try.
    ''' </summary>
    Public Function IsSurroundedWithHtmlTag(ByVal Value As String) As Boolean
        If Value.Trim() = "" Then
            Return False
        End If
        Try
            Dim tag As Parser.Tag
            Dim aspxParser As New Parser.ASPXParser()
            aspxParser.Parse(Value)
            tag = aspxParser.ConvertToTag(Value)
            If tag.Value.StartsWith("<td", StringComparison.InvariantCultureIgnoreCase) OrElse tag.Value.StartsWith("<th", StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Rewrites each FIELDFILTER tag that belongs to the panel into a div. The div holds enter-key
    ''' capture begin and end tags around the filter markup, followed by a theme button named after
    ''' the filter's above-column button; blank input gives "".
    ''' </summary>
    Public Function ProcessFilters(ByVal Value As String, ByVal panelName As String) As String
        If Value Is Nothing OrElse Value.Trim() = "" Then
            Return ""
        End If
        Dim aspxParser As New Parser.ASPXParser()
        aspxParser.Parse(Value.Trim())
        Dim result As String
        Dim tags As ArrayList
        Dim currentFilter As FilterControl
        Dim filterName As String
        Dim filterTag, buttonTag As Parser.Tag
        Dim buttonControlName, filterHtml As String
        Dim rangeTextTag, fromFilterTag, toFilterTag As Parser.Tag
        Try
            tags = aspxParser.GetTagByName("FIELDFILTER")
            For Each filterTag In tags
                filterName = filterTag.GetAttribute("Name")
                ' A FIELDFILTER tag matching none of the panel's filters is left as it is.
                currentFilter = GetFilter(filterName, panelName)
                If currentFilter IsNot Nothing Then
                    ' For example "OrdersTable$SearchButton" under framework version Two or Three.
                    buttonControlName = panelName + GetEnterKeyBinder() + currentFilter.AboveColumnFilterButtonName
                    filterHtml = "<Br><div class=""columnHeaderFilterPadding"">" + vbCrLf + "<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""" + _
                        buttonControlName + """)) %>" + vbCrLf + _
                        GetFilterText(filterTag.Value, currentFilter) + _
                        vbCrLf + "<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""" + _
                        buttonControlName + """)) %>" + vbCrLf + "<GEN:Button FILE=""../Shared/ThemeButton.html"" NAME=""" + _
                        currentFilter.AboveColumnFilterButtonName + _
                        """ />" + vbCrLf + "</div>"
                    ' The new markup is inserted above the tag found by name, and then the
                    ' original tag is removed.
                    aspxParser.InsertAbove(filterName, filterHtml)
                    aspxParser.Remove(filterTag, True)
                    ' The button, the from and to filters and the range label all reappear inside
                    ' the new div, so any separate tags carrying those ids are removed.
                    buttonTag = aspxParser.GetTagById(currentFilter.AboveColumnFilterButtonName)
                    If buttonTag IsNot Nothing Then
                        aspxParser.Remove(buttonTag, True)
                    End If
                    toFilterTag = aspxParser.GetTagById(currentFilter.ToFilterName)
                    If toFilterTag IsNot Nothing Then
                        aspxParser.Remove(toFilterTag, True)
                    End If
                    fromFilterTag = aspxParser.GetTagById(currentFilter.FromFilterName)
                    If fromFilterTag IsNot Nothing Then
                        aspxParser.Remove(fromFilterTag, True)
                    End If
                    rangeTextTag = aspxParser.GetTagById(currentFilter.RangeFilterText)
                    If rangeTextTag IsNot Nothing Then
                        aspxParser.Remove(rangeTextTag, True)
                    End If
                End If
            Next
            result = aspxParser.ConvertToString()
        Catch ex As Exception
            ' On failure it returns the parser's markup as it stands, which may hold some filters
            ' rewritten and others not.
            Return aspxParser.ConvertToString()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Matches filterName exactly, with case, against each filter's Name, FromFilterName or
    ''' ToFilterName, so either end of a range finds its filter. The panel must exist, since its
    ''' Filters property is read directly.
    ''' </summary>
    Friend Function GetFilter(ByVal filterName As String, ByVal panelName As String) As FilterControl
        Dim pnl As PanelControl = GetCurrentPanel(panelName)
        If pnl.Filters Is Nothing OrElse pnl.Filters.Length <= 0 Then
            Return Nothing
        End If
        Dim fc As FilterControl
        For Each fc In pnl.Filters
            If fc.Name.Equals(filterName) OrElse fc.FromFilterName.Equals(filterName) OrElse fc.ToFilterName.Equals(filterName) Then
                Return fc
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A range filter becomes its from field, its range label and its to field, separated by line
    ''' breaks. Any other filter keeps the incoming markup.
    ''' </summary>
    Friend Function GetFilterText(ByVal filterText As String, ByVal filter As FilterControl) As String
        If filter.IsRangeFilter Then
            filterText = "<GEN:FIELDFILTER NAME=""" + filter.FromFilterName + _
                """/><BR><span class=""rft""><GEN:LABEL NAME=""" + filter.RangeFilterText + _
                """/></span><BR><GEN:FIELDFILTER NAME=""" + filter.ToFilterName + """/>"
        End If
        Return filterText
    End Function

    ''' <summary>
    ''' Gives False when the panel already lists a container of this name, ignoring case. It gives
    ''' True otherwise, including for an unknown panel.
    ''' </summary>
    Public Function ShouldGenerateTabContainer(ByVal TabContainer As String, ByVal panelName As String) As Boolean
        Dim pnl As PanelControl = GetCurrentPanel(panelName)
        If pnl IsNot Nothing AndAlso pnl.TabContainersList IsNot Nothing AndAlso pnl.TabContainersList.Length > 0 Then
            Dim container As GalvaVik.Designer.TabContainer
            For Each container In pnl.TabContainersList
                If container.Name.Equals(TabContainer, StringComparison.InvariantCultureIgnoreCase) Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' A Nothing string gives False. String.Contains compares ordinally, so the match is
    ''' case-sensitive.
    ''' </summary>
    Public Function Contains(ByVal toBeVerified As String, ByVal against As String) As Boolean
        If toBeVerified Is Nothing Then
            Return False
        End If
        Return toBeVerified.Contains(against)
    End Function

    ''' <summary>
    ''' True at the first non-blank cell in any row of the region named LayoutRegion. A missing
    ''' panel or layout, or any exception, gives False.
    ''' </summary>
    Public Function HasRowCellContent(ByVal LayoutRegion As String, ByVal panelName As String) As Boolean
        Dim pnl As PanelControl
        Dim layoutDef As LayoutDefinition
        Dim region As DataLayout
        Dim row As RowControl
        Dim cell As ColumnControl
        Try
            pnl = GetCurrentPanel(panelName)
            If pnl IsNot Nothing AndAlso pnl.LayoutDef IsNot Nothing Then
                layoutDef = pnl.LayoutDef
                For Each region In layoutDef.Layout
                    If region.Name = LayoutRegion AndAlso region.Row IsNot Nothing Then
                        For Each row In region.Row
                            If row.Cell IsNot Nothing Then
                                For Each cell In row.Cell
                                    If cell.Value IsNot Nothing AndAlso cell.Value.Trim() <> "" Then
                                        Return True
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Looks for the panel in three places in turn: the current panel with case ignored, the
    ''' processed list by upper-case key, then the page's panel array. It returns Nothing when none
    ''' matches, and unlike SetCurrentPanel it neither marks the panel as processed nor makes it
    ''' current.
    ''' </summary>
    Friend Function GetCurrentPanel(ByVal panelName As String) As PanelControl
        If CurrentPanel IsNot Nothing AndAlso CurrentPanel.Name.Equals(panelName, StringComparison.InvariantCultureIgnoreCase) Then
            Return CurrentPanel
        End If
        Dim i, Length As Integer
        If Me.ProcessedPanelList.Contains(StringUtils.InvariantUCase(panelName)) Then
            Return CType(Me.ProcessedPanelList.Item(StringUtils.InvariantUCase(panelName)), PanelControl)
        End If
        Length = Me.PageDef.Panels.Length
        For i = 0 To Length - 1
            Dim PanelObj As PanelControl = CType(Me.PageDef.Panels.GetValue(i), PanelControl)
            If (StringUtils.InvariantUCase(panelName).Equals(StringUtils.InvariantUCase(PanelObj.Name))) Then
                Return PanelObj
            End If
        Next
        Return Nothing
    End Function
End Class
