' Helpers for the designer's component editing: they classify component, event and control type
' names without regard to case, read and set combobox selections by item value, and rewrite a
' component definition's producer/consumer event bindings. Every binding edit reads the list from
' GetEventBindingsForSelf, copies the entries to keep into a new ArrayList, appends any new pairs,
' and writes the whole list back through setEventBindingsInSelf. ApplicationBuildTask blocks its
' caller until a conversion check signals completion, then reports the result to the main window.
' TimeoutRunner runs an action on a second thread and aborts it when it overruns. QueryUrl splits
' a URL into a base path and QueryParameter objects.
Namespace Designer
Friend Class ComponentHelpers
    Public Sub New()
    End Sub
    Friend Shared Function CreateAttributeGroup(ByVal groupName As String, ByVal groupType As String) As ComponentDefinitions.ComponentAttributeGroup
        Return New ComponentDefinitions.ComponentAttributeGroup(groupName, groupType)
    End Function

    Friend Shared Function IsNonTemplateName(ByVal componentType As String) As Boolean
        Const AlternatingItemTemplate As String = "AlternatingItemTemplate"
        Const FooterTemplate As String = "FooterTemplate"
        Const Group As String = "Group"
        Const HeaderTemplate As String = "HeaderTemplate"
        Const ItemTemplate As String = "ItemTemplate"
        Const SeparatorTemplate As String = "SeparatorTemplate"
        Const Page As String = "Page"

        ' Both sides are lowercased with the invariant culture, so "itemtemplate" and
        ' "ITEMTEMPLATE" both return False; any name outside the seven listed returns True.
        Select Case BaseClasses.Utils.StringUtils.InvariantLCase(componentType)
            Case BaseClasses.Utils.StringUtils.InvariantLCase(AlternatingItemTemplate), BaseClasses.Utils.StringUtils.InvariantLCase(FooterTemplate), BaseClasses.Utils.StringUtils.InvariantLCase(Group), BaseClasses.Utils.StringUtils.InvariantLCase(HeaderTemplate), BaseClasses.Utils.StringUtils.InvariantLCase(ItemTemplate), BaseClasses.Utils.StringUtils.InvariantLCase(SeparatorTemplate), BaseClasses.Utils.StringUtils.InvariantLCase(Page)
                Return False
            Case Else
                Return True
        End Select
    End Function

    Friend Shared Function GetSelectedValue(ByVal combobox As System.Windows.Forms.ComboBox) As String
        If combobox.SelectedItem Is Nothing Then
            Return Nothing
        Else
            If TypeOf (combobox.SelectedItem) Is ListItem2 Then
                Return DirectCast(combobox.SelectedItem, ListItem2).Value
            Else
                Return DirectCast(combobox.SelectedItem, System.Web.UI.WebControls.ListItem).Value
            End If
        End If
    End Function

    ''' <summary>
    ''' isBindingItems chooses which item type the loop variable casts to, so the flag must match
    ''' the items in the list, or the For Each cast throws. The first item whose Value equals value
    ''' is selected. For example, with values "A", "B", "C" and value "B", SelectedIndex becomes 1.
    ''' If nothing matches, the current selection is left unchanged.
    ''' </summary>
    Friend Shared Sub SelectItemByValue(ByRef combobox As System.Windows.Forms.ComboBox, ByVal value As String, Optional ByVal isBindingItems As Boolean = False)
        If Not isBindingItems Then
            Dim i As Integer = 0
            Dim item As System.Web.UI.WebControls.ListItem
            For Each item In combobox.Items
                If item.Value = value Then
                    combobox.SelectedIndex = i
                    Exit Sub
                End If
                i = i + 1
            Next
        Else
            Dim i As Integer = 0
            Dim item As ListItem2
            For Each item In combobox.Items
                If item.Value = value Then
                    combobox.SelectedIndex = i
                    Exit Sub
                End If
                i = i + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the keys of attribute groups whose "Type" attribute equals "Table", in the order the
    ''' definition's dictionary enumerates them. An empty list means no group matched.
    ''' </summary>
    Friend Shared Function GetTableAttributeKeys(ByVal definition As ComponentDefinitions.ComponentDefinition) As ArrayList
        Dim list As New ArrayList
        Dim iterator As System.Collections.IDictionaryEnumerator = definition.GetAttributeGroups.GetEnumerator
        Dim groupEntry, group As DictionaryEntry
        While iterator.MoveNext
            groupEntry = CType(iterator.Current, DictionaryEntry)
            group = groupEntry
            Dim t As ComponentDefinitions.ComponentAttributeGroup = CType(group.Value, ComponentDefinitions.ComponentAttributeGroup)
            If t.GetAttribute("Type") = "Table" Then
                list.Add(group.Key)
            End If
        End While
        Return list
    End Function

    ''' <summary>
    ''' Rebuilds the binding list without the named pair. Kept pairs are recreated from the ToString
    ''' values of their producer and consumer rather than reused. The list is written back even when
    ''' nothing was removed.
    ''' </summary>
    Friend Shared Sub RemoveEventBinding(ByVal definition As ComponentDefinitions.ComponentDefinition, ByVal producer As String, ByVal consumer As String)
        Dim t As ArrayList = CType(definition.GetEventBindingsForSelf, ArrayList)
        Dim newList As New ArrayList
        For Each p As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair In t
            ' A pair is dropped only when both ends match. With producer "A" and consumer "B", the
            ' pair (A,B) is removed, but (A,C) and (B,A) stay. Duplicate copies of (A,B) are all
            ' removed.
            If Not p.Producer.ToString = producer OrElse Not p.Consumer.ToString = consumer Then
                newList.Add(New ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair(p.Producer.ToString, p.Consumer.ToString))
            End If
        Next
        definition.setEventBindingsInSelf(CType(newList, IList))
    End Sub

    ''' <summary>
    ''' "Custom" is a member of EventTypes but is rejected before the loop. As a result, only the
    ''' other 18 member names return True, compared without regard to case: "search" gives True and
    ''' "custom" gives False.
    ''' </summary>
    Friend Shared Function IsEventType(ByVal eventName As String) As Boolean
        Const Custom As String = "Custom"
        If BaseClasses.Utils.StringUtils.InvariantLCase(eventName) = BaseClasses.Utils.StringUtils.InvariantLCase(Custom) Then Return False

        Dim validValues As String() = System.Enum.GetNames(GetType(ComponentHelpers.EventTypes))
        Dim value As String
        For Each value In validValues
            If BaseClasses.Utils.StringUtils.InvariantLCase(value) = BaseClasses.Utils.StringUtils.InvariantLCase(eventName) Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Only the member names matter to IsEventType, because it reads them with Enum.GetNames.
    ''' Renaming or adding a member changes which event name strings are accepted.
    ''' </summary>
    Friend Enum EventTypes
        Custom
        AddRecord
        DataChanged
        DataReaderCreated
        DeleteRecord
        ExportData
        ImportCSV
        ReportData
        ExportToWord
        ExportDataExcel
        FilterData
        LogOut
        Redirect
        ResetData
        ResetFilters
        Search
        UpdateData
        UpdatePanels
        ExpandCollapseRow
    End Enum

    ''' <summary>
    ''' Known names come back in their canonical casing, for example "pagination" gives
    ''' "Pagination". "Any", and any name not listed, including an empty one, map to "UserControl".
    ''' </summary>
    Friend Shared Function MapControlType(ByVal controlType As String) As String
        Const Any As String = "Any"
        Const Button As String = "Button"
        Const Footer As String = "Footer"
        Const Header As String = "Header"
        Const Menu As String = "Menu"
        Const Pagination As String = "Pagination"
        Const RangeFilter As String = "RangeFilter"
        Const Search As String = "Search"
        Const UserControl As String = "UserControl"

        Select Case BaseClasses.Utils.StringUtils.InvariantLCase(controlType)
            Case BaseClasses.Utils.StringUtils.InvariantLCase(Any)
                Return UserControl
            Case BaseClasses.Utils.StringUtils.InvariantLCase(Button)
                Return Button
            Case BaseClasses.Utils.StringUtils.InvariantLCase(Footer)
                Return Footer
            Case BaseClasses.Utils.StringUtils.InvariantLCase(Header)
                Return Header
            Case BaseClasses.Utils.StringUtils.InvariantLCase(Menu)
                Return Menu
            Case BaseClasses.Utils.StringUtils.InvariantLCase(Pagination)
                Return Pagination
            Case BaseClasses.Utils.StringUtils.InvariantLCase(RangeFilter)
                Return RangeFilter
            Case BaseClasses.Utils.StringUtils.InvariantLCase(Search)
                Return Search
            Case BaseClasses.Utils.StringUtils.InvariantLCase(UserControl)
                Return UserControl
            Case Else
                Return UserControl
        End Select
    End Function

    ''' <summary>
    ''' In Visual Basic, Nothing compares equal to "", so both Nothing and an empty class name
    ''' return "" without loading an application definition.
    ''' </summary>
    Friend Shared Function ResolveTemplateName(ByVal className As String) As String
        If className <> "" Then
            Dim t As GalvaVik.Designer.Schema.TableDefinition2 = DesignerContext.LoadApplicationDefinition(className, False)
            Return t.TemplateName
        Else
            Return ""
        End If
    End Function

