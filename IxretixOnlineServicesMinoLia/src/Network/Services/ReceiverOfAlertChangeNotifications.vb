Imports System.Runtime.Remoting
Imports Belikov.GenuineChannels
Imports Ixretix.OnlineServices.OSCommon
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Entities
Imports Ixretix.OnlineServices.OSCommon.Services
Imports Ixretix.OnlineServices.MinoLia.Network

Namespace Network.Services

    ''' <summary>
    ''' All services in the remote services context are MarshalByRef Objects!!
    ''' </summary>
    Public Class ReceiverOfAlertChangeNotifications
        Inherits MarshalByRefObject
        Implements IReceiverOfAlertChangeNotifications

        ''' <summary>
        ''' When the event is activiated, each class that is implemting the MarshalByRef object
        ''' should eliminate the lease after the object is instantiated.
        ''' </summary>
        Public Overrides Function InitializeLifetimeService() As Object
            ' Returning Nothing gives an infinite lease, so the subscription made at login keeps a
            ' live receiver.
            Return Nothing
        End Function

        Public Sub ReloadAlertInformation() Implements IReceiverOfAlertChangeNotifications.ReloadAlertInformation

            ' Mapped to InvalidateData, so the UI reloads all of its data instead of applying a
            ' single alert.
            Dim lMethodInvocation As New MethodInvocation(New NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents.OnInvalidateData), New Object() {})
            NetworkEvents.ProcessInvocationAsynchronously(lMethodInvocation)
        End Sub

        ''' <summary>
        ''' Represents, on a client side basis, an existing event that something is listening for.  If the code line 
        ''' does not exist here, then the remoting layer will fail.
        ''' </summary>
        Public Sub AlertChanged(p_TypeOfChange As TypeOfChange, p_Alert As Alert) Implements IReceiverOfAlertChangeNotifications.AlertChanged
            ' The argument order must match the delegate, with the change type first and then the
            ' alert. The call is queued so the server's call returns at once.
            Dim lMethodInvocation As New MethodInvocation(New NetworkEvents.NotificationOfAlertChangeEventHandler(AddressOf NetworkEvents.OnNotificationOfAlertChange), New Object() {p_TypeOfChange, p_Alert})
            NetworkEvents.ProcessInvocationAsynchronously(lMethodInvocation)

        End Sub

    End Class
End Namespace
