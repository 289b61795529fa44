Imports Ixretix.OnlineServices.MinoLia.Network

Public Class ClientEventControllerTests
    ''' <summary>
    ''' Collects "number change tag" strings from AcceptChange and "number tag" strings from
    ''' EventWasNotReceived; the queues are concurrent because the tests read them while the
    ''' handlers run on another thread and arrive later, hence the SpinWait polling.
    ''' </summary>
    Private m_Accepted As New ConcurrentQueue(Of String)
    Private m_Missing As New ConcurrentQueue(Of String)

    Public Sub New()
        ' xUnit builds a new instance for each test, so the queues start empty each time, but
        ' EventConsumer is shared and always points at the one Main window whose dispatcher thread
        ' runs the events.
        NetworkEvents.EventConsumer = System.Windows.Window.Main
    End Sub

    Private Function NewController(ByVal p_TimeOut As TimeSpan) As ClientEventController
        Dim controller As New ClientEventController("test", "tag")
        controller.TimeOut = p_TimeOut
        ' Both handlers are attached before the test's own, so a later handler on AcceptChange
        ' runs after this one has already queued its string.
        AddHandler controller.AcceptChange, Sub(n, change, tag) m_Accepted.Enqueue(n & " " & CStr(change) & " " & CStr(tag))
        AddHandler controller.EventWasNotReceived, Sub(n, tag) m_Missing.Enqueue(n & " " & CStr(tag))
        Return controller
    End Function

    <Fact>
    Public Sub ChangesComeInSequenceOrderAndAGapIsReported()
        Dim controller As ClientEventController = NewController(TimeSpan.FromMilliseconds(500))

        ' Trace: StopWaiting(0) makes 1 the next number. 3 is held, 1 goes out, 0 is dropped as
        ' already past, 2 goes out and releases the held 3. 5 then waits for 4, which is reported
        ' missing once the 500 ms timeout passes.
        controller.StopWaiting(0)
        controller.AddChange(3, "c")
        controller.AddChange(1, "a")
        controller.AddChange(0, "old")
        controller.AddChange(2, "b")
        controller.AddChange(5, "e")

        ' Allows 10 s rather than the 500 ms timeout so a slow machine does not fail the test.
        Assert.True(SpinWait.SpinUntil(Function() m_Missing.Count > 0, TimeSpan.FromSeconds(10)), "the gap at 4 was not reported")
        Assert.Equal({"1 a tag", "2 b tag", "3 c tag"}, m_Accepted.ToArray())
        Assert.Equal({"4 tag"}, m_Missing.ToArray())
    End Sub

    <Fact>
    Public Sub AGapAfterAnEarlierTimeoutWaitsTheWholeTimeOut()
        Dim timeOut As TimeSpan = TimeSpan.FromSeconds(2)
        Dim controller As ClientEventController = NewController(timeOut)
        controller.StopWaiting(0)
        ' With 1 never sent, this first gap is reported after the timeout and leaves a finished
        ' timeout behind.
        controller.AddChange(2, "b")
        Assert.True(SpinWait.SpinUntil(Function() m_Missing.Count = 1, TimeSpan.FromSeconds(10)))

        ' StartWaiting then StopWaiting(0) restarts the sequence, so the same gap must be timed
        ' again from this point.
        controller.StartWaiting()
        controller.StopWaiting(0)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        controller.AddChange(2, "b")

        Assert.True(SpinWait.SpinUntil(Function() m_Missing.Count = 2, TimeSpan.FromSeconds(10)))
        ' The 100 ms slack absorbs timer and scheduling jitter; an earlier report would mean the
        ' old timeout was reused.
        Assert.True(watch.Elapsed >= timeOut - TimeSpan.FromMilliseconds(100), "reported after " & watch.Elapsed.ToString())
    End Sub

    <Fact>
    Public Sub AChangeRepeatedWhileItIsHandledIsNotDeliveredAgain()
        ' A 60 s timeout keeps any gap report out of this test.
        Dim controller As ClientEventController = NewController(TimeSpan.FromSeconds(60))
        Dim handling As New ManualResetEventSlim(), release As New ManualResetEventSlim()
        AddHandler controller.AcceptChange, Sub(n, change, tag)
                                                handling.Set()
                                                release.Wait()
                                            End Sub
        controller.StopWaiting(0)
        controller.AddChange(1, "a")
        Assert.True(handling.Wait(TimeSpan.FromSeconds(10)))

        ' This repeats 1 while its first delivery is still blocked in the handler; only 2 may
        ' follow it.
        controller.AddChange(1, "a")
        controller.AddChange(2, "b")
        release.Set()

        Assert.True(SpinWait.SpinUntil(Function() m_Accepted.Count >= 2, TimeSpan.FromSeconds(10)))
        Assert.Equal({"1 a tag", "2 b tag"}, m_Accepted.ToArray())
    End Sub
End Class
