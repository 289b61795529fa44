Imports System.Runtime.Remoting
Imports Belikov.GenuineChannels
Imports Ixretix.OnlineServices.OSCommon
Imports Ixretix.OnlineServices.OSCommon.Services
Imports Ixretix.OnlineServices.MinoLia.Network

Namespace Network.Services
    ''' <summary>
    ''' All services in the remote services context are MarshalByRef Objects!!
    ''' </summary>
    Public Class NotificationOfEventFailure
        Inherits MarshalByRefObject
        Implements INotificationOfEventFailure

        ''' <summary>
        ''' When the event is activiated, each class that is implemting the MarshalByRef object
        ''' should eliminate the lease after the object is instantiated.
        ''' </summary>
        Public Overrides Function InitializeLifetimeService() As Object
            ' Returning Nothing gives an infinite lease, so remoting does not disconnect this
            ' receiver while the server still holds a reference to it.
            Return Nothing
        End Function

        ''' <summary>
        ''' Represents, on a client side basis, an existing event that something is listening for.  If the code line 
        ''' does not exist here, then the remoting layer will fail and cause an exception to be thrown.
        ''' </summary>
        Public Sub EventFailed() Implements INotificationOfEventFailure.EventFailed

            ' The empty argument array matches the parameterless delegate. The call is queued so
            ' the server's call returns without waiting for the UI thread.
            Dim lMethodInvocation As New MethodInvocation(New NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents.OnNotificationOfEventFailure), New Object() {})
            NetworkEvents.ProcessInvocationAsynchronously(lMethodInvocation)
        End Sub
    End Class
End Namespace
