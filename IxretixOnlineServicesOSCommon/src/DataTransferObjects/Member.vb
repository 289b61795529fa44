Namespace DataTransferObjects
    ''' <summary>
    ''' A member's credentials and permissions as they travel between client and server.
    ''' </summary>
    <Serializable()> _
    Public Class Member
        Public Property UserName As String
        Public Property Password As String
        Public Property Permissions As Permission
    End Class
End Namespace
