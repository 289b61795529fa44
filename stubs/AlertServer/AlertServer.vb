' Stand-in for the alert server that MinoLia logs in to. It publishes the three services on
' gtcp port 8738, reads its members and alerts from AlertServer.xml beside it, and sends the
' alert notifications typed on its console to the clients that subscribed.
Imports System.Collections
Imports System.IO
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports Belikov.GenuineChannels
Imports Belikov.GenuineChannels.GenuineTcp
Imports Belikov.GenuineChannels.Security
Imports Ixretix.OnlineServices.OSCommon
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Entities
Imports Ixretix.OnlineServices.OSCommon.Services

Module AlertServer
    Friend Data As New OnlineServicesDS()
    Friend ChangeSubscribers As New List(Of IReceiverOfAlertChangeNotifications)
    Friend TestSubscribers As New List(Of IReceiverOfAlertTestNotifications)

    Private Const Usage As String = "Commands: <TypeOfChange> <title>|<html>, test <TypeOfChange> <title>|<html>, reload, quit. TypeOfChange is Add, Update, Replace, CancelOther or CancelAll."

    Sub Main()
        Data.ReadXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AlertServer.xml"))
        Dim properties As New Hashtable()
        properties("port") = "8738"
        ChannelServices.RegisterChannel(New GenuineTcpChannel(properties, Nothing, Nothing), False)
        RemotingServices.Marshal(New SecurityServices(), "SecurityServices.rem")
        RemotingServices.Marshal(New AlertCrudServices(), "AlertCrudServices.rem")
        RemotingServices.Marshal(New AlertTestServices(), "AlertTestServices.rem")
        Console.WriteLine("Alert server listening on port 8738 with {0} member(s) and {1} alert(s).", Data.Member.Count, Data.DC_Alert.Count)
        Console.WriteLine(Usage)

        Do
            Dim line As String = Console.ReadLine()
            If line Is Nothing OrElse line.Trim() = "quit" Then Exit Do
            Try
                RunCommand(line.Trim())
            Catch ex As Exception
                Console.WriteLine("Not sent: {0}", ex.Message)
            End Try
        Loop
    End Sub

    Private Sub RunCommand(ByVal p_Line As String)
        If p_Line = "reload" Then
            Send(ChangeSubscribers, Sub(receiver) receiver.ReloadAlertInformation(), "reload")
            Return
        End If
        Dim isTest As Boolean = p_Line.StartsWith("test ")
        If isTest Then p_Line = p_Line.Substring(5).TrimStart()
        Dim space As Integer = p_Line.IndexOf(" "c)
        Dim bar As Integer = p_Line.IndexOf("|"c)
        If space < 0 OrElse bar < space OrElse Not [Enum].IsDefined(GetType(TypeOfChange), p_Line.Substring(0, space)) Then
            Console.WriteLine(Usage)
            Return
        End If
        Dim typeOfChange As TypeOfChange = CType([Enum].Parse(GetType(TypeOfChange), p_Line.Substring(0, space)), TypeOfChange)
        Dim alert As New Alert With {.Title = p_Line.Substring(space + 1, bar - space - 1).Trim(), .HTMLContent = p_Line.Substring(bar + 1)}

        If isTest Then
            Send(TestSubscribers, Sub(receiver) receiver.AlertTestFired(typeOfChange, alert), "test " & typeOfChange.ToString())
            Return
        End If
        If typeOfChange = TypeOfChange.Add OrElse typeOfChange = TypeOfChange.Replace Then
            SyncLock Data
                Data.DC_Alert.AddDC_AlertRow(Date.Now, alert.HTMLContent, Date.Now, alert.Title, "1.0", Nothing)
            End SyncLock
        End If
        Send(ChangeSubscribers, Sub(receiver) receiver.AlertChanged(typeOfChange, alert), typeOfChange.ToString())
    End Sub

    ''' <summary>
    ''' Calls every subscriber; one whose call fails is dropped.
    ''' </summary>
    Private Sub Send(Of T)(ByVal p_Subscribers As List(Of T), ByVal p_Call As Action(Of T), ByVal p_What As String)
        Dim subscribers As T()
        SyncLock p_Subscribers
            subscribers = p_Subscribers.ToArray()
        End SyncLock
        Dim delivered As Integer = 0
        For Each subscriber As T In subscribers
            Try
                p_Call(subscriber)
                delivered += 1
            Catch ex As Exception
                SyncLock p_Subscribers
                    ' By reference: Remove would call Equals on the proxy, which goes to the failed client.
                    p_Subscribers.RemoveAll(Function(other) Object.ReferenceEquals(other, subscriber))
                End SyncLock
                Console.WriteLine("A subscriber failed and is dropped: {0}", ex.Message)
            End Try
        Next
        Console.WriteLine("{0} sent to {1} subscriber(s).", p_What, delivered)
    End Sub

    Friend Function FindMember(ByVal p_UserName As String) As OnlineServicesDS.MemberRow
        SyncLock Data
            For Each row As OnlineServicesDS.MemberRow In Data.Member
                If row.UserName = p_UserName Then Return row
            Next
        End SyncLock
        Return Nothing
    End Function
End Module

''' <summary>
''' An infinite lease keeps the published services alive for the life of the server.
''' </summary>
Public MustInherit Class PublishedService
    Inherits MarshalByRefObject

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

