Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Entities

Namespace Services
    Public Interface IReceiverOfAlertChangeNotifications
        ''' <summary>
        ''' Carries no alert, so any reloaded data has to come from another call, such as GetAlert.
        ''' </summary>
        Sub ReloadAlertInformation()
        Sub AlertChanged(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Alert As Alert)
    End Interface
End Namespace
