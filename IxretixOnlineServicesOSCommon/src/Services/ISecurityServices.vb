Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects

Namespace Services
    Public Interface ISecurityServices
        ''' <summary>
        ''' Throws when the client's version is not served.
        ''' </summary>
        Sub CheckVersion(ByVal p_Major As Integer, ByVal p_Minor As Integer)
        ''' <summary>
        ''' The credentials travel with the call's security context, not as arguments.
        ''' </summary>
        Function Login() As Member
    End Interface
End Namespace
