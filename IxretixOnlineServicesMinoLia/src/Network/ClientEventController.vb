' Puts numbered changes that may arrive out of order into sequence and hands them to AcceptChange
' subscribers one at a time, in ascending order. AddChange and StopWaiting store changes and call
' AnalyzeCurrentState, which queues the expected change for asynchronous delivery through a
' MethodInvocation. OnAcceptChange then advances the expected number and analyzes again, so
' deliveries form a chain. TimerCallback raises EventWasNotReceived when a gap outlives the
' timeout. All state is guarded by one lock object.
Imports Belikov.GenuineChannels
Imports Belikov.GenuineChannels.Utilities

Namespace Network

    ''' <summary>
    ''' ClientEventController accepts changes and guarantees order.
    ''' </summary>
    Public Class ClientEventController
        Implements ITimerConsumer

        ''' <summary>
        ''' Only this constructor attaches the instance to TimerProvider, which is where
        ''' TimerCallback is registered as an ITimerConsumer.
        ''' </summary>
        Public Sub New(ByVal p_DebugName As String, ByVal p_Tag As Object)
            TimerProvider.Attach(Me)
            m_DebugName = p_DebugName
            Tag = p_Tag
        End Sub


        Public Sub New()
        End Sub


        ''' <summary>
        ''' Defines how long a gap may stay open while later changes are already buffered.
        ''' </summary>
        Private _timeOut As TimeSpan = TimeSpan.FromSeconds(60)

        Public Property TimeOut As TimeSpan
            Get
                SyncLock m_LockForLocalMembers
                    Return _timeOut
                End SyncLock
            End Get
            Set(ByVal value As TimeSpan)
                SyncLock m_LockForLocalMembers
                    _timeOut = value
                End SyncLock
            End Set
        End Property

        Private _tag As Object

        ''' <summary>
        ''' Used by the user to identify this consumer.
        ''' </summary>
        Public Property Tag As Object
            Get
                SyncLock m_LockForLocalMembers
                    Return _tag
                End SyncLock
            End Get
            Set(ByVal value As Object)
                SyncLock m_LockForLocalMembers
                    _tag = value
                End SyncLock
            End Set
        End Property

        ''' <summary>
        ''' Is called on client side when we received a change.
        ''' </summary>
        Public Sub AddChange(ByVal seqNo As Integer, ByVal change As Object)
            SyncLock m_LockForLocalMembers
                ' Numbers below the expected one were already delivered or discarded by
                ' StopWaiting, and the expected one may be in delivery, so they are ignored.
                If seqNo < m_RequestedItem OrElse (seqNo = m_RequestedItem AndAlso m_ChangeInDelivery) Then
                    Return
                End If

                ' A duplicate sequence number overwrites the change stored earlier under the same
                ' key.
                m_ReceivedEvents(seqNo) = change
                m_GreatestAvailableItem = Math.Max(m_GreatestAvailableItem, seqNo)
                AnalyzeCurrentState()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Is raised when range of available data expired.
        ''' </summary>
        Public Event EventWasNotReceived(ByVal p_SequenceNumber As Integer, ByVal p_Tag As Object)


        ''' <summary>
        ''' Clears everything buffered and suspends delivery; AddChange still buffers changes, which
        ''' StopWaiting later filters.
        ''' </summary>
        Public Sub StartWaiting()
            SyncLock m_LockForLocalMembers
                m_WaitMode = True
                m_ReceivedEvents.Clear()
                m_RequestedItem = -1
                m_GreatestAvailableItem = -1
                m_CurrentTimeout = -1
                m_CurrentTimeoutSpecified = False
            End SyncLock
        End Sub


        ''' <summary>
        ''' Ends waiting with the last number the caller already has. For example, with stored keys
        ''' 3, 6 and 8, StopWaiting(5) drops 3, sets the greatest to 8 and expects 6, which is
        ''' delivered at once.
        ''' </summary>
        Public Sub StopWaiting(ByVal p_SequenceNumber As Integer)
            SyncLock m_LockForLocalMembers
                If Not m_WaitMode Then
                    ' Calling this twice without StartWaiting in between throws.
                    Throw New InvalidOperationException("ClientEventController is not in waiting state.")
                End If

                m_WaitMode = False

                ' Keys are collected first because removing Hashtable entries inside For Each
                ' would break the enumeration.
                Dim toRemove As New ArrayList()
                For Each de As DictionaryEntry In m_ReceivedEvents
                    Dim intKey As Integer = CInt(de.Key)
                    If intKey <= p_SequenceNumber Then
                        toRemove.Add(de.Key)
                    Else
                        m_GreatestAvailableItem = Math.Max(m_GreatestAvailableItem, intKey)
                    End If
                Next

                For Each key As Object In toRemove
                    m_ReceivedEvents.Remove(key)
                Next

                m_RequestedItem = p_SequenceNumber + 1
                AnalyzeCurrentState()
            End SyncLock
        End Sub


        ''' <summary>
        ''' Queues at most one change per call; the next one is reached only after OnAcceptChange
        ''' returns, which keeps delivery in order. Nested SyncLock is fine because the monitor is
        ''' reentrant for the same thread.
        ''' </summary>
        Private Sub AnalyzeCurrentState()
            SyncLock m_LockForLocalMembers
                If m_WaitMode Then
                    Return
                End If

                If m_ReceivedEvents.ContainsKey(m_RequestedItem) Then
                    m_CurrentTimeoutSpecified = False
                    m_ChangeInDelivery = True

                    Dim change As Object = m_ReceivedEvents(m_RequestedItem)
                    ' The Object array binds directly as the ParamArray, so the handler receives
                    ' three arguments. AcceptChangeEventHandler is the delegate type that VB
                    ' generates for the AcceptChange event.
                    Dim mi As New MethodInvocation(New AcceptChangeEventHandler(AddressOf OnAcceptChange), _
                        New Object() {m_RequestedItem, change, Tag})
                    NetworkEvents.ProcessInvocationAsynchronously(mi)
                    m_ReceivedEvents.Remove(m_RequestedItem)
                End If

                ' A timer is armed only while a later change is buffered behind a missing one.
                ' Each delivery clears the flag first, so the deadline restarts per delivered
                ' item.
                If m_RequestedItem < m_GreatestAvailableItem AndAlso Not m_CurrentTimeoutSpecified Then
                    m_CurrentTimeoutSpecified = True
                    m_CurrentTimeout = GenuineUtility.GetTimeout(TimeOut)
                End If
            End SyncLock
        End Sub

        Private m_DebugName As String
        Private m_LockForLocalMembers As New Object()
        Private m_ReceivedEvents As New Hashtable()
        ''' <summary>
        ''' Holds the next sequence number to deliver; -1 until StopWaiting sets it.
        ''' </summary>
        Private m_RequestedItem As Integer = -1
        Private m_GreatestAvailableItem As Integer = -1
        Private m_CurrentTimeout As Integer = -1
        Private m_CurrentTimeoutSpecified As Boolean
        Private m_ChangeInDelivery As Boolean

        ''' <summary>
        ''' The controller starts in wait mode, so nothing is delivered before the first
        ''' StopWaiting.
        ''' </summary>
        Private m_WaitMode As Boolean = True


        Public Sub TimerCallback() Implements Belikov.GenuineChannels.Utilities.ITimerConsumer.TimerCallback
            SyncLock m_LockForLocalMembers
                If m_WaitMode Then
                    Return
                End If

                If m_CurrentTimeoutSpecified AndAlso GenuineUtility.IsTimeoutExpired(m_CurrentTimeout) Then
                    ' Re-entering wait mode halts delivery and further timeouts until StopWaiting
                    ' resynchronizes.
                    m_WaitMode = True

                    Dim mi As New MethodInvocation(New EventWasNotReceivedEventHandler(AddressOf OnEventWasNotReceived), _
                        New Object() {m_RequestedItem, Tag})
                    NetworkEvents.ProcessInvocationAsynchronously(mi)
                End If
            End SyncLock
        End Sub

        Public Event AcceptChange(ByVal p_SequenceNumber As Integer, ByVal p_Change As Object, ByVal p_Tag As Object)

        Protected Sub OnAcceptChange(ByVal p_SequenceNumber As Integer, ByVal p_Change As Object, ByVal p_Tag As Object)
            ' Handlers run outside the lock. The counter advances only after they return; for
            ' example, after 6 is accepted it moves to 7 and the analysis repeats.
            RaiseEvent AcceptChange(p_SequenceNumber, p_Change, p_Tag)
            SyncLock m_LockForLocalMembers
                m_RequestedItem += 1
                m_ChangeInDelivery = False
            End SyncLock
            AnalyzeCurrentState()
        End Sub

        Protected Sub OnEventWasNotReceived(ByVal p_SequenceNumber As Integer, ByVal p_Tag As Object)
            RaiseEvent EventWasNotReceived(p_SequenceNumber, p_Tag)
        End Sub
    End Class

    ''' <summary>
    ''' Pairs a delegate with its arguments so a call can be queued and run later.
    ''' </summary>
    Public Class MethodInvocation

        Public MethodDelegate As [Delegate]
        Public MethodArgs() As Object


        Public Sub New(ByVal p_Delegate As [Delegate], ByVal ParamArray p_Args() As Object)
            MethodDelegate = p_Delegate
            MethodArgs = p_Args
        End Sub

        Public Sub New()
        End Sub

        Public Sub Invoke()
            ' DynamicInvoke requires the argument count and types to match the delegate's
            ' signature.
            MethodDelegate.DynamicInvoke(MethodArgs)
        End Sub
    End Class


End Namespace
