Namespace Services
    Public Interface INotificationOfEventFailure
        ''' <summary>
        ''' Carries no arguments, so the callee learns nothing beyond the call itself.
        ''' </summary>
        Sub EventFailed()
    End Interface
End Namespace
