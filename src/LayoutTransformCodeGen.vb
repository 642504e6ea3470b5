' Wraps one panel, its page definition and a schema cache, and answers layout questions about that
' panel. It counts the panel's field labels, values and totals, and it derives column spans that
' pad shorter rows up to the longest one. It reports whether a field is right-justified and builds
' GEN markup for child panels placed on the alternate row or the same row. The constructor
' publishes itself through the shared Instance property. The child-markup methods also write
' TabPanelsList and TabContainersList back onto the panel, and MissedFieldCount keeps accumulating
' across calls.
Imports GalvaVik.Designer

Public Class LayoutTransformCodeGen
    ''' <summary>
    ''' Running total that starts at 0. It changes only through the MissedFieldCount setter or
    ''' SetMissedFieldCount, which adds to it.
    ''' </summary>
    Dim _missedFieldCount As Integer = 0
    ''' <summary>
    ''' Stores the three collaborators and replaces any earlier shared Instance with this object, so
    ''' Instance always refers to the most recently constructed generator.
    ''' </summary>
    Friend Sub New(ByRef panel As PanelControl, ByRef pageDef As PageDefinition, ByVal SchemaManager As GalvaVik.Designer.Schema.ApplicationDataCache)
        Me.panel = panel
        Me.pageDef = pageDef
        Me.SchemaMgr = SchemaManager
        _instance = Me
    End Sub

    Friend Property panel() As PanelControl
    Friend Property pageDef() As PageDefinition
    Friend Property SchemaMgr() As GalvaVik.Designer.Schema.ApplicationDataCache


    'Required for some custome funtion...
    Private Shared _instance As LayoutTransformCodeGen
    ''' <summary>
    ''' Returns Nothing until the first generator has been constructed; after that it returns the
    ''' latest one.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As LayoutTransformCodeGen
        Get
            Return _instance
        End Get
    End Property

    Public Property MissedFieldCount() As Integer
        Get
            Return _missedFieldCount
        End Get
        Set(ByVal Value As Integer)
            _missedFieldCount = Value
        End Set
    End Property


    ''' <summary>
    ''' Each count method returns 0 when either the panel or its array is Nothing, so the
    ''' column-span methods below can call them without their own null checks.
    ''' </summary>
    Public Function GetFieldLabelCount() As Integer
        If Not panel Is Nothing AndAlso Not panel.FieldLabels Is Nothing Then
            Return panel.FieldLabels.Length
        End If
        Return 0
    End Function
    Public Function GetFieldValueCount() As Integer
        If Not panel Is Nothing AndAlso Not panel.FieldValues Is Nothing Then
            Return panel.FieldValues.Length
        End If
        Return 0
    End Function

    Public Function GetPageTotalCount() As Integer
        If Not panel Is Nothing AndAlso Not panel.PageTotals Is Nothing Then
            Return panel.PageTotals.Length
        End If
        Return 0
    End Function

    Public Function GetGrandTotalCount() As Integer
        If Not panel Is Nothing AndAlso Not panel.GrandTotals Is Nothing Then
            Return panel.GrandTotals.Length
        End If
        Return 0
    End Function

    Public Function GetMissedFieldCount() As Integer
        Return MissedFieldCount
    End Function
    ''' <summary>
    ''' Adds to the running total rather than replacing it: calls with 2 and then 3 leave
    ''' MissedFieldCount at 5.
    ''' </summary>
    Public Function SetMissedFieldCount(ByVal fieldCount As Integer) As Integer
        MissedFieldCount += fieldCount
    End Function

    Public Function IsPanelButton(ByVal ActionType As String) As Boolean
        Return GalvaVik.DesignerUI.PageDesignerHelpers.IsStandardButtonAction(ActionType)
    End Function

    ''' <summary>
    ''' Counts the page's panels that sit inside this panel (InsideControl equals panel.Name) on the
    ''' alternate row. Unlike the other lookups it has no Nothing guard, so both pageDef and panel
    ''' must be set.
    ''' </summary>
    Public Function GetNumberOfAltRowChildPanel() As Integer
        Dim Counter As Integer = 0
        For Each Pnl As GalvaVik.Designer.PanelControl In pageDef.Panels
            If Pnl.InsideControl = panel.Name And Pnl.PanelsLocation = GalvaVik.Designer.PanelsLocationType.AltRow Then
                Counter = Counter + 1
            End If
        Next
        Return Counter
    End Function

    ''' <summary>
    ''' Delegates to DesignTemplateHelper.IsOneRecordPanel. The child-markup methods use this test
    ''' to choose a RECORD tag or a TABLE tag.
    ''' </summary>
    Public Function IsRecordPanel(ByVal panelType As String) As Boolean
        Return GalvaVik.Designer.DesignTemplateHelper.IsOneRecordPanel(panelType)
    End Function
    ''' <summary>
    ''' Uses the first panel whose name matches case-insensitively. It returns False when there is
    ''' no page definition or no panel of that name.
    ''' </summary>
    Public Function IsPanelRecordType(ByVal panelName As String) As Boolean
        If pageDef Is Nothing Then
            Return False
        End If
        For Each pnl As GalvaVik.Designer.PanelControl In pageDef.Panels
            If (pnl.Name.Equals(panelName, StringComparison.InvariantCultureIgnoreCase)) Then
                Return IsRecordPanel(pnl.PanelType)
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Collects the children of parentControlName that sit on the alternate row. A child belongs to
    ''' the parent when the Prefix of its first query's right side matches the parent's name,
    ''' ignoring case. Each child adds a RECORD or TABLE tag. For example, record child A and table
    ''' child B under a parent whose ChildDefaultLocation is AltRow produce a TABCONTAINER that
    ''' wraps one TABPANEL around RECORD A and another around TABLE B. An empty string means no
    ''' child matched.
    ''' </summary>
    Public Function GetChildControlNameForAltRow(ByVal parentControlName As String) As String
        If pageDef Is Nothing Then
            Return ""
        End If
        Dim Result As String = ""
        Dim TabPanelArrayList As New ArrayList
        Dim havePanelToAdd As Boolean = False
        For Each Pnl As GalvaVik.Designer.PanelControl In pageDef.Panels
            ' Panels with no queries are skipped, and only the first query of each panel is
            ' examined.
            If Not IsNothing(Pnl.Querys) AndAlso Pnl.Querys.Length > 0 Then
                Dim ControlName As String = Pnl.Querys(0).RightQueryContent.Prefix
                If (ControlName.Equals(parentControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    If Pnl.PanelsLocation = GalvaVik.Designer.PanelsLocationType.AltRow Then
                        ' Created for every matching child, but it is kept only in the tabbed
                        ' branch.
                        Dim m_TabPanel As New GalvaVik.Designer.TabPanel
                        If IsRecordPanel(Pnl.PanelType) Then
                            ' Inside this loop PanelsLocation is always AltRow, so this test
                            ' depends only on the parent's ChildDefaultLocation. Within one call,
                            ' either every matching child is wrapped in a tab or none is.
                            If panel.ChildDefaultLocation.Equals(Pnl.PanelsLocation) Then
                                Result += "<GEN:TABPANEL NAME=""" + Pnl.TabPanelName + """>" + "<GEN:RECORD NAME=""" + Pnl.Name + """/>" + "</GEN:TABPANEL>"
                                m_TabPanel.Name = Pnl.TabPanelName
                                m_TabPanel.ParentContainerName = panel.TabContainerName
                                ' The tab header shows the child's table name, and the tab is
                                ' flagged as lying inside the parent's item template.
                                m_TabPanel.UIHeaderText = Pnl.TableName
                                m_TabPanel.InsideControl = parentControlName
                                m_TabPanel.InsideItemTemplate = True
                                havePanelToAdd = True
                                TabPanelArrayList.Add(m_TabPanel)
                            Else
                                Result += "<GEN:RECORD NAME=""" + Pnl.Name + """/>"
                            End If

                        Else
                            If panel.ChildDefaultLocation.Equals(Pnl.PanelsLocation) Then
                                Result += "<GEN:TABPANEL NAME=""" + Pnl.TabPanelName + """>" + "<GEN:TABLE NAME=""" + Pnl.Name + """/>" + "</GEN:TABPANEL>"
                                m_TabPanel.Name = Pnl.TabPanelName
                                m_TabPanel.ParentContainerName = panel.TabContainerName
                                m_TabPanel.UIHeaderText = Pnl.TableName
                                m_TabPanel.InsideControl = parentControlName
                                m_TabPanel.InsideItemTemplate = True
                                havePanelToAdd = True
                                TabPanelArrayList.Add(m_TabPanel)
                            Else
                                Result += "<GEN:TABLE NAME=""" + Pnl.Name + """/>"
                            End If

                        End If
                    End If
                End If
            End If
        Next
        ' havePanelToAdd is set only after a TABPANEL has been appended, so Result is already
        ' nonblank whenever the outer wrapper is added.
        If havePanelToAdd Then
            If Result.Trim <> "" Then
                Result = "<GEN:TABCONTAINER NAME=""" + panel.TabContainerName + """>" + Result + "</GEN:TABCONTAINER>"
                Dim Container As New ArrayList
                Dim m_TabContainer As New GalvaVik.Designer.TabContainer
                m_TabContainer.Name = panel.TabContainerName
                m_TabContainer.InsideControl = parentControlName
                m_TabContainer.InsideItemTemplate = True
                Container.Add(m_TabContainer)
                ' Replaces the panel's container list with a single container named by the panel's
                ' TabContainerName, discarding any list stored by an earlier call that also
                ' produced tabs.
                panel.TabContainersList = CType(Container.ToArray(GetType(GalvaVik.Designer.TabContainer)), GalvaVik.Designer.TabContainer())
            End If
        End If
        ' The tab list is replaced only when this call produced tabs; a call with no tabbed
        ' children leaves the previous list on the panel.
        If TabPanelArrayList.Count > 0 Then
            panel.TabPanelsList = CType(TabPanelArrayList.ToArray(GetType(GalvaVik.Designer.TabPanel)), GalvaVik.Designer.TabPanel())
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Same algorithm as GetChildControlNameForAltRow, but it selects same-row children. Both
    ''' methods write the same two panel lists, so the later call that produces tabs decides what
    ''' the panel holds.
    ''' </summary>
    Public Function GetChildControlNameForSameRow(ByVal parentControlName As String) As String
        If pageDef Is Nothing Then
            Return ""
        End If
        Dim Result As String = ""
        Dim TabPanelArrayList As New ArrayList
        Dim havePanelToAdd As Boolean = False
        For Each Pnl As GalvaVik.Designer.PanelControl In pageDef.Panels
            If Not IsNothing(Pnl.Querys) AndAlso Pnl.Querys.Length > 0 Then
                Dim ControlName As String = Pnl.Querys(0).RightQueryContent.Prefix
                If (ControlName.Equals(parentControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    ' Because of this filter, the ChildDefaultLocation tests below succeed only
                    ' when the parent's default child location is SameRow.
                    If Pnl.PanelsLocation = GalvaVik.Designer.PanelsLocationType.SameRow Then
                        Dim m_TabPanel As New GalvaVik.Designer.TabPanel
                        If IsRecordPanel(Pnl.PanelType) Then
                            If panel.ChildDefaultLocation.Equals(Pnl.PanelsLocation) Then
                                Result += "<GEN:TABPANEL NAME=""" + Pnl.TabPanelName + """>" + "<GEN:RECORD NAME=""" + Pnl.Name + """/>" + "</GEN:TABPANEL>"
                                m_TabPanel.Name = Pnl.TabPanelName
                                m_TabPanel.ParentContainerName = panel.TabContainerName
                                m_TabPanel.UIHeaderText = Pnl.TableName
                                m_TabPanel.InsideControl = parentControlName
                                m_TabPanel.InsideItemTemplate = True
                                havePanelToAdd = True
                                TabPanelArrayList.Add(m_TabPanel)
                            Else
                                Result += "<GEN:RECORD NAME=""" + Pnl.Name + """/>"
                            End If

                        Else
                            If panel.ChildDefaultLocation.Equals(Pnl.PanelsLocation) Then
                                Result += "<GEN:TABPANEL NAME=""" + Pnl.TabPanelName + """>" + "<GEN:TABLE NAME=""" + Pnl.Name + """/>" + "</GEN:TABPANEL>"
                                m_TabPanel.Name = Pnl.TabPanelName
                                m_TabPanel.ParentContainerName = panel.TabContainerName
                                m_TabPanel.UIHeaderText = Pnl.TableName
                                m_TabPanel.InsideControl = parentControlName
                                m_TabPanel.InsideItemTemplate = True
                                havePanelToAdd = True
                                TabPanelArrayList.Add(m_TabPanel)
                            Else
                                Result += "<GEN:TABLE NAME=""" + Pnl.Name + """/>"
                            End If

                        End If
                    End If
                End If
            End If
        Next
        If havePanelToAdd Then
            If Result.Trim <> "" Then
                Result = "<GEN:TABCONTAINER NAME=""" + panel.TabContainerName + """>" + Result + "</GEN:TABCONTAINER>"
                Dim Container As New ArrayList
                Dim m_TabContainer As New GalvaVik.Designer.TabContainer
                m_TabContainer.Name = panel.TabContainerName
                m_TabContainer.InsideControl = parentControlName
                m_TabContainer.InsideItemTemplate = True
                Container.Add(m_TabContainer)
                panel.TabContainersList = CType(Container.ToArray(GetType(GalvaVik.Designer.TabContainer)), GalvaVik.Designer.TabContainer())
            End If
        End If
        If TabPanelArrayList.Count > 0 Then
            panel.TabPanelsList = CType(TabPanelArrayList.ToArray(GetType(GalvaVik.Designer.TabPanel)), GalvaVik.Designer.TabPanel())
        End If
        Return Result

    End Function

    ''' <summary>
    ''' Counts filters only when the argument is exactly the name of AboveTable. Passing
    ''' "AboveTable" with filter formats AboveTable, another format and AboveTable gives 2; any
    ''' other argument gives 0, whatever filters exist.
    ''' </summary>
    Public Function GetFilterCount(ByVal filterformat As String) As Integer
        Dim FilterCounter As Integer = 0
        If filterformat = GalvaVik.Designer.FilterFormatType.AboveTable.ToString() Then
            If Not panel Is Nothing AndAlso Not panel.Filters Is Nothing AndAlso panel.Filters.Length <> 0 Then
                For Each filter As GalvaVik.Designer.FilterControl In panel.Filters
                    If filter.Format = GalvaVik.Designer.FilterFormatType.AboveTable Then
                        FilterCounter = FilterCounter + 1
                    End If
                Next
            End If

        End If
        Return FilterCounter
    End Function

    ''' <summary>
    ''' Returns True only when the schema justification for the field, lowercased, equals "right".
    ''' Panels of type "Edit Multiple Records" (matched case-sensitively) and an empty field name
    ''' always yield False.
    ''' </summary>
    Public Function IsRightAligned(ByVal tableName As String, ByVal fieldName As String) As Boolean

        If Not panel Is Nothing AndAlso panel.PanelType.Equals("Edit Multiple Records") Then
        ElseIf fieldName <> "" Then
            ' Any failure in the table lookup or the justification lookup is replaced by a new
            ' exception that names the field.
            Try
                Dim tableDef As GalvaVik.Designer.Schema.TableDefinition2 = SchemaMgr.GetTable(tableName)
                Dim testString As String = BaseClasses.Utils.StringUtils.InvariantLCase(GalvaVik.Designer.AppWizardUtils.GetJustification(tableDef, fieldName, SchemaMgr).ToString())
                If (testString.Equals("right")) Then
                    Return True
                End If

            Catch ex As Exception
                Throw New Exception("Failed to get the Justification for in " + fieldName)
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' Span needed to pad the label row out to the widest of the four rows. Example: 3 labels, 5
    ''' values, 2 page totals and 0 grand totals give a maximum of 5 and a label span of 2; the
    ''' value span is 0, the page-total span is 3 and the grand-total span is 5.
    ''' </summary>
    Public Function GetColSpanForLastLabel() As Integer
        If Not panel Is Nothing Then
            Dim fieldLabelCount As Integer = GetFieldLabelCount()
            Dim MaxNumber As Integer = GetLargerInteger()
            Dim ColSpanForLabel As Integer = MaxNumber - fieldLabelCount
            ' The maximum is never smaller than any single count, so this branch is reached only
            ' when the row is already the widest.
            If ColSpanForLabel <= 0 Then
                Return 0
            Else
                Return ColSpanForLabel
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Same calculation for the value row: the widest row's count minus the number of field values.
    ''' </summary>
    Public Function GetColSpanForLastValue() As Integer
        If Not panel Is Nothing Then
            Dim fieldValueCount As Integer = GetFieldValueCount()
            Dim MaxNumber As Integer = GetLargerInteger()

            Dim ColSpanForValue As Integer = MaxNumber - fieldValueCount
            If ColSpanForValue <= 0 Then
                Return 0
            Else
                Return ColSpanForValue
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Same calculation for the page-total row.
    ''' </summary>
    Public Function GetColSpanForLastPageTtl() As Integer
        If Not panel Is Nothing Then
            Dim pageTtlCount As Integer = GetPageTotalCount()
            Dim MaxNumber As Integer = GetLargerInteger()
            Dim ColSpanForPgTtl As Integer = MaxNumber - pageTtlCount
            If ColSpanForPgTtl <= 0 Then
                Return 0
            Else
                Return ColSpanForPgTtl
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Same calculation for the grand-total row.
    ''' </summary>
    Public Function GetColSpanForLastGrandTtl() As Integer
        If Not panel Is Nothing Then
            Dim GrandTtlCount As Integer = GetGrandTotalCount()
            Dim MaxNumber As Integer = GetLargerInteger()

            Dim ColSpanForGrandTtl As Integer = MaxNumber - GrandTtlCount
            If ColSpanForGrandTtl <= 0 Then
                Return 0
            Else
                Return ColSpanForGrandTtl
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Widest of the four rows. Every count falls back to 0 when its array is missing, so an empty
    ''' panel gives 0.
    ''' </summary>
    Private Function GetLargerInteger() As Integer
        Dim fieldValue As Integer = GetFieldValueCount()
        Dim fieldLabel As Integer = GetFieldLabelCount()
        Dim pgTtl As Integer = GetPageTotalCount()
        Dim grTtl As Integer = GetGrandTotalCount()

        Dim MaxNumber As Integer = System.Math.Max(fieldValue, fieldLabel)
        MaxNumber = System.Math.Max(MaxNumber, pgTtl)
        MaxNumber = System.Math.Max(MaxNumber, grTtl)

        Return MaxNumber
    End Function

    ''' <summary>
    ''' Delegates to PageDesignerHelpers.IsRowButtonAction, the per-row counterpart of IsPanelButton
    ''' above.
    ''' </summary>
    Public Function IsRowButton(ByVal ActionType As String) As Boolean
        Return GalvaVik.DesignerUI.PageDesignerHelpers.IsRowButtonAction(ActionType)
    End Function
End Class
