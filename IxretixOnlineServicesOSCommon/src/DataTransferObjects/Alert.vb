Namespace DataTransferObjects
    ''' <summary>
    ''' An alert as the server hands it to the clients.
    ''' </summary>
    <Serializable()> _
    Public Class Alert
        Public Property Title As String
        Public Property HTMLContent As String
    End Class
End Namespace
