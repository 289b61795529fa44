Imports System.IO
Imports Ixretix.OnlineServices.MinoLia.Network
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects

''' <summary>
''' Runs against the alert server stand-in, which this test starts; alerts.example must name this
''' machine (see README).
''' </summary>
Public Class RemoteServicesTests

    <Fact>
    Public Sub AWrongPasswordIsRefusedOnceAndAGoodOneLogsIn()
        ' Starts AlertServer.exe from the test output folder with both streams redirected, so the
        ' test can tell when it is up and can ask it to stop.
        Dim serverStart As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AlertServer.exe")) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using server As Process = Process.Start(serverStart)
            Try
                ' Blocks until the server writes its first line, which the test takes as the sign
                ' that it is listening.
                server.StandardOutput.ReadLine()
                Assert.True(RemoteServices.IsServerAvailble(), "alerts.example does not reach the alert server stand-in")
                Dim members As New ConcurrentQueue(Of Member)
                ' PermissionChanged is a shared event, so every member it reports during the test
                ' lands in this queue.
                AddHandler NetworkEvents.PermissionChanged, Sub(member) members.Enqueue(member)
                Dim services As New RemoteServices()

                ' Runs on a pool thread under a 30 s bound, so a refused login that keeps retrying
                ' fails the test instead of hanging it.
                Dim wrong As Task(Of Boolean) = Task.Run(Function() services.SetupNetworkEnvironment(System.Windows.Window.Main, New Member With {.UserName = "Tester", .Password = "wrong"}))
                Assert.True(wrong.Wait(TimeSpan.FromSeconds(30)), "the refused login is tried again and again")
                Assert.False(wrong.Result)
                ' A refused login must raise no PermissionChanged at all.
                Assert.Empty(members)

                Assert.True(services.SetupNetworkEnvironment(System.Windows.Window.Main, New Member With {.UserName = "Tester", .Password = "tester"}))
                ' The good login must raise exactly one event, carrying the Tester permission.
                Assert.Equal(Permission.Tester, Assert.Single(members).Permissions)
            Finally
                ' Runs even when an assert fails: it sends "quit" on the server's input and waits
                ' up to 10 s for the server to exit.
                server.StandardInput.WriteLine("quit")
                server.WaitForExit(10000)
            End Try
        End Using
    End Sub
End Class
