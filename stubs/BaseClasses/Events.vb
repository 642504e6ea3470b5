' Stands in for the event bindings of the outside BaseClasses runtime library: the interfaces of a
' control that raises application events (producer) and of one that receives them (consumer), and
' the registration a generated page's Init handler makes for each binding of the page
' (RegisterEventConsumer(CType(consumer, IEventConsumer), CType(producer, IEventProducer), False)).
Imports System.Runtime.CompilerServices

Namespace BaseClasses

    ''' <summary>The event-binding interfaces of generated pages and their registration.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    ''' <summary>A control that raises application events.</summary>
    Public Interface IEventProducer
    End Interface

    ''' <summary>A control or page that receives the application events of its producers.</summary>
    Public Interface IEventConsumer
    End Interface

    ''' <summary>An application event and the consumers registered with each producer.</summary>
    Public Class ApplicationEventArgs
        Inherits EventArgs

        Private Shared ReadOnly Consumers As New ConditionalWeakTable(Of IEventProducer, List(Of IEventConsumer))

        ''' <summary>
        ''' Registers consumer with producer (once); replace drops the producer's earlier consumers
        ''' first. A control missing from the page (Nothing) registers nothing.
        ''' </summary>
        Public Shared Sub RegisterEventConsumer(ByVal consumer As IEventConsumer, ByVal producer As IEventProducer, ByVal replace As Boolean)
            If consumer Is Nothing OrElse producer Is Nothing Then Return
            SyncLock Consumers
                Dim list As List(Of IEventConsumer) = Consumers.GetOrCreateValue(producer)
                If replace Then list.Clear()
                If Not list.Contains(consumer) Then list.Add(consumer)
            End SyncLock
        End Sub

    End Class

End Namespace
