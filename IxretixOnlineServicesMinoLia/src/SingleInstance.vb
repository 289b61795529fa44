' Keeps one running instance per machine, working directory and name by using a named system
' event. The first process creates the event and registers a thread-pool wait on it. Any later
' process finds the event, signals it and exits at once. The signal wakes the first process's
' callback, which brings its main window to the front on the UI thread.
Imports System.Threading

Public NotInheritable Class SingleInstance
    Private Sub New()
    End Sub

    Private Delegate Sub Activate()
    Friend Shared Sub Make(ByVal name As String, ByVal app As Application)
        ' For example, directory C:\Apps\X and name "Mino" on machine PC1 give
        ' "PC1-C:-Apps-X-Mino"; backslashes are replaced because a backslash in a kernel object
        ' name is read as a namespace separator.
        Dim eventName As String = Environment.MachineName & "-" & Environment.CurrentDirectory.Replace("\", "-") & "-" & name
        Dim an_event As EventWaitHandle = Nothing
        Dim createdNew As Boolean = False
        Try
            ' OpenExisting throws when no event of that name exists, and that exception is what
            ' marks this process as the first instance.
            an_event = EventWaitHandle.OpenExisting(eventName)
        Catch ex As Exception
            createdNew = True
        End Try
        If createdNew Then
            an_event = New EventWaitHandle(False, EventResetMode.AutoReset, eventName)
            ' False re-arms the wait, so every later start wakes the callback again.
            ThreadPool.RegisterWaitForSingleObject(an_event, New WaitOrTimerCallback(AddressOf WaitOrTimerCallback), app, Timeout.Infinite, False)
            an_event.Close()
        Else
            an_event.Set()
            ' Exits before the caller can continue starting up, so the second instance never shows
            ' a window.
            Environment.Exit(0)
        End If
    End Sub

    Private Shared Sub WaitOrTimerCallback(ByVal state As Object, ByVal timedOut As Boolean)
        Dim app As Application = CType(state, Application)
        ' The callback runs on a thread-pool thread, so window activation is marshalled onto the
        ' application's Dispatcher.
        app.Dispatcher.BeginInvoke(New Activate(AddressOf ActivateCurrentWindow))
    End Sub

    Private Shared Function ActivateCurrentWindow() As Object

        Application.Current.MainWindow.Activate()
        Return Nothing

    End Function

End Class
