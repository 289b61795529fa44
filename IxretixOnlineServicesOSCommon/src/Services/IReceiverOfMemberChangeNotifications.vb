Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Entities

Namespace Services
    Public Interface IReceiverOfMemberChangeNotifications
        Sub MemberChanged(ByVal p_TypeOfChange As TypeOfChange, ByVal p_Member As Member)
        ''' <summary>
        ''' Carries no member or change type, unlike MemberChanged above.
        ''' </summary>
        Sub AllMemberChanged()
    End Interface
End Namespace
