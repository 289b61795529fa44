' Stand-in for the Genuine Channels library: URL parsing, tick-count deadlines, the global
' channel event and the exception the callers catch.
Imports System.Runtime.Serialization
Imports System.Threading

Public NotInheritable Class GenuineUtility
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Splits scheme://host:port/object into the channel part, which it returns, and the object URI.
    ''' </summary>
    Public Shared Function Parse(ByVal p_Url As String, ByRef p_ObjectUri As String) As String
        p_ObjectUri = Nothing
        Dim schemeEnd As Integer = p_Url.IndexOf("://")
        If schemeEnd < 0 Then Return Nothing
        Dim slash As Integer = p_Url.IndexOf("/"c, schemeEnd + 3)
        If slash < 0 Then Return p_Url
        p_ObjectUri = p_Url.Substring(slash + 1)
        Return p_Url.Substring(0, slash)
    End Function

    ''' <summary>
    ''' A deadline in Environment.TickCount units; it wraps as the tick count does.
    ''' </summary>
    Public Shared Function GetTimeout(ByVal p_TimeSpan As TimeSpan) As Integer
        Return Wrap(CLng(Environment.TickCount) + CLng(p_TimeSpan.TotalMilliseconds))
    End Function

    Public Shared Function IsTimeoutExpired(ByVal p_Timeout As Integer) As Boolean
        Return Wrap(CLng(Environment.TickCount) - p_Timeout) >= 0
    End Function

    Private Shared Function Wrap(ByVal p_Value As Long) As Integer
        Return CInt(((p_Value + 2147483648L) And &HFFFFFFFFL) - 2147483648L)
    End Function
End Class

Public Enum GenuineEventType
    ConnectionEstablished
    ControlChannelIsReestablished
    ConnectionIsOutOfReach
    CommonConnectionFailure
    EncryptionFailure
    ZpaAuthorizationFailure
    AuthorizationFailure
    AutoDiscoveryIsFailed
End Enum

Public Class GenuineEventArgs
    Inherits EventArgs

    Public Sub New(ByVal p_EventType As GenuineEventType)
        EventType = p_EventType
    End Sub

    Public ReadOnly Property EventType As GenuineEventType
End Class

Public Delegate Sub GenuineChannelsGlobalEventHandler(ByVal sender As Object, ByVal e As GenuineEventArgs)

Public NotInheritable Class GenuineGlobalEventProvider
    Private Sub New()
    End Sub

    Public Shared Event GenuineChannelsGlobalEvent As GenuineChannelsGlobalEventHandler

    ''' <summary>
    ''' Raised on a pool thread, never on the thread whose call caused it.
    ''' </summary>
    Friend Shared Sub Fire(ByVal p_Sender As Object, ByVal p_EventType As GenuineEventType)
        ThreadPool.QueueUserWorkItem(Sub(state) RaiseEvent GenuineChannelsGlobalEvent(p_Sender, New GenuineEventArgs(p_EventType)))
    End Sub
End Class

Public NotInheritable Class GenuineExceptions
    Private Sub New()
    End Sub

    <Serializable()> _
    Public Class PasswordKnowledgeIsNotProved
        Inherits Exception

        Public Sub New()
            MyBase.New("The login is unknown or the knowledge of its password is not proved.")
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
End Class