End Class

Friend Class ApplicationInfo
    Inherits ProcessingThreadBase
    Friend ApplicationPath As String

    Friend Sub New(ByVal appPath As String)
        ApplicationPath = appPath
    End Sub
End Class

Friend Class PagingEventBindings
    ''' <summary>
    ''' This is a plain StartsWith test on either end of the pair, so the name "Pager" also matches
    ''' bindings of a component named "Pager2". Or evaluates both sides.
    ''' </summary>
    Friend Shared Function MatchesPrefix(ByVal name As String, ByVal eventBinding As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair) As Boolean
        If eventBinding.Producer.StartsWith(name) Or eventBinding.Consumer.StartsWith(name) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Two pairs are added, one for each direction: consumer-to-producer first, then
    ''' producer-to-consumer. This makes every generated binding two-way.
    ''' </summary>
    Friend Shared Sub AddBindingPair(ByVal newList As ArrayList, ByVal producer As String, ByVal consumer As String)
        newList.Add(New ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair(consumer, producer))
        newList.Add(New ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair(producer, consumer))
    End Sub

    ''' <summary>
    ''' Every existing binding touching sourceName by prefix is discarded, then 10 member bindings
    ''' are added as two-way pairs, giving 20 new entries. For example, a list of 3 pairs where one
    ''' involves "Pager.PageSize" ends up with 2 + 20 = 22 pairs.
    ''' </summary>
    Friend Shared Sub ReplacePagingBindings(ByRef definition As ComponentDefinitions.ComponentDefinition, ByVal sourceName As String, ByVal targetName As String)
        Dim theList As IList = definition.GetEventBindingsForSelf
        Dim newList As New ArrayList
        For Each eventBinding As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair In theList
            If Not MatchesPrefix(sourceName, eventBinding) Then
                newList.Add(eventBinding)
            End If
        Next

        AddBindingPair(newList, sourceName & ".PageSize", targetName)
        AddBindingPair(newList, sourceName & ".CurrentPage", targetName)
        AddBindingPair(newList, sourceName & ".TotalPages", targetName)
        AddBindingPair(newList, sourceName & ".FirstPage", targetName)
        AddBindingPair(newList, sourceName & ".PreviousPage", targetName)
        AddBindingPair(newList, sourceName & ".NextPage", targetName)
        AddBindingPair(newList, sourceName & ".LastPage", targetName)
        AddBindingPair(newList, sourceName & ".FirstItem", targetName)
        AddBindingPair(newList, sourceName & ".LastItem", targetName)
        AddBindingPair(newList, sourceName & ".TotalItems", targetName)

        definition.setEventBindingsInSelf(CType(newList, IList))
    End Sub

    ''' <summary>
    ''' The filter's old bindings are removed in the same way as for paging, then StartValue and
    ''' EndValue are each bound two-way to the target, which adds 4 pairs.
    ''' </summary>
    Friend Shared Sub ReplaceRangeBindings(ByRef definition As ComponentDefinitions.ComponentDefinition, ByVal filterName As String, ByVal targetName As String)
        Dim theList As IList = definition.GetEventBindingsForSelf
        Dim newList As New ArrayList
        For Each eventBinding As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair In theList
            If Not MatchesPrefix(filterName, eventBinding) Then
                newList.Add(eventBinding)
            End If
        Next
        AddBindingPair(newList, filterName & ".StartValue", targetName)
        AddBindingPair(newList, filterName & ".EndValue", targetName)

        definition.setEventBindingsInSelf(CType(newList, IList))

    End Sub

    ''' <summary>
    ''' After the search component's existing bindings are removed, only SearchArea is bound, giving
    ''' one two-way binding (2 pairs).
    ''' </summary>
    Friend Shared Sub ReplaceSearchBindings(ByRef definition As ComponentDefinitions.ComponentDefinition, ByVal searchName As String, ByVal targetName As String)
        Dim theList As IList = definition.GetEventBindingsForSelf
        Dim newList As New ArrayList
        For Each eventBinding As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair In theList
            If Not MatchesPrefix(searchName, eventBinding) Then
                newList.Add(eventBinding)
            End If
        Next
        AddBindingPair(newList, searchName & ".SearchArea", targetName)
        definition.setEventBindingsInSelf(CType(newList, IList))
    End Sub

End Class

Partial Friend Class ApplicationBuildTask
    Inherits ProcessingThreadBase
    ''' <summary>
    ''' Apart from the two directories, these settings are not used by the check itself; OnDone
    ''' passes them unchanged to EndOpenApplication.
    ''' </summary>
    Friend ApplicationDirectory As String
    Friend BackupDirectory As String
    Friend EnableMenus As Boolean
    Friend OpenApplicationTab As Boolean
    Friend ClearAppWizard As Boolean
    Friend UsedFolderSelectionDialog As Boolean
    Friend NewApp As Boolean
    ''' <summary>
    ''' Process sets this event in its Finally block, and StartWorker waits on it.
    ''' </summary>
    Friend DoneSignal As System.Threading.AutoResetEvent
    ''' <summary>
    ''' Holds the exception thrown by IsModelConverted; it is Nothing after a run that did not
    ''' throw.
    ''' </summary>
    Friend [Error] As Exception
    Friend Succeeded As Boolean

    Friend Sub New(ByVal appDirectory As String, ByVal backupDir As String, ByVal menusEnabled As Boolean, ByVal openAppTab As Boolean, ByVal clearWizard As Boolean, ByVal usedFolderDialog As Boolean, ByVal isNewApp As Boolean)
        Me.ApplicationDirectory = appDirectory
        Me.BackupDirectory = backupDir
        Me.EnableMenus = menusEnabled
        Me.OpenApplicationTab = openAppTab
        Me.ClearAppWizard = clearWizard
        Me.UsedFolderSelectionDialog = usedFolderDialog
        Me.NewApp = isNewApp
    End Sub

    ''' <summary>
    ''' Caching is turned off, and DoneSignal is created before the base worker starts, because
    ''' Process sets that event and must find it in place. WaitOne keeps the calling thread here
    ''' until Process finishes. OnDone therefore runs on this calling thread and reads the final
    ''' Succeeded and Error values.
    ''' </summary>
    Friend Overrides Sub StartWorker()
        DesignerCache.CachingEnabled = False
        Me.DoneSignal = New System.Threading.AutoResetEvent(False)
        MyBase.StartWorker()
        Me.DoneSignal.WaitOne()
        Me.Context.Invoke()
    End Sub

    ''' <summary>
    ''' Succeeded begins as True and is then replaced by the result of IsModelConverted. When an
    ''' exception occurs, Succeeded becomes False and the exception is kept in Error. The Finally
    ''' block sets DoneSignal on every path, so the wait in StartWorker is released even when the
    ''' check fails.
    ''' </summary>
    Protected Overrides Sub Process()
        Me.Succeeded = True
        Me.[Error] = Nothing

        Try
            Me.Succeeded = DesignerContext.IsModelConverted(Me.ApplicationDirectory, Me.BackupDirectory)
        Catch ex As Exception
            Me.Succeeded = False
            Me.[Error] = ex
        Finally
            Me.DoneSignal.Set()
        End Try
    End Sub

    ''' <summary>Hands the outcome to the main window, as OpenApplicationThread does.</summary>
    Private Sub OnDone()
        ' Reached through Context.Invoke in StartWorker, after DoneSignal has fired.
        DesignerUI.Main.MainForm.Instance.EndOpenApplication(Me.Succeeded, Me.[Error], Me.EnableMenus, Me.OpenApplicationTab, Me.ClearAppWizard, Me.UsedFolderSelectionDialog)
    End Sub

    ''' <summary>
    ''' Each read returns a new delegate bound to OnDone for this instance; StartWorker invokes it
    ''' synchronously.
    ''' </summary>
    Friend ReadOnly Property Context() As ApplicationBuildTask.CompletionHandler
        Get
            Return AddressOf Me.OnDone
        End Get
    End Property

    Public Delegate Sub CompletionHandler()
End Class

Friend Class QueryUrl

    Friend FullUrl As String
    Friend BasePath As String
    Friend QueryParameters As ArrayList

    ''' <summary>
    ''' A Nothing or empty url throws ArgumentException. Otherwise the text after the first "?" is
    ''' split on "&amp;", and BasePath becomes the text before that "?". For example,
    ''' "Edit.aspx?id=5&amp;mode=new" gives BasePath "Edit.aspx" and the parameters id=5 and
    ''' mode=new. Because the test is IndexOf &gt; 0, a url that begins with "?" is not parsed:
    ''' BasePath stays the whole string and no parameters are added.
    ''' </summary>
    Friend Sub New(ByVal url As String)
        If IsNothing(url) OrElse url.Length = 0 Then
            Throw New ArgumentException("Invalid url format.")
        End If
        Me.FullUrl = url
        Me.BasePath = url
        Me.QueryParameters = New ArrayList

        If url.IndexOf("?") > 0 Then

            Dim p As String() = url.Substring(url.IndexOf("?") + 1).Split(New Char() {"&"c})
            Dim i As Integer
            For i = 0 To p.Length - 1
                ' A trailing or doubled "&" produces an empty piece, which becomes a parameter
                ' with an empty name and an empty value.
                Dim param As QueryParameter = QueryParameter.FromString(p(i))
                QueryParameters.Add(param)
            Next

            Me.BasePath = url.Substring(0, url.IndexOf("?"))

        End If

    End Sub

    ''' <summary>
    ''' Returns the whole URL including its query string, not BasePath.
    ''' </summary>
    Friend ReadOnly Property PageUrl() As String
        Get
            Return Me.FullUrl
        End Get
    End Property

    ''' <summary>
    ''' This is the same ArrayList the instance holds, so adding to it or removing from it changes
    ''' this QueryUrl.
    ''' </summary>
    Friend ReadOnly Property Parameters() As ArrayList
        Get
            Return Me.QueryParameters
        End Get
    End Property

End Class

Friend Class QueryParameter

    Friend Const NoUrlEncodeMarker As String = "NoUrlEncode"
    Friend Name As String
    Friend Value As String
    Friend [Alias] As String
    Friend SkipEncoding As Boolean
    Friend Kind As QueryParameter.KeyType
    Friend Note As String

    Friend Enum KeyType
        PK
        DK
        FK
        FV
        FVS
        FDV
        PAGE
        PAGECOUNT
        TNAME
        CONSTANT
        TableName
    End Enum

    ''' <summary>
    ''' Leaves every field at its default: Name, Value, Alias and Note are Nothing, SkipEncoding is
    ''' False, and Kind is PK because PK is the first member of KeyType.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Kind is set to PK explicitly; callers that need another kind must set Key afterwards.
    ''' </summary>
    Friend Sub New(ByVal paramName As String, ByVal paramValue As String)
        Name = paramName
        Value = paramValue
        [Alias] = Nothing
        SkipEncoding = False
        Kind = QueryParameter.KeyType.PK
        Note = Nothing
    End Sub

    ''' <summary>
    ''' One name=value pair of a query string, split at the first "=" ("a=b=c" gives a and b=c);
    ''' a pair without "=" is a name with an empty value.
    ''' </summary>
    Friend Shared Function FromString(ByVal pair As String) As QueryParameter
        Dim pos As Integer = pair.IndexOf("=")
        If pos < 0 Then
            Return New QueryParameter(pair, "")
        End If
        Return New QueryParameter(pair.Substring(0, pos), pair.Substring(pos + 1))
    End Function

    Friend Property ParameterName() As String
        Get
            Return Name
        End Get
        Set(ByVal newValue As String)
            Name = newValue
        End Set
    End Property

    Friend Property ParameterValue() As String
        Get
            Return Value
        End Get
        Set(ByVal newValue As String)
            Value = newValue
        End Set
    End Property

    ''' <summary>
    ''' Returns the text after the first "=" in Value. For example, "id=5" gives "5" and "a=b=c"
    ''' gives "b=c". Value comes back unchanged when it has no "=" (for example "5") or ends with
    ''' "=" (for example "id="). If Value is Nothing, calling IndexOf throws.
    ''' </summary>
    Friend ReadOnly Property ValueWithoutPrefix() As String
        Get
            Dim pos As Integer = Value.IndexOf("=")
            If pos < 0 OrElse Value.EndsWith("=") Then
                Return Value
            Else
                Return Value.Substring(pos + 1)
            End If
        End Get
    End Property

    Friend Property AliasName() As String
        Get
            Return [Alias]
        End Get
        Set(ByVal newValue As String)
            [Alias] = newValue
        End Set
    End Property

    Friend Property IsSkipEncoding() As Boolean
        Get
            Return SkipEncoding
        End Get
        Set(ByVal newValue As Boolean)
            SkipEncoding = newValue
        End Set
    End Property

    Friend Property Key() As QueryParameter.KeyType
        Get
            Return Kind
        End Get
        Set(ByVal newValue As QueryParameter.KeyType)
            Kind = newValue
        End Set
    End Property

    Friend Property NoteText() As String
        Get
            Return Note
        End Get
        Set(ByVal newValue As String)
            Note = newValue
        End Set
    End Property

