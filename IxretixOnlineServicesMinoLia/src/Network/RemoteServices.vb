Imports System.Collections
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Threading
Imports System.Windows
Imports System.Windows.Threading
Imports Belikov.GenuineChannels
Imports Belikov.GenuineChannels.Security
Imports Belikov.GenuineChannels.Security.ZeroProofAuthorization
Imports Belikov.GenuineChannels.TransportContext
Imports Ixretix.OnlineServices.OSCommon
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Services
Imports System.Net.Sockets
Imports Ixretix.OnlineServices.MinoLia.Network.Services


Namespace Network
    ''' <summary>
    ''' Holds the client channel, the server proxies and the logged-in member. Credentials and the
    ''' configured flag are read and written under m_LockForInternalMembers.
    ''' </summary>
    Public Class RemoteServices

        Shared m_SyncRoot As New Object()

        ''' <summary>
        ''' This object represents a specific synchronization object that protects the locking members. Make sure 
        ''' that you hold a lock on this object before trying to access the members 
        ''' listed below this local
        ''' </summary>
        Private m_LockForInternalMembers As New Object()

        Private m_ReceiveAlertTests As String = String.Format("{0}\Admin.txt", Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location))

        Private m_TCPServerURL As String = "gtcp://alerts.example:8738"

        Dim m_NotificationOfEventFailure As INotificationOfEventFailure

        Dim m_ReceiverOfAlertChangeNotifications As IReceiverOfAlertChangeNotifications

        Dim m_ReceiverOfMemberChangeNotifications As IReceiverOfMemberChangeNotifications

        Dim m_ReceiverOfAlertTestNotifications As IReceiverOfAlertTestNotifications


        Private m_IsNetworkAvailable As Boolean


        Public ReadOnly Property ServerUrl As String

        Public ReadOnly Property TCPServerURL As String
            Get
                Return m_TCPServerURL
            End Get
        End Property

        Public Shared Property Instance As RemoteServices

        Private m_MemberCredentials As Member
        Public Property MemberCredentials As Member
            Get
                SyncLock (m_LockForInternalMembers)
                    Return m_MemberCredentials
                End SyncLock
            End Get
            Set(value As Member)
                SyncLock (m_LockForInternalMembers)
                    m_MemberCredentials = value
                End SyncLock
            End Set
        End Property

        ''' <summary>
        ''' Indicates as to whether remoting has been configured successfully 
        ''' </summary>
        Private m_IsRemotingConfigured As Boolean
        Public ReadOnly Property IsRemotingConfigured As Boolean
            Get
                SyncLock (m_LockForInternalMembers)
                    Return m_IsRemotingConfigured
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Contains the value of ITransportContext 
        ''' </summary>
        Private m_ITransportContext As ITransportContext

        Private m_ParsedServerUri As String

        Public ReadOnly Property ITransportContext As ITransportContext
            Get
                Return m_ITransportContext
            End Get
        End Property

        ''' <summary>
        ''' Holds a reference that provides access to the host information 
        ''' about the server host.
        ''' </summary>
        Public ReadOnly Property ServerHostInformation As HostInformation
            Get
                ' Only usable after SetupNetworkEnvironment has set both the transport context and
                ' the parsed server URI.
                Return ITransportContext.KnownHosts.Item(m_ParsedServerUri)
            End Get
        End Property


        Private m_GenuineTcpChannel As GenuineTcp.GenuineTcpChannel

        Public Property KeyProvider_ZpaClient As KeyProvider_ZpaClient

        Private m_ConnectionEstablished As Boolean
        ''' <summary>
        ''' Indicates as to whether all of the things surrounding concepts of notifications 
        ''' need to be established. 
        ''' </summary>
        Public Property ConnectionEstablished As Boolean
            Get
                Return m_ConnectionEstablished
            End Get
            Set(value As Boolean)
                ' NetworkStatusChanged is raised only on an actual change, so repeated channel
                ' events of the same kind do not refresh the UI again.
                If (m_ConnectionEstablished = value) Then Exit Property

                m_ConnectionEstablished = value

                NetworkEvents.OnNetworkStatusChanged()

            End Set
        End Property

        Private m_ConnectionIsReestablished As Boolean

        ''' <summary>
        ''' Indicates that the connection has been reestablished due to a server death and then resurrection
        ''' </summary>
        Public Property ConnectionIsReestablished As Boolean
            Get
                Return m_ConnectionIsReestablished
            End Get
            Set(value As Boolean)
                ' Follows the same change-only rule as ConnectionEstablished.
                If (m_ConnectionIsReestablished = value) Then Exit Property

                m_ConnectionIsReestablished = value

                NetworkEvents.OnNetworkStatusChanged()

            End Set
        End Property

        ''' <summary>
        ''' Holds a proxy reference for communicating with the online services 
        ''' </summary>
        Public Property ISecurityServices As ISecurityServices

        ''' <summary>
        ''' Represents a reference to the underlying CRUD Services 
        ''' </summary>
        Public Property IMemberCrudServices As IMemberCRUDServices

        ''' <summary>
        ''' Represents a reference to the underlying CRUD Services 
        ''' </summary>
        Public Property IAlertCrudServices As IAlertCRUDServices

        Public Property IAlertTestServices As IAlertTestServices


        ''' <summary>
        ''' The receivers are created once per instance, so every login attempt and subscription
        ''' hands the server the same objects.
        ''' </summary>
        Public Sub New()
            m_NotificationOfEventFailure = New NotificationOfEventFailure()
            m_ReceiverOfAlertChangeNotifications = New ReceiverOfAlertChangeNotifications()
            m_ReceiverOfMemberChangeNotifications = New ReceiverOfMemberChangeNotifications()
            m_ReceiverOfAlertTestNotifications = New ReceiverOfAlertTestNotifications()
        End Sub

        ''' <summary>
        ''' Probes the host and port used by TCPServerURL with a plain TCP connection. Any failure,
        ''' including an unresolved host, yields False.
        ''' </summary>
        Public Shared Function IsServerAvailble() As Boolean
            Try
                Using l_NewClient As New TcpClient
                    l_NewClient.Connect("alerts.example", 8738)
                    If l_NewClient.Connected Then
                        'There is a connection.
                        l_NewClient.Close()
                        Return True
                    Else
                        Return False
                        'No Connection.
                    End If
                End Using
            Catch ex As SocketException
                'Could Throw an exception if the host is not resolved.
                Return False
            Catch ex As Exception

                Return False
            End Try
        End Function

        Public Sub ProcessChannelEvent(sender As Object, e As GenuineEventArgs)
            ' Moves the call to the UI thread, so both status flags and the NetworkStatusChanged
            ' they raise change there.
            If (NetworkEvents.EventConsumer.Dispatcher.Thread IsNot Thread.CurrentThread) Then
                NetworkEvents.EventConsumer.Dispatcher.Invoke(New GenuineChannelsGlobalEventHandler(AddressOf ProcessChannelEvent), _
                                                             sender, _
                                                             e)
                Exit Sub
            End If


            Select Case e.EventType
                ' A fresh connection clears the reestablished flag. Setting two properties can
                ' raise NetworkStatusChanged twice.
                Case GenuineEventType.ConnectionEstablished
                    ConnectionEstablished = True
                    ConnectionIsReestablished = False
                Case GenuineEventType.ControlChannelIsReestablished
                    ConnectionIsReestablished = True
                ' Every failure kind below resets both flags to False.
                Case GenuineEventType.ConnectionIsOutOfReach
                    ConnectionEstablished = False
                    ConnectionIsReestablished = False
                Case GenuineEventType.CommonConnectionFailure
                    ConnectionEstablished = False
                    ConnectionIsReestablished = False
                Case GenuineEventType.EncryptionFailure
                    ConnectionEstablished = False
                    ConnectionIsReestablished = False
                Case GenuineEventType.ZpaAuthorizationFailure
                    ConnectionEstablished = False
                    ConnectionIsReestablished = False
                Case GenuineEventType.AuthorizationFailure
                    ConnectionEstablished = False
                    ConnectionIsReestablished = False
                Case GenuineEventType.AutoDiscoveryIsFailed
                    ConnectionEstablished = False
                    ConnectionIsReestablished = False
            End Select
        End Sub

        Public Function SetupNetworkEnvironment(p_EventConsumer As Window, Optional p_Member As Member = Nothing) As Boolean


            ' The whole setup and login runs under the instance lock, so concurrent calls are
            ' serialized. The property getters used inside take the same lock again, which
            ' SyncLock allows on one thread.
            SyncLock (m_LockForInternalMembers)
                ' At the beginning of the process, if this information has already been determined to have been 
                ' initialized, then do not initialize it 
                If (IsRemotingConfigured = False) Then

                    If (p_EventConsumer IsNot Nothing) Then
                        NetworkEvents.EventConsumer = p_EventConsumer
                    End If

                    ' A later call may pass Nothing as long as an earlier one has already set the
                    ' consumer.
                    If (p_EventConsumer Is Nothing AndAlso NetworkEvents.EventConsumer Is Nothing) Then

                        Return False

                    End If

                    Dim lHashTable = New Hashtable()
                    ' The channel reads these settings as string values. Both inactivity closes,
                    ' at 30000, are shorter than the invocation timeout of 40000.
                    lHashTable("InvocationTimeout") = "40000"
                    lHashTable("CloseInvocationConnectionAfterInactivity") = "30000"
                    lHashTable("CloseNamedConnectionAfterInactivity") = "30000"


                    ' Set up both the client side channels
                    m_GenuineTcpChannel = New GenuineTcp.GenuineTcpChannel(lHashTable, Nothing, Nothing)

                    ChannelServices.RegisterChannel(m_GenuineTcpChannel, False)


                    ' Set up the zero proof of authorization functions
                    KeyProvider_ZpaClient = New KeyProvider_ZpaClient(ZpaFeatureFlags.None, Nothing, Nothing)

                    ' This key name must equal the one passed to SecuritySessionParameters below,
                    ' so that the login runs under this provider.
                    SecuritySessionServices.SetGlobalKey("/Authorisation/Login/ZPA", KeyProvider_ZpaClient)

                    ' Published so the server can call back under this object name when
                    ' permissions change.
                    RemotingServices.Marshal((New NotificationOfPermissionChange()), "NotificationOfPermissionChange.rem")
                    ' Channel events arrive on library threads, and ProcessChannelEvent moves them
                    ' to the UI thread.
                    AddHandler GenuineGlobalEventProvider.GenuineChannelsGlobalEvent, AddressOf ProcessChannelEvent

                    m_IsRemotingConfigured = True

                End If


                ' Repeats until the login and subscriptions succeed or a check returns False. A
                ' failed attempt clears MemberCredentials. The next pass refills it from p_Member
                ' when one was given and not yet tried, and otherwise returns False.
                Do While (True)

                    If (p_Member IsNot Nothing AndAlso MemberCredentials Is Nothing) Then
                        MemberCredentials = p_Member
                        p_Member = Nothing
                    End If

                    If (MemberCredentials Is Nothing) Then
                        Return False
                    End If


                    ' *************
                    ' This value is always going to be provided out of the realm 
                    ' of the web based user interface 

                    m_ITransportContext = m_GenuineTcpChannel.ITransportContext

                    ' Activator.GetObject only builds proxies, and nothing is sent to the server
                    ' until the first call on them.
                    ISecurityServices = DirectCast(Activator.GetObject(GetType(ISecurityServices), String.Format("{0}/SecurityServices.rem", TCPServerURL)), ISecurityServices)
                    IAlertCrudServices = DirectCast(Activator.GetObject(GetType(IAlertCRUDServices), String.Format("{0}/AlertCrudServices.rem", TCPServerURL)), IAlertCRUDServices)
                    IAlertTestServices = DirectCast(Activator.GetObject(GetType(IAlertTestServices), String.Format("{0}/AlertTestServices.rem", TCPServerURL)), IAlertTestServices)

                    Dim lNotUsedHere As String = Nothing
                    ' Designate the requirement to know what the parsed URI will be
                    m_ParsedServerUri = GenuineUtility.Parse(String.Format("{0}/SecurityServices.rem", TCPServerURL), lNotUsedHere)
                    ' *************

                    Try
                        ' Make sure that this is pointing to the common depository
                        ISecurityServices.CheckVersion(1, 0)
                    Catch ex As System.Exception
                        ' A failed version check ends setup with False. Remoting stays configured,
                        ' so the next call goes straight to the login loop.
                        Return False
                    End Try

                    Try

                        ' The password is given only to the key provider, which proves knowledge
                        ' of it during the session. Login itself takes no arguments.
                        KeyProvider_ZpaClient.Login = MemberCredentials.UserName
                        KeyProvider_ZpaClient.Password = MemberCredentials.Password
                        Using (New SecurityContextKeeper(New SecuritySessionParameters("/Authorisation/Login/ZPA")))
                            ' The returned Member replaces the credentials and carries the
                            ' permissions checked next.
                            MemberCredentials = ISecurityServices.Login()
                        End Using

                        ' Any nonzero result of the mask means the Tester bit is set. Only testers
                        ' subscribe to alert tests.
                        If (CInt(MemberCredentials.Permissions) And CInt(Permission.Tester)) Then
                            IAlertTestServices.SubscribeToAlertTests(m_ReceiverOfAlertTestNotifications, m_NotificationOfEventFailure)
                        End If


                        ' Both subscriptions pass the same failure receiver, so the server reports
                        ' failures of either kind through EventFailed.
                        IAlertCrudServices.SubscribeToChanges(m_ReceiverOfAlertChangeNotifications, m_NotificationOfEventFailure)
                        Exit Do
                    Catch ex1 As GenuineExceptions.PasswordKnowledgeIsNotProved
                        MemberCredentials = Nothing
                    Catch ex2 As Exception
                        MemberCredentials = Nothing
                    End Try
                Loop
                ' Both events are raised synchronously on the UI thread while this lock is still
                ' held.
                NetworkEvents.OnPermissionChanged(MemberCredentials)
                NetworkEvents.OnInvalidateData()

            End SyncLock

            Return True
        End Function
    End Class
End Namespace
