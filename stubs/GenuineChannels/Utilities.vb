' Stand-in for the Genuine Channels library: its thread pool and one-second timer.
Imports System.Threading

Namespace Utilities
    Public NotInheritable Class GenuineThreadPool
        Private Sub New()
        End Sub

        Public Shared Sub QueueUserWorkItem(ByVal p_Callback As WaitCallback, ByVal p_State As Object, ByVal p_IsLongDuration As Boolean)
            ThreadPool.QueueUserWorkItem(p_Callback, p_State)
        End Sub
    End Class

    Public Interface ITimerConsumer
        Sub TimerCallback()
    End Interface

    ''' <summary>
    ''' Calls every attached consumer about once a second; a round starts only after the last ended.
    ''' </summary>
    Public NotInheritable Class TimerProvider
        Private Sub New()
        End Sub

        Private Shared m_Consumers As New List(Of ITimerConsumer)
        Private Shared m_Timer As New Timer(AddressOf Tick, Nothing, 1000, Timeout.Infinite)

        Public Shared Sub Attach(ByVal p_Consumer As ITimerConsumer)
            SyncLock m_Consumers
                m_Consumers.Add(p_Consumer)
            End SyncLock
        End Sub

        Private Shared Sub Tick(ByVal p_State As Object)
            Dim consumers As ITimerConsumer()
            SyncLock m_Consumers
                consumers = m_Consumers.ToArray()
            End SyncLock
            For Each consumer As ITimerConsumer In consumers
                Try
                    consumer.TimerCallback()
                Catch ex As Exception
                End Try
            Next
            m_Timer.Change(1000, Timeout.Infinite)
        End Sub
    End Class
End Namespace
