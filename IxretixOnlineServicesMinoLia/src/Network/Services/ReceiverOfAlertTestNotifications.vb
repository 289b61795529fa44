Imports System.Runtime.Remoting
Imports Belikov.GenuineChannels
Imports Ixretix.OnlineServices.OSCommon
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Entities
Imports Ixretix.OnlineServices.OSCommon.Services
Imports Ixretix.OnlineServices.MinoLia.Network

Namespace Network.Services
    ''' <summary>
    ''' Subscribed only for members with the Tester permission.
    ''' </summary>
    Public Class ReceiverOfAlertTestNotifications
        Inherits MarshalByRefObject
        Implements IReceiverOfAlertTestNotifications

        ''' <summary>
        ''' When the event is activiated, each class that is implemting the MarshalByRef object
        ''' should eliminate the lease after the object is instantiated.
        ''' </summary>
        Public Overrides Function InitializeLifetimeService() As Object
            ' Returning Nothing gives an infinite lease, so remoting keeps this receiver alive
            ' while the server holds it.
            Return Nothing
        End Function

        Public Sub AlertTestFired(p_TypeOfChange As TypeOfChange, p_Alert As Alert) Implements IReceiverOfAlertTestNotifications.AlertTestFired

            ' Go ahead and put all of the events here 
            Dim lMethodInvocation As New MethodInvocation(New NetworkEvents.NotificationOfAlertTestFiredEventHandler(AddressOf NetworkEvents.OnNotificationOfAlertTest), New Object() {p_TypeOfChange, p_Alert})
            ' Queued so the server's call returns without waiting for the UI thread.
            NetworkEvents.ProcessInvocationAsynchronously(lMethodInvocation)

        End Sub
    End Class

End Namespace
