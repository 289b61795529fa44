' Stand-in for the Genuine Channels library: a gtcp:// channel that hands its work on to .NET
' remoting's own TcpChannel and reports when a server it talks to is reached or lost.
Imports System.Collections
Imports System.Net.Sockets
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Serialization.Formatters
Imports Belikov.GenuineChannels.DotNetRemotingLayer
Imports Belikov.GenuineChannels.TransportContext
Imports Belikov.GenuineChannels.Utilities

Namespace TransportContext
    Public Interface ITransportContext
        ReadOnly Property KnownHosts As KnownHosts
    End Interface

    ''' <summary>
    ''' The hosts a channel has been asked to reach, by their channel part (gtcp://host:port).
    ''' </summary>
    Public Class KnownHosts
        Private m_Hosts As New Dictionary(Of String, HostInformation)

        Default Public ReadOnly Property Item(ByVal p_Uri As String) As HostInformation
            Get
                SyncLock m_Hosts
                    If Not m_Hosts.ContainsKey(p_Uri) Then m_Hosts.Add(p_Uri, New HostInformation(p_Uri))
                    Return m_Hosts(p_Uri)
                End SyncLock
            End Get
        End Property

        Friend Function ToArray() As HostInformation()
            SyncLock m_Hosts
                Return New List(Of HostInformation)(m_Hosts.Values).ToArray()
            End SyncLock
        End Function
    End Class

    Public Class HostInformation
        Friend IsConnected As Boolean

        Friend Sub New(ByVal p_Url As String)
            Url = p_Url
        End Sub

        Public ReadOnly Property Url As String
    End Class
End Namespace

Namespace DotNetRemotingLayer
    Public MustInherit Class BasicChannelWithSecurity
        Implements ITransportContext

        Public ReadOnly Property ITransportContext As ITransportContext
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property KnownHosts As New KnownHosts() Implements ITransportContext.KnownHosts
    End Class
End Namespace

Namespace GenuineTcp
    ''' <summary>
    ''' Sends to gtcp://host:port/object over tcp://host:port/object and listens for callbacks on
    ''' the "port" property, or on a free port when none is named.
    ''' </summary>
    Public Class GenuineTcpChannel
        Inherits BasicChannelWithSecurity
        Implements IChannelSender, IChannelReceiver, ITimerConsumer

        Private Const Scheme As String = "gtcp://"
        Private m_TcpChannel As TcpChannel

        Public Sub New(ByVal p_Properties As IDictionary, ByVal p_ClientSinkProvider As IClientChannelSinkProvider, ByVal p_ServerSinkProvider As IServerChannelSinkProvider)
            Dim properties As New Hashtable(p_Properties)
            If Not properties.Contains("port") Then properties("port") = 0
            If properties.Contains("InvocationTimeout") Then properties("timeout") = properties("InvocationTimeout")
            Dim serverSinkProvider As New BinaryServerFormatterSinkProvider()
            serverSinkProvider.TypeFilterLevel = TypeFilterLevel.Full
            m_TcpChannel = New TcpChannel(properties, If(p_ClientSinkProvider, New BinaryClientFormatterSinkProvider()), If(p_ServerSinkProvider, serverSinkProvider))
            TimerProvider.Attach(Me)
        End Sub

        Public ReadOnly Property ChannelName As String Implements IChannel.ChannelName
            Get
                Return "gtcp"
            End Get
        End Property

        Public ReadOnly Property ChannelPriority As Integer Implements IChannel.ChannelPriority
            Get
                Return 1
            End Get
        End Property

        Public Function Parse(ByVal url As String, ByRef objectURI As String) As String Implements IChannel.Parse
            objectURI = Nothing
            If url.StartsWith(Scheme) OrElse url.StartsWith("tcp://") Then Return GenuineUtility.Parse(url, objectURI)
            Return Nothing
        End Function

        Public Function CreateMessageSink(ByVal url As String, ByVal remoteChannelData As Object, ByRef objectURI As String) As IMessageSink Implements IChannelSender.CreateMessageSink
            If url Is Nothing OrElse Not url.StartsWith(Scheme) Then Return m_TcpChannel.CreateMessageSink(url, remoteChannelData, objectURI)
            Dim sink As IMessageSink = m_TcpChannel.CreateMessageSink(ToTcp(url), Nothing, objectURI)
            Dim notUsedHere As String = Nothing
            Return New ConnectionWatchingSink(sink, Me, KnownHosts(GenuineUtility.Parse(url, notUsedHere)))
        End Function

        Public ReadOnly Property ChannelData As Object Implements IChannelReceiver.ChannelData
            Get
                Return m_TcpChannel.ChannelData
            End Get
        End Property

        Public Function GetUrlsForUri(ByVal objectURI As String) As String() Implements IChannelReceiver.GetUrlsForUri
            Return m_TcpChannel.GetUrlsForUri(objectURI)
        End Function

        Public Sub StartListening(ByVal data As Object) Implements IChannelReceiver.StartListening
            m_TcpChannel.StartListening(data)
        End Sub

        Public Sub StopListening(ByVal data As Object) Implements IChannelReceiver.StopListening
            m_TcpChannel.StopListening(data)
        End Sub

        ''' <summary>
        ''' A server that answered before and now refuses connections is out of reach.
        ''' </summary>
        Public Sub TimerCallback() Implements ITimerConsumer.TimerCallback
            For Each host As HostInformation In KnownHosts.ToArray()
                If host.IsConnected AndAlso Not IsReachable(host) Then SetConnected(host, False)
            Next
        End Sub

        Private Shared Function IsReachable(ByVal p_Host As HostInformation) As Boolean
            Dim address As New Uri(p_Host.Url)
            Try
                Using client As New TcpClient(address.Host, address.Port)
                End Using
                Return True
            Catch ex As SocketException
                Return False
            End Try
        End Function

        Private Sub SetConnected(ByVal p_Host As HostInformation, ByVal p_Connected As Boolean)
            SyncLock p_Host
                If p_Host.IsConnected = p_Connected Then Return
                p_Host.IsConnected = p_Connected
            End SyncLock
            GenuineGlobalEventProvider.Fire(Me, If(p_Connected, GenuineEventType.ConnectionEstablished, GenuineEventType.ConnectionIsOutOfReach))
        End Sub

        Private Shared Function ToTcp(ByVal p_Url As String) As String
            Return "tcp://" & p_Url.Substring(Scheme.Length)
        End Function

        ''' <summary>
        ''' A call's own URI may name the gtcp URL too, and the server side knows tcp ones only.
        ''' </summary>
        Private Shared Sub RewriteUri(ByVal p_Message As IMessage)
            Dim url As String = TryCast(p_Message.Properties("__Uri"), String)
            If url IsNot Nothing AndAlso url.StartsWith(Scheme) Then p_Message.Properties("__Uri") = ToTcp(url)
        End Sub

        ''' <summary>
        ''' Watches each call to a server: an answer means connected. A failed call may be the
        ''' server's own exception or a lost connection, which the runtimes report in different
        ''' ways, so the host is then probed.
        ''' </summary>
        Private Class ConnectionWatchingSink
            Implements IMessageSink

            Private m_NextSink As IMessageSink
            Private m_Channel As GenuineTcpChannel
            Private m_Host As HostInformation

            Public Sub New(ByVal p_NextSink As IMessageSink, ByVal p_Channel As GenuineTcpChannel, ByVal p_Host As HostInformation)
                m_NextSink = p_NextSink
                m_Channel = p_Channel
                m_Host = p_Host
            End Sub

            Public ReadOnly Property NextSink As IMessageSink Implements IMessageSink.NextSink
                Get
                    Return m_NextSink
                End Get
            End Property

            Public Function SyncProcessMessage(ByVal msg As IMessage) As IMessage Implements IMessageSink.SyncProcessMessage
                Dim reply As IMessage
                RewriteUri(msg)
                Try
                    reply = m_NextSink.SyncProcessMessage(msg)
                Catch ex As Exception
                    m_Channel.SetConnected(m_Host, IsReachable(m_Host))
                    Throw
                End Try
                Dim methodReturn As IMethodReturnMessage = TryCast(reply, IMethodReturnMessage)
                m_Channel.SetConnected(m_Host, methodReturn Is Nothing OrElse methodReturn.Exception Is Nothing OrElse IsReachable(m_Host))
                Return reply
            End Function

            Public Function AsyncProcessMessage(ByVal msg As IMessage, ByVal replySink As IMessageSink) As IMessageCtrl Implements IMessageSink.AsyncProcessMessage
                RewriteUri(msg)
                Return m_NextSink.AsyncProcessMessage(msg, replySink)
            End Function
        End Class
    End Class
End Namespace
