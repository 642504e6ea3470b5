' Shared helpers for page generation: they trim and extend panel field lists, pick unique control
' and menu names, read page options and classify button actions. All state lives in shared fields,
' most of them wrapped by properties, so every caller in the process sees one current page,
' template and option set. MakeSafeName needs CurrentPage set first, because it reserves names in
' that page's unique-name list. AddPanelEntry and RemovePanelEntries work as a pair: the first
' marks an embedded panel with a value of style "Panel", and the second strips such entries out
' again.
Imports System.ComponentModel
Imports System.Text
Imports BaseClasses.Utils
Imports System.Collections
Imports System.IO

Namespace DesignerUI
  Partial Friend Class PageDesignerHelpers

#Region "Member variables"
    Friend Const HeaderHtmlPath As String = "..\Header and Footer\Header.html"
    Friend Const FooterHtmlPath As String = "..\Header and Footer\Footer.html"
    Friend Shared MenuItemNames As New Hashtable
    ''' <summary>
    ''' The page whose unique-name list MakeSafeName reserves names in; while it is Nothing, names
    ''' are returned as given.
    ''' </summary>
    Friend Shared CurrentPage As GalvaVik.Designer.PageDefinition = Nothing
    Friend Shared DraftPage As GalvaVik.Designer.PageDefinition = Nothing
    Friend Shared PageNameText As String = ""
    Friend Shared CurrentControl As GalvaVik.Designer.Schema.TableDefinition2 = Nothing
    Friend Shared DefaultTableName As String = ""
    Friend Shared TableFilterName As String = ""
    Friend Shared FilterValue As String = ""
    Friend Shared PendingFields As ArrayList = Nothing
    Friend Shared ActiveTemplate As GalvaVik.Designer.PageTemplate = Nothing
    Friend Shared ActiveTableInfo As GalvaVik.Designer.Schema.ApplicationDataCache = Nothing
    ''' <summary>
    ''' Keys passed, together with the option names, to GetPageOptionValue; both stay Nothing until
    ''' set.
    ''' </summary>
    Friend Shared AddRecordDropDownKey As String = Nothing
    Friend Shared NumberOfDetailTablesKey As String = Nothing
#End Region

#Region "Properties"
    ''' <summary>
    ''' These properties only read and write the shared fields above, so setting a field or its
    ''' property has the same effect.
    ''' </summary>
    Private Shared Property ActivePage() As GalvaVik.Designer.PageDefinition
      Get
        Return CurrentPage
      End Get
      Set(ByVal value As GalvaVik.Designer.PageDefinition)
        CurrentPage = value
      End Set
    End Property

    Private Shared Property WorkingPage() As GalvaVik.Designer.PageDefinition
      Get
        Return DraftPage
      End Get
      Set(ByVal value As GalvaVik.Designer.PageDefinition)
        DraftPage = value
      End Set
    End Property

    Friend Shared Property PageName() As String
      Get
        Return PageNameText
      End Get
      Set(ByVal value As String)
        PageNameText = value
      End Set
    End Property

    Private Shared Property CurrentTableDefinition() As GalvaVik.Designer.Schema.TableDefinition2
      Get
        Return CurrentControl
      End Get
      Set(ByVal value As GalvaVik.Designer.Schema.TableDefinition2)
        CurrentControl = value
      End Set
    End Property

    Private Shared Property DefaultTable() As String
      Get
        Return DefaultTableName
      End Get
      Set(ByVal value As String)
        DefaultTableName = value
      End Set
    End Property

    Private Shared Property TableFilter() As String
      Get
        Return TableFilterName
      End Get
      Set(ByVal value As String)
        TableFilterName = value
      End Set
    End Property

    Private Shared Property FilterText() As String
      Get
        Return FilterValue
      End Get
      Set(ByVal value As String)
        FilterValue = value
      End Set
    End Property

    Private Shared Property FieldsToProcess() As ArrayList
      Get
        Return PendingFields
      End Get
      Set(ByVal value As ArrayList)
        PendingFields = value
      End Set
    End Property

    Private Shared Property CurrentTemplate() As GalvaVik.Designer.PageTemplate
      Get
        Return ActiveTemplate
      End Get
      Set(ByVal value As GalvaVik.Designer.PageTemplate)
        ActiveTemplate = value
      End Set
    End Property

    Private Shared Property CurrentDataCache() As GalvaVik.Designer.Schema.ApplicationDataCache
      Get
        Return ActiveTableInfo
      End Get
      Set(ByVal value As GalvaVik.Designer.Schema.ApplicationDataCache)
        ActiveTableInfo = value
      End Set
    End Property

    Private Shared Property AddRecordDropDownOption() As String
      Get
        Return AddRecordDropDownKey
      End Get
      Set(ByVal value As String)
        AddRecordDropDownKey = value
      End Set
    End Property

    Private Shared Property NumberOfDetailTablesOption() As String
      Get
        Return NumberOfDetailTablesKey
      End Get
      Set(ByVal value As String)
        NumberOfDetailTablesKey = value
      End Set
    End Property
