Imports System.Collections

Namespace Designer

    ''' <summary>
    ''' Rebuilds the producer-consumer event bindings between a panel's members and a table in a
    ''' component definition.
    ''' </summary>
    Public Class EventBindingFactory

        Public Shared Function EventReferencesThisPanel(ByVal panelName As String, ByVal evt As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair) As Boolean
            ' This is a prefix match on either end that includes the dot, so "Pager1" does not match "Pager10.PageSize".
            ' Or does not short-circuit, so both StartsWith calls always run.
            If (evt.Producer.StartsWith(panelName & ".") Or evt.Consumer.StartsWith(panelName & ".")) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Adds two pairs, table to panel member and panel member to table, so data flows both
        ''' ways. Existing duplicates are not checked.
        ''' </summary>
        Public Shared Sub GenerateSymmetricEventBindings(ByVal eventList As ArrayList, ByVal panelControlName As String, ByVal tableName As String)
            ' Create bindings for data from table to panel
            eventList.Add(New ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair(tableName, panelControlName))

            ' Create bindings for data from panel to table
            eventList.Add(New ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair(panelControlName, tableName))
        End Sub

        ''' <summary>
        ''' Replaces every binding that references panelName with twenty new pairs: ten members,
        ''' each bound in both directions to tableName. Running it again therefore does not add
        ''' duplicates.
        ''' </summary>
        Public Shared Sub SavePaginationEvents(ByRef cdfComponent As ComponentDefinitions.ComponentDefinition, ByVal panelName As String, ByVal tableName As String)
            Dim oldBindList As IList = cdfComponent.GetEventBindingsForSelf() ' Gets a copy of events bindings
            ' from CDF and store in a List.
            Dim newBindList As ArrayList = New ArrayList() ' This will hold the events bindings after
            ' ditching older bindings for this panel.

            ' First loop over events collection and ditch older bindings
            ' associated with this panel instance so that we don't have duplicates.
            For Each evt As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair In oldBindList
                If Not EventReferencesThisPanel(panelName, evt) Then
                    newBindList.Add(evt)
                End If
            Next

            ' Now create new bindings for this panel
            GenerateSymmetricEventBindings(newBindList, (panelName & ".PageSize"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".CurrentPage"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".TotalPages"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".FirstPage"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".PreviousPage"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".NextPage"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".LastPage"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".FirstItem"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".LastItem"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".TotalItems"), tableName)
            cdfComponent.setEventBindingsInSelf(newBindList)
        End Sub

        ''' <summary>
        ''' Same replacement as SavePaginationEvents, but for the start and end values, which gives
        ''' four pairs.
        ''' </summary>
        Public Shared Sub SaveRangeFilterEvents(ByRef cdfComponent As ComponentDefinitions.ComponentDefinition, ByVal panelName As String, ByVal tableName As String)
            Dim oldBindList As IList = cdfComponent.GetEventBindingsForSelf() ' Gets a copy of events bindings
            ' from CDF and store in a List.
            Dim newBindList As ArrayList = New ArrayList() ' This will hold the events bindings after
            ' ditching older bindings for this panel.

            ' First loop over events collection and ditch older bindings
            ' associated with this panel instance so that we don't have duplicates.

            For Each evt As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair In oldBindList
                If Not EventReferencesThisPanel(panelName, evt) Then
                    newBindList.Add(evt)
                End If
            Next

            ' Now create new bindings for this panel
            GenerateSymmetricEventBindings(newBindList, (panelName & ".StartValue"), tableName)
            GenerateSymmetricEventBindings(newBindList, (panelName & ".EndValue"), tableName)

            cdfComponent.setEventBindingsInSelf(newBindList)
        End Sub

        ''' <summary>
        ''' Same replacement with the single SearchArea member, which gives two pairs.
        ''' </summary>
        Public Shared Sub SaveSearchEvents(ByRef cdfComponent As ComponentDefinitions.ComponentDefinition, ByVal panelName As String, ByVal tableName As String)
            Dim oldBindList As IList = cdfComponent.GetEventBindingsForSelf() ' Gets a copy of events bindings
            ' from CDF and store in a List.
            Dim newBindList As ArrayList = New ArrayList() ' This will hold the events bindings after
            ' ditching older bindings for this panel.

            ' First loop over events collection and ditch older bindings
            ' associated with this panel instance so that we don't have duplicates.
            For Each evt As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair In oldBindList
                If Not EventReferencesThisPanel(panelName, evt) Then
                    newBindList.Add(evt)
                End If
            Next

            ' Now create new bindings for this panel
            GenerateSymmetricEventBindings(newBindList, (panelName & ".SearchArea"), tableName)

            cdfComponent.setEventBindingsInSelf(newBindList)
        End Sub

    End Class

End Namespace
