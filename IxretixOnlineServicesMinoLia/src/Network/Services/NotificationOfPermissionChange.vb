' The client publishes this as NotificationOfPermissionChange.rem during setup. When the server
' calls PermissionChanged, the member is forwarded to NetworkEvents.OnPermissionChanged.
Imports System.Runtime.Remoting
Imports Belikov.GenuineChannels
Imports Ixretix.OnlineServices.OSCommon
Imports Ixretix.OnlineServices.OSCommon.Services
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.MinoLia.Network

Namespace Network.Services
    Public Class NotificationOfPermissionChange
        Inherits MarshalByRefObject
        Implements INotificationOfPermissionChange

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        Public Sub PermissionChanged(p_AffectedMember As Member) Implements INotificationOfPermissionChange.PermissionChanged
            ' This skips the thread pool, so the remote call blocks until the GUI handlers return.
            NetworkEvents.OnPermissionChanged(p_AffectedMember)
        End Sub


    End Class
End Namespace
