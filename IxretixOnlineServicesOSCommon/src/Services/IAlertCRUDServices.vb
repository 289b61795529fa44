Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects

Namespace Services
    Public Interface IAlertCRUDServices
        Function GetAlert() As Alert
        ''' <summary>
        ''' Takes two callback objects: p_Receiver exposes alert changes and reloads, and the other
        ''' exposes EventFailed.
        ''' </summary>
        Sub SubscribeToChanges(ByVal p_Receiver As IReceiverOfAlertChangeNotifications, ByVal p_NotificationOfEventFailure As INotificationOfEventFailure)
    End Interface
End Namespace
