Imports System.Windows.Threading

Namespace ExtendedWindowsControls
    ''' <summary>
    ''' A tray icon that tells when it is clicked and when the pointer has left it. NotifyIcon
    ''' reports moves only, so a timer on the UI thread, started by a move, checks whether the
    ''' pointer has moved since without the icon seeing it.
    ''' </summary>
    Public Class ExtendedNotifyIcon
        Public Delegate Sub MouseLeaveHandler()
        Public Delegate Sub MouseClickHandler()

        Public Event MouseLeave As MouseLeaveHandler
        Public Event MouseClick As MouseClickHandler

        Public targetNotifyIcon As New System.Windows.Forms.NotifyIcon With {.Visible = True}

        Private m_LeaveTimer As New DispatcherTimer With {.Interval = TimeSpan.FromMilliseconds(200)}
        Private m_LastPointerPosition As System.Drawing.Point

        Public Sub New()
            AddHandler targetNotifyIcon.MouseClick, Sub() RaiseEvent MouseClick()
            AddHandler targetNotifyIcon.MouseMove, AddressOf TargetNotifyIcon_MouseMove
            AddHandler m_LeaveTimer.Tick, AddressOf LeaveTimer_Tick
        End Sub

        Private Sub TargetNotifyIcon_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            m_LastPointerPosition = System.Windows.Forms.Control.MousePosition
            m_LeaveTimer.Start()
        End Sub

        Private Sub LeaveTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
            If System.Windows.Forms.Control.MousePosition = m_LastPointerPosition Then Return
            m_LeaveTimer.Stop()
            RaiseEvent MouseLeave()
        End Sub
    End Class
End Namespace