#End Region

#Region "PageGeneration code"
    ''' <summary>
    ''' Works in two passes. The first collects the FieldName of every value whose style is "Panel".
    ''' The second rebuilds both arrays without any value or label carrying one of those names,
    ''' keeping their order. AddPanelEntry gives its entries an empty FieldName, so once such an
    ''' entry exists, every field with an empty name is dropped as well.
    ''' </summary>
    Friend Shared Sub RemovePanelEntries(ByVal pnlProjection As GalvaVik.Designer.PanelControl)
      ' Remove the fields and labels that stand for master/child panels
      Dim iFld As Integer
      Dim aFldValues As New ArrayList
      Dim aFldLabels As New ArrayList
      Dim aHoldingFldLabels As New ArrayList
      iFld = 0

      ' First find fields associated with master-child panels
      For iFld = 0 To pnlProjection.FieldValues.Length - 1
        Dim fv As GalvaVik.Designer.FieldValueControl = pnlProjection.FieldValues(iFld)
        ' An exact, case-sensitive match on the style; a Nothing FieldValueStyle would throw here.
        If (fv.FieldValueStyle.Equals("Panel")) Then
          aHoldingFldLabels.Add(fv.FieldName)
        End If
      Next

      ' Keep only the fields that are not associated with master-child panels
      Dim fldValue As GalvaVik.Designer.FieldValueControl
      For Each fldValue In pnlProjection.FieldValues
        Dim bFldNeedsToMove As Boolean = False
        For Each fldName As String In aHoldingFldLabels
          If (fldName.Equals(fldValue.FieldName)) Then
            bFldNeedsToMove = True
            Exit For
          End If
        Next
        If (bFldNeedsToMove = False) Then
          aFldValues.Add(fldValue)
        End If
      Next
      For Each fldLabel As GalvaVik.Designer.FieldLabelControl In pnlProjection.FieldLabels
        Dim bFldNeedsToMove As Boolean = False
        For Each fldName As String In aHoldingFldLabels
          If (fldName.Equals(fldLabel.FieldName)) Then
            bFldNeedsToMove = True
            Exit For
          End If
        Next
        If (bFldNeedsToMove = False) Then
          aFldLabels.Add(fldLabel)
        End If
      Next

      ' ToArray with the element type gives typed arrays that the panel's properties can take.
      Dim aNewFldLabels As Array = aFldLabels.ToArray(GetType(GalvaVik.Designer.FieldLabelControl))
      pnlProjection.FieldLabels = aNewFldLabels
      pnlProjection.FieldValues = aFldValues.ToArray(GetType(GalvaVik.Designer.FieldValueControl))

    End Sub

    ''' <summary>
    ''' The edition feature gate is checked first, so WizardHelpers.CanAddQuickButton runs only when
    ''' quick buttons are available; both checks must pass for True.
    ''' </summary>
    Friend Shared Function CanShowQuickButton(ByVal table As GalvaVik.Designer.Schema.TableDefinition2, ByVal sButtonActionName As String, ByVal dataCache As GalvaVik.Designer.Schema.ApplicationDataCache) As Boolean
      If GalvaVik.Designer.EditionManager.IsFeatureAvailable(GalvaVik.Designer.EditionManager.Features.QuickButtons) Then
        If GalvaVik.Designer.WizardHelpers.CanAddQuickButton(table, sButtonActionName, dataCache) Then
          Return True
        End If
      End If
      Return False
    End Function
#End Region

    ''' <summary>
    ''' GetBytes writes no byte-order mark. ASCII characters take one byte each and other characters
    ''' take two to four.
    ''' </summary>
    Friend Shared Function GetUtf8Bytes(ByVal User_Text As String) As Byte()
      Dim enc As New UTF8Encoding
      Dim byteUserText As Byte()
      byteUserText = enc.GetBytes(User_Text)
      Return byteUserText
    End Function

