' Forwards documentation status and error messages to MessageHub: status as Information, errors as
' Warning, both at Normal priority. As a MarshalByRefObject it can be called from another
' AppDomain, and its lifetime override gives the lease a zero initial time, which remoting treats
' as never expiring.
Option Strict On
Option Explicit On

Imports System.Runtime.Remoting.Lifetime
Imports System.Runtime.Remoting


Namespace Designer

    Public Class DocumentationMessageRecipient
        Inherits MarshalByRefObject
        Implements IMessageRecipient

        Public Sub DisplayStatusMessage(ByVal message As String) Implements IMessageRecipient.DisplayStatusMessage

            MessageHub.PostMessage(MessageHub.MessageLevel.Information, message, MessageHub.MessagePriority.Normal, False)

        End Sub

        Public Sub DisplayErrorMessage(ByVal message As String) Implements IMessageRecipient.DisplayErrorMessage

            MessageHub.PostMessage(MessageHub.MessageLevel.Warning, message, MessageHub.MessagePriority.Normal, False)

        End Sub

        ' Override InitializeLifetimeService to prevent this object from
        ' sponsoring itself.
        Public Overrides Function InitializeLifetimeService() As Object
            Dim lease As ILease = CType(MyBase.InitializeLifetimeService(), ILease)
            ' Lease times can only be set while the lease is still in its Initial state.
            If Not IsNothing(lease) AndAlso lease.CurrentState = LeaseState.Initial Then
                lease.InitialLeaseTime = TimeSpan.Zero
            End If
            Return lease
        End Function

    End Class
End Namespace