Public Class SecurityServices
    Inherits PublishedService
    Implements ISecurityServices

    Public Sub CheckVersion(ByVal p_Major As Integer, ByVal p_Minor As Integer) Implements ISecurityServices.CheckVersion
        If p_Major <> 1 OrElse p_Minor <> 0 Then Throw New NotSupportedException(String.Format("Version {0}.{1} is not served; this server serves 1.0.", p_Major, p_Minor))
    End Sub

    Public Function Login() As Member Implements ISecurityServices.Login
        Dim member As OnlineServicesDS.MemberRow = Nothing
        Try
            SecuritySessionServices.CheckLogin(Function(p_UserName)
                                                   member = AlertServer.FindMember(p_UserName)
                                                   Return If(member Is Nothing, Nothing, member.Password)
                                               End Function)
        Catch ex As GenuineExceptions.PasswordKnowledgeIsNotProved
            Console.WriteLine("Login refused: unknown member or wrong password.")
            Throw
        End Try
        Console.WriteLine("Login of {0} accepted, permissions {1}.", member.UserName, member.Permissions)
        Return New Member With {.UserName = member.UserName, .Permissions = CType(member.Permissions, Permission)}
    End Function
End Class

Public Class AlertCrudServices
    Inherits PublishedService
    Implements IAlertCRUDServices

    ''' <summary>
    ''' The alert created last, or Nothing when there is none.
    ''' </summary>
    Public Function GetAlert() As Alert Implements IAlertCRUDServices.GetAlert
        Dim newest As OnlineServicesDS.DC_AlertRow = Nothing
        SyncLock AlertServer.Data
            For Each row As OnlineServicesDS.DC_AlertRow In AlertServer.Data.DC_Alert
                If newest Is Nothing OrElse row.Created >= newest.Created Then newest = row
            Next
        End SyncLock
        If newest Is Nothing Then Return Nothing
        Return New Alert With {.Title = newest.Title, .HTMLContent = newest.HTMLContent}
    End Function

    Public Sub SubscribeToChanges(ByVal p_Receiver As IReceiverOfAlertChangeNotifications, ByVal p_NotificationOfEventFailure As INotificationOfEventFailure) Implements IAlertCRUDServices.SubscribeToChanges
        SyncLock AlertServer.ChangeSubscribers
            AlertServer.ChangeSubscribers.Add(p_Receiver)
        End SyncLock
        Console.WriteLine("A client subscribed to alert changes.")
    End Sub
End Class

Public Class AlertTestServices
    Inherits PublishedService
    Implements IAlertTestServices

    Public Sub SubscribeToAlertTests(ByVal p_Receiver As IReceiverOfAlertTestNotifications, ByVal p_NotificationOfEventFailure As INotificationOfEventFailure) Implements IAlertTestServices.SubscribeToAlertTests
        SyncLock AlertServer.TestSubscribers
            AlertServer.TestSubscribers.Add(p_Receiver)
        End SyncLock
        Console.WriteLine("A client subscribed to alert tests.")
    End Sub
End Class