#Region "Menu Stuff"
    ''' <summary>
    ''' Replaces every {TABLE_NAME}, e.g. "Add {TABLE_NAME}" with "Orders" gives "Add Orders".
    ''' Nothing, blank text, or text without the token comes back unchanged.
    ''' </summary>
    Friend Shared Function ReplaceTableName(ByVal sButtonText As String, ByVal sTblText As String) As String
      If sButtonText IsNot Nothing AndAlso sButtonText.Trim <> "" Then
        If sButtonText.IndexOf("{TABLE_NAME}") >= 0 Then
          Return sButtonText.Replace("{TABLE_NAME}", sTblText)
        End If
      End If
      Return sButtonText
    End Function

    ''' <summary>
    ''' Only appends "TableControl" through GetControlName; the result is not made unique.
    ''' </summary>
    Private Shared Function ToTableControlName(ByVal name As String) As String
      Return GetControlName(name, "TableControl")
    End Function
#End Region

#Region "Utility functions"
    ''' <summary>
    ''' True only for an existing file whose XML root element is PageDefinition. The text comes
    ''' through DesignerCache.ReadCachedFile, and any read or parse failure is caught and yields
    ''' False.
    ''' </summary>
    Friend Shared Function IsPageDefinitionFile(ByVal fiFile As FileInfo) As Boolean
      If (Not fiFile.Exists) Then
        Return False
      End If
      Dim result As Boolean
      Dim xmlString As String
      Try
        xmlString = GalvaVik.Designer.DesignerCache.ReadCachedFile(fiFile.FullName)

        Dim xDoc As New System.Xml.XmlDocument
        ' With no resolver, LoadXml resolves no external DTDs or entities.
        xDoc.XmlResolver = Nothing
        xDoc.LoadXml(xmlString)
        Dim sPath As String = "/PageDefinition"  'find the root of the xml tree
        Dim xNd As System.Xml.XmlNode = xDoc.SelectSingleNode(sPath)
        If xNd IsNot Nothing Then
          Return True
        End If

        Return False
      Catch ex As Exception
        result = False
      Finally
      End Try

      Return result
    End Function

    ''' <summary>
    ''' The starting index of 1 means the first suffix tried is 2, e.g. with "Label" taken the
    ''' result is "Label2", and with that also taken, "Label3".
    ''' </summary>
    Friend Shared Function ToSafeName(ByVal name As String) As String
      Dim index As Integer = 1
      Return MakeSafeName(name, name, index)
    End Function

    ''' <summary>
    ''' name when no control of the current page uses it yet (the page's unique-name list holds
    ''' names upper-cased), else baseName followed by the first free index from index on. The name
    ''' returned is entered in the list. Without a current page name comes back unchanged.
    ''' </summary>
    Private Shared Function MakeSafeName(ByVal name As String, ByVal baseName As String, ByRef index As Integer) As String
      Dim names As Hashtable = Nothing
      If CurrentPage IsNot Nothing Then
        names = CurrentPage.GetUniqueNameList()
      End If
      If names Is Nothing Then
        Return name
      End If
      ' Keys are upper-cased, so "label" and "LABEL" clash.
      While names.ContainsKey(StringUtils.InvariantUCase(name))
        index += 1
        name = baseName & CStr(index)
      End While
      ' Reserving the name here makes the next call for the same base name move on to a new
      ' suffix.
      names(StringUtils.InvariantUCase(name)) = name
      Return name
    End Function

    ''' <summary>
    ''' The name of a control of the given kind for name, e.g. "Orders" and "TableControl" give
    ''' "OrdersTableControl".
    ''' </summary>
    Private Shared Function GetControlName(ByVal name As String, ByVal controlKind As String) As String
      Return name & controlKind
    End Function

    ''' <summary>
    ''' Appends a column-header label when the panel has column headers, and then always a value of
    ''' style "Panel", growing each array by one. Both new entries get an empty FieldName; a Nothing
    ''' panel is left alone.
    ''' </summary>
    Friend Shared Sub AddPanelEntry(ByVal panel As GalvaVik.Designer.PanelControl, ByVal panelName As String)
      If panel IsNot Nothing Then
        Dim fieldValue As GalvaVik.Designer.FieldValueControl
        If panel.HasColumnHeaders Then
          Dim fieldLabel As New GalvaVik.Designer.FieldLabelControl()
          ' The label name goes through ToSafeName, so it is reserved in the current page's
          ' unique-name list.
          fieldLabel.Name = ToSafeName(BaseClasses.Data.BaseColumn.GetVbName("ChildTableLabel"))
          fieldLabel.Hyperlink = False
          fieldLabel.FieldName = ""
          fieldLabel.TableName = panel.TableName
          If panel.FieldLabels IsNot Nothing Then
            Dim count As Integer = 0
            count = panel.FieldLabels.Length
            ' VB array bounds are upper indexes, so newLabels has count + 1 slots. For example, 3
            ' labels give 4 slots: the copy fills slots 0 to 2 and the new label lands at 3.
            Dim newLabels(count) As GalvaVik.Designer.FieldLabelControl
            Array.Copy(panel.FieldLabels, 0, newLabels, 0, count)
            newLabels(count) = fieldLabel
            panel.FieldLabels = newLabels
          Else
            ' Dim x(0) makes a one-element array for a panel that has no labels yet.
            Dim newLabels(0) As GalvaVik.Designer.FieldLabelControl
            newLabels(0) = fieldLabel
            panel.FieldLabels = newLabels
          End If
        End If
        fieldValue = New GalvaVik.Designer.FieldValueControl()
        fieldValue.FieldName = ""
        fieldValue.FieldValueStyle = "Panel"
        If panel.FieldValues IsNot Nothing Then
          ' Same growth by one slot as for the labels; the "Panel" value always goes last.
          Dim newValues(panel.FieldValues.Length) As GalvaVik.Designer.FieldValueControl
          Array.Copy(panel.FieldValues, 0, newValues, 0, panel.FieldValues.Length)
          newValues(panel.FieldValues.Length) = fieldValue
          panel.FieldValues = newValues
        Else
          Dim newValues(0) As GalvaVik.Designer.FieldValueControl
          newValues(0) = fieldValue
          panel.FieldValues = newValues
        End If
      End If
    End Sub

    ''' <summary>
    ''' Builds a comma-separated list. The first consumer is stored alone and later ones are
    ''' appended after a comma, e.g. "A" then "B" gives "A,B"; duplicates are not checked.
    ''' </summary>
    Friend Shared Sub AddFilterButtonConsumer(ByVal panel As GalvaVik.Designer.PanelControl, ByVal consumerName As String)
      Try
        ' In VB string comparison Nothing equals "", so either test covers both cases.
        If panel.AbvTblFilterButtonConsumers = "" OrElse panel.AbvTblFilterButtonConsumers = Nothing Then
          panel.AbvTblFilterButtonConsumers = consumerName
          Return
        End If
        panel.AbvTblFilterButtonConsumers = panel.AbvTblFilterButtonConsumers & "," & consumerName
      Catch ex As Exception
        ' Rethrows with the inner exception's text as the message when there is one, and keeps the
        ' caught exception as InnerException.
        Throw New Exception(If(ex.InnerException IsNot Nothing, ex.InnerException.ToString(), ex.ToString()), ex)
      End Try
    End Sub

    ''' <summary>
    ''' Counts shown buttons whose action is one of the six row actions, the same set
    ''' IsRowButtonAction accepts. A Nothing panel or an empty Buttons array gives 0.
    ''' </summary>
    Friend Shared Function CountVisibleTableButtons(ByVal panel As GalvaVik.Designer.PanelControl) As Integer
      Dim count As Integer = 0
      If panel IsNot Nothing AndAlso panel.Buttons IsNot Nothing AndAlso panel.Buttons.Length <> 0 Then
        Dim button As GalvaVik.Designer.ButtonControl
        For Each button In panel.Buttons
          Dim actionName As String = button.ButtonActionType.ToString()
          Select Case actionName
            Case GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowCopyButton.ToString(), _
                 GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowDeleteButton.ToString(), _
                 GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowEditButton.ToString(), _
                 GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowViewButton.ToString(), _
                 GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowUpdatePanelsButton.ToString(), _
                 GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowExpandCollapseRowButton.ToString()
              If button.IsShown Then
                count += 1
              End If
          End Select
        Next
      End If
      Return count
    End Function

    ''' <summary>
    ''' Reads the NumberOfDetailTables option and maps "None" to 0, "Two" to 2 and "All" to 500;
    ''' "Two" is also the default when the option is unset. Any other text returns count, which is
    ''' never assigned, so 0.
    ''' </summary>
    Private Shared Function GetNumberOfDetailTables(ByVal pageName As String) As Integer
      Dim numberOfTables As String = "Two"
      ' The option is fetched twice, once to test for Nothing and once to convert.
      If Not IsNothing(GalvaVik.Designer.AppInfoSettings.Current.GetPageOptionValue("NumberOfDetailTables", NumberOfDetailTablesOption)) Then
        numberOfTables = CStr(GalvaVik.Designer.AppInfoSettings.Current.GetPageOptionValue("NumberOfDetailTables", NumberOfDetailTablesOption))
      End If
      Dim count As Integer
      Select Case numberOfTables
        Case "None"
          Return 0
        Case "Two"
          Return 2
        Case "All"
          Return 500
      End Select
      Return count
    End Function

    ''' <summary>
    ''' AndAlso skips CBool when the option is unset, so an unset option gives False. A set value
    ''' must convert with CBool, e.g. "True" or "False".
    ''' </summary>
    Friend Shared Function IsAddRecordDropDownEnabled() As Boolean
      Return Not IsNothing(GalvaVik.Designer.AppInfoSettings.Current.GetPageOptionValue("AddRecordDropDown", AddRecordDropDownOption)) AndAlso CBool(GalvaVik.Designer.AppInfoSettings.Current.GetPageOptionValue("AddRecordDropDown", AddRecordDropDownOption))
    End Function

    ''' <summary>
    ''' True for the same six row-level actions that CountVisibleTableButtons counts; any other name
    ''' gives False.
    ''' </summary>
    Friend Shared Function IsRowButtonAction(ByVal actionName As String) As Boolean
      Select Case actionName
        Case GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowCopyButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowDeleteButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowEditButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowViewButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowExpandCollapseRowButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RowUpdatePanelsButton.ToString()
          Return True
      End Select
      Return False
    End Function

    ''' <summary>
    ''' True for the thirteen table-level actions listed; row actions and any other name give False.
    ''' </summary>
    Friend Shared Function IsStandardButtonAction(ByVal actionName As String) As Boolean
      Select Case actionName
        Case GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.AddButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.CopyButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.DeleteButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.EditButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.ExportButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.ImportButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.ExportExcelButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.NewButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.PDFButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.RefreshButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.ResetButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.WordButton.ToString(), _
             GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes.SaveButton.ToString()
          Return True
      End Select
      Return False
    End Function

    ''' <summary>
    ''' Tries prefix &amp; index &amp; "MenuItem" and recurses with index + 1 until the upper-cased
    ''' name is absent from names. For example, prefix "Edit" and index 1 with EDIT1MENUITEM taken
    ''' give "Edit2MenuItem". It only checks names; the name found is not added.
    ''' </summary>
    Private Shared Function GetUniqueMenuItemName(ByVal prefix As String, ByVal index As Integer, ByVal names As Hashtable) As String
      Dim name As String = prefix & CStr(index) & "MenuItem"
      If names.ContainsKey(StringUtils.InvariantUCase(name)) Then
        index += 1
        Return GetUniqueMenuItemName(prefix, index, names)
      End If
      Return name
    End Function

    ''' <summary>
    ''' Removes the companion fields named by FileUpload or FileDownload values (styles compared
    ''' ignoring case) from both lists, and hands back new lists through ByRef. If anything throws,
    ''' the original lists are passed back as they were.
    ''' </summary>
    Friend Shared Sub RemoveFileCompanionFields(ByRef fieldValues As ArrayList, ByRef fieldLabels As ArrayList)
      Dim newValues As New ArrayList
      Dim newLabels As New ArrayList
      Try
        Dim companionNames As New ArrayList
        For Each fv As GalvaVik.Designer.FieldValueControl In fieldValues
          If fv.FieldValueStyle.Equals("FileUpload", StringComparison.InvariantCultureIgnoreCase) OrElse fv.FieldValueStyle.Equals("FileDownload", StringComparison.InvariantCultureIgnoreCase) Then
            ' Blank or Nothing companion names are skipped, so fields with an empty FieldName are
            ' not removed.
            If fv.FileCompanionFldName IsNot Nothing AndAlso fv.FileCompanionFldName.Trim() <> "" Then
              companionNames.Add(fv.FileCompanionFldName)
            End If
          End If
        Next
        For Each fv As GalvaVik.Designer.FieldValueControl In fieldValues
          ' ArrayList.Contains uses Equals, so a companion name must match FieldName exactly, case
          ' included.
          If Not companionNames.Contains(fv.FieldName) Then
            newValues.Add(fv)
          End If
        Next
        For Each fl As GalvaVik.Designer.FieldLabelControl In fieldLabels
          If Not companionNames.Contains(fl.FieldName) Then
            newLabels.Add(fl)
          End If
        Next
      Catch ex As Exception
        newValues = fieldValues
        newLabels = fieldLabels
      End Try
      fieldValues = newValues
      fieldLabels = newLabels
    End Sub

    Friend Enum FieldOrder As Integer
      BestFit = 0
      DatabaseFieldOrder = 1
    End Enum
#End Region
  End Class
End Namespace
