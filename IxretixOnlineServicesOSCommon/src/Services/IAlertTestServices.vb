Namespace Services
    Public Interface IAlertTestServices
        ''' <summary>
        ''' Same shape as SubscribeToChanges, but p_Receiver exposes only AlertTestFired.
        ''' </summary>
        Sub SubscribeToAlertTests(ByVal p_Receiver As IReceiverOfAlertTestNotifications, ByVal p_NotificationOfEventFailure As INotificationOfEventFailure)
    End Interface
End Namespace
