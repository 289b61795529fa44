Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects

Namespace Services
    Public Interface INotificationOfPermissionChange
        ''' <summary>
        ''' The affected member arrives whole, with its Permissions flags inside it.
        ''' </summary>
        Sub PermissionChanged(ByVal p_AffectedMember As Member)
    End Interface
End Namespace