End Class

''' <summary>
''' Start returns as soon as the first thread is launched. That thread starts a second thread to run
''' Action and waits up to TimeoutSeconds for it. The caller is not told whether the action finished
''' or was aborted.
''' </summary>
Friend Class TimeoutRunner
    Friend Action As System.Threading.ThreadStart
    Friend TimeoutSeconds As Integer
    Friend ThreadPriorityLevel As System.Threading.ThreadPriority
    Friend CompletedSignal As System.Threading.AutoResetEvent
    Friend Sub Start(ByVal func As System.Threading.ThreadStart, ByVal seconds As Integer, Optional ByVal priority As System.Threading.ThreadPriority = System.Threading.ThreadPriority.Lowest)

        Me.Action = func
        Me.TimeoutSeconds = seconds
        Me.ThreadPriorityLevel = priority

        Dim runner As New System.Threading.Thread(AddressOf Me.RunFunc)
        runner.Priority = Me.ThreadPriorityLevel
        runner.Name = "Timeout Thread - 1st-" & DesignerUtilities.NextCallNumber(False)

        runner.Start()

    End Sub

    ''' <summary>
    ''' CompletedSignal is created on the first thread before the second thread starts, so RunFunc2
    ''' always finds the event in place when it calls Set.
    ''' </summary>
    Private Sub RunFunc()

        ' Run the function in a seperate thread so that later it can be stoped.
        Me.CompletedSignal = New System.Threading.AutoResetEvent(False)

        Dim w As New System.Threading.Thread(AddressOf Me.RunFunc2)
        w.Priority = Me.ThreadPriorityLevel
        w.Name = "Timeout Thread - 2nd-" & DesignerUtilities.NextCallNumber(False)

        ' Create a thread to call the passed in function.  So here we already have two threads.

        Me.CompletedSignal.Reset()

        w.Start()

        ' The wait returns False if the action has not signalled within TimeoutSeconds; with 5
        ' seconds and an action that needs 8, Abort is called after about 5. With 0 the signal is
        ' checked once without waiting.
        If Not Me.CompletedSignal.WaitOne(TimeSpan.FromSeconds(Me.TimeoutSeconds), False) Then
            ' The function did not finish within 'duration' seconds, so its thread is stopped.
            w.Abort()
        End If

    End Sub

    ''' <summary>
    ''' The signal is set only after Action returns normally. If Action throws, the signal stays
    ''' unset and the first thread waits out the full timeout.
    ''' </summary>
    Private Sub RunFunc2()

        ' Run our function of interest
        Me.Action.Invoke()

        ' Signal we exited 'normally'.
        Me.CompletedSignal.Set()
    End Sub

End Class
End Namespace
