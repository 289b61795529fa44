' Test only: WPF does not load under Mono. The network layer uses its event consumer's
' Dispatcher alone, so this Window carries just that: one thread that runs the invocations in
' turn, as the UI thread does.
Namespace Global.System.Windows.Threading
    Public Class Dispatcher
        Private m_Queue As New BlockingCollection(Of Action)

        Public ReadOnly Property Thread As Global.System.Threading.Thread

        Public Sub New()
            Thread = New Global.System.Threading.Thread(Sub()
                                                            For Each work As Action In m_Queue.GetConsumingEnumerable()
                                                                work()
                                                            Next
                                                        End Sub) With {.IsBackground = True}
            Thread.Start()
        End Sub

        Public Function Invoke(ByVal p_Method As [Delegate], ByVal ParamArray p_Args() As Object) As Object
            Dim result As Object = Nothing, failure As Exception = Nothing
            Using done As New ManualResetEventSlim()
                m_Queue.Add(Sub()
                                Try
                                    result = p_Method.DynamicInvoke(p_Args)
                                Catch ex As Exception
                                    failure = ex
                                End Try
                                done.Set()
                            End Sub)
                done.Wait()
            End Using
            If failure IsNot Nothing Then Throw failure
            Return result
        End Function
    End Class
End Namespace

Namespace Global.System.Windows
    Public Class Window
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher()

        ''' <summary>
        ''' The one window of a test run, as MinoLia has one MainWindow.
        ''' </summary>
        Public Shared ReadOnly Property Main As New Window()
    End Class
End Namespace
