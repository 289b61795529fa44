' Routes notifications from remoting and pool threads to the WPF window held in EventConsumer, and
' raises shared events there, so GUI handlers run on that window's dispatcher thread. Receivers in
' Network.Services wrap a call to an On... method in a MethodInvocation and pass it to
' ProcessInvocationAsynchronously. That method queues the call on a pool thread, and
' DispatchInvocationToGuiThread then moves it onto the dispatcher. Each On... method follows one
' pattern: off the dispatcher thread it calls itself again through Dispatcher.Invoke, which blocks
' the caller until the GUI thread has run it. EventConsumer must be set, which
' SetupNetworkEnvironment does, before any of these methods runs.
Imports System.Threading
Imports System.Windows
Imports Belikov.GenuineChannels
Imports Ixretix.OnlineServices.OSCommon
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Entities

Namespace Network
    Public Class NetworkEvents

        Public Delegate Sub MethodInvokerEventHandler()
        Public Delegate Sub NotificationOfAlertChangeEventHandler(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Alert As Alert)
        Public Delegate Sub NotificationOfAlertTestFiredEventHandler(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Alert As Alert)
        Public Delegate Sub NotificationOfMemberChangeEventHandler(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Member As Member)
        Public Delegate Sub PermissionChangedEventHandler(ByVal p_Member As Member)

        Public Shared Sub ProcessInvocationAsynchronously(ByVal p_MethodInvocation As MethodInvocation)
            ' The pool thread lets the remote callback return at once, because the later
            ' Dispatcher.Invoke blocks whichever thread calls it.
            Utilities.GenuineThreadPool.QueueUserWorkItem(AddressOf DispatchInvocationToGuiThread, p_MethodInvocation, True)
        End Sub

        ''' <summary>
        ''' Takes Object to match WaitCallback. Off the GUI thread it calls itself through Invoke
        ''' with the same argument; on that second pass the check fails and the invocation runs on
        ''' the GUI thread.
        ''' </summary>
        Public Shared Sub DispatchInvocationToGuiThread(ByVal p_MethodInvocationAsObject As Object)
            If (EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                EventConsumer.Dispatcher.Invoke(New WaitCallback(AddressOf DispatchInvocationToGuiThread), _
                                                p_MethodInvocationAsObject)
                Exit Sub
            End If

            ' The argument must be a MethodInvocation, or the cast throws InvalidCastException.
            CType(p_MethodInvocationAsObject, MethodInvocation).Invoke()
        End Sub

        ''' <summary>
        ''' Its Dispatcher defines the GUI thread for every method here. SetupNetworkEnvironment
        ''' leaves it unchanged when it is passed Nothing.
        ''' </summary>
        Public Shared Property EventConsumer As Window

#Region "Permission Added"
        Public Shared Event PermissionChanged As PermissionChangedEventHandler

        ''' <summary>
        ''' NotificationOfPermissionChange and SetupNetworkEnvironment call this directly rather
        ''' than through the pool, so their thread waits until the handlers finish.
        ''' </summary>
        Public Shared Sub OnPermissionChanged(ByVal p_Member As Member)
            If (EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                EventConsumer.Dispatcher.Invoke(New PermissionChangedEventHandler(AddressOf OnPermissionChanged), p_Member)
                Exit Sub
            End If

            ' With no subscribed handlers, RaiseEvent does nothing; the same holds for each event
            ' below.
            RaiseEvent PermissionChanged(p_Member)
        End Sub
#End Region

#Region "InvalidateData"

        Public Shared Event InvalidateData As MethodInvokerEventHandler

        ''' <summary>
        '''Invalidates Data in the Gui and will cause it to be reloaded. 
        ''' </summary> 
        Public Shared Sub OnInvalidateData()
            ' Reached after a successful SetupNetworkEnvironment and when the server calls
            ' ReloadAlertInformation.
            If (EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                EventConsumer.Dispatcher.Invoke(New MethodInvokerEventHandler(AddressOf OnInvalidateData))
                Exit Sub
            End If
            RaiseEvent InvalidateData()

        End Sub
#End Region

#Region "Network Status Changed"

        Public Shared Event NetworkStatusChanged As MethodInvokerEventHandler

        ''' <summary>
        ''' Triggered by the RemoteServices ConnectionEstablished and ConnectionIsReestablished
        ''' setters only when a value changes. The event carries no arguments, so handlers read
        ''' those properties for the new state.
        ''' </summary>
        Public Shared Sub OnNetworkStatusChanged()
            If (EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                EventConsumer.Dispatcher.Invoke(New MethodInvokerEventHandler(AddressOf OnNetworkStatusChanged))
                Exit Sub
            End If
            RaiseEvent NetworkStatusChanged()
        End Sub

#End Region

#Region "Notification of Event Failure"
        Public Shared Event NotificationOfEventFailure As MethodInvokerEventHandler

        ''' <summary>
        ''' Reached through NotificationOfEventFailure.EventFailed, which login passes to each
        ''' subscription call.
        ''' </summary>
        Public Shared Sub OnNotificationOfEventFailure()
            If (EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                EventConsumer.Dispatcher.Invoke(New MethodInvokerEventHandler(AddressOf OnNotificationOfEventFailure))
                Exit Sub
            End If
            RaiseEvent NotificationOfEventFailure()
        End Sub
#End Region

#Region "Notification of Member Change"
        Public Shared Event NotificationOfMemberChange As NotificationOfMemberChangeEventHandler

        Public Shared Sub OnNotificationOfMemberChange(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Member As Member)
            If (EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                ' Invoke's argument array must follow the delegate's parameter order, type of
                ' change then member.
                EventConsumer.Dispatcher.Invoke(New NotificationOfMemberChangeEventHandler(AddressOf OnNotificationOfMemberChange), _
                                                p_TypeOfChange, _
                                                p_Member)
                Exit Sub
            End If

            RaiseEvent NotificationOfMemberChange(p_TypeOfChange, p_Member)
        End Sub
#End Region



#Region "Notification of AlertTest"
        Public Shared Event NotificationOfAlertTest As NotificationOfAlertTestFiredEventHandler

        ''' <summary>
        ''' Fed by ReceiverOfAlertTestNotifications, which setup subscribes only when the member's
        ''' Permissions include the Tester bit.
        ''' </summary>
        Public Shared Sub OnNotificationOfAlertTest(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Alert As Alert)
            If (EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                EventConsumer.Dispatcher.Invoke(New NotificationOfAlertTestFiredEventHandler(AddressOf OnNotificationOfAlertTest), _
                    p_TypeOfChange, p_Alert)
                Exit Sub
            End If

            RaiseEvent NotificationOfAlertTest(p_TypeOfChange, p_Alert)
        End Sub
#End Region

#Region "Notification of ALert Change"

        Public Shared Event NotificationOfAlertChange As NotificationOfAlertChangeEventHandler
        ''' <summary>
        ''' Fed by ReceiverOfAlertChangeNotifications.AlertChanged. It is kept separate from
        ''' NotificationOfAlertTest even though both take the same parameter types.
        ''' </summary>
        Public Shared Sub OnNotificationOfAlertChange(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Alert As Alert)
            If (EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                EventConsumer.Dispatcher.Invoke(New NotificationOfAlertChangeEventHandler(AddressOf OnNotificationOfAlertChange), p_TypeOfChange, p_Alert)
                Exit Sub
            End If

            RaiseEvent NotificationOfAlertChange(p_TypeOfChange, p_Alert)
        End Sub



#End Region


    End Class
End Namespace
