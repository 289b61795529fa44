' Remoting endpoint that receives member-change callbacks. Each callback wraps a NetworkEvents
' handler and its arguments in a MethodInvocation and passes it to
' NetworkEvents.ProcessInvocationAsynchronously, so no handling happens inside the callback
' itself.
Imports Ixretix.OnlineServices.OSCommon.Services
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Entities
Namespace Network.Services
Public Class  ReceiverOfMemberChangeNotifications
    Inherits MarshalByRefObject
    Implements IReceiverOfMemberChangeNotifications
#Region "Methods"
    Public Sub MemberChanged(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Member As Member) Implements IReceiverOfMemberChangeNotifications.MemberChanged
        ' The change type and member are passed on unchanged as the invocation's arguments, to be
        ' delivered to OnNotificationOfMemberChange.
        Dim MethInv As New MethodInvocation(New NetworkEvents.NotificationOfMemberChangeEventHandler(AddressOf NetworkEvents.OnNotificationOfMemberChange), p_TypeOfChange, p_Member)
        NetworkEvents.ProcessInvocationAsynchronously(MethInv)
    End Sub
    Public Sub AllMemberChanged() Implements IReceiverOfMemberChangeNotifications.AllMemberChanged
        ' No argument is needed, because a change to all members is handled by invalidating the
        ' data rather than by updating one member.
        Dim MethInv As New MethodInvocation(New NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents.OnInvalidateData))
        NetworkEvents.ProcessInvocationAsynchronously(MethInv)
    End Sub

    ''' <summary>
    ''' Returning Nothing gives the remoting object an infinite lease, so it is not disconnected
    ''' while the server still holds a reference.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
#End Region
End Class
End Namespace
