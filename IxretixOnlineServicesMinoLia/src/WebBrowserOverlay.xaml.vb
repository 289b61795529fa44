' A separate top-level window that holds a WebBrowser and keeps it laid over a placement element
' inside another window. The constructor finds the element's window, subscribes to its moves and
' to the element's resizes, and shows the overlay as an owned window once that window is visible.
' On each change, OnSizeLocationChanged converts the element's position and size to device pixels
' and screen coordinates. It then moves the overlay's native window with the Win32 declarations.
' Closing the overlay also closes its owner.
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows
Imports Ixretix.OnlineServices.MinoLia.WBOverlay

Partial Public Class WebBrowserOverlay
    Inherits Window

    Private m_PlacementTarget As FrameworkElement
    Private m_Owner As Window

    Public ReadOnly Property WebBrowser() As WebBrowser
        Get
            Return Me.BrowserOverlay
        End Get
    End Property

    Public Sub New(ByVal p_PlacementTarget As FrameworkElement)
        Me.InitializeComponent()

        Me.m_PlacementTarget = p_PlacementTarget

        ' The placement element must already be in a window; otherwise owningWindow is Nothing and
        ' the AddHandler calls below throw.
        Dim owningWindow As Window = Window.GetWindow(p_PlacementTarget)
        Me.m_Owner = owningWindow


        AddHandler owningWindow.LocationChanged, Sub() Me.OnSizeLocationChanged()
        AddHandler p_PlacementTarget.SizeChanged, Sub(args, size) Me.OnSizeLocationChanged()

        ' WPF refuses to set Owner to a window that has not been shown, so ownership and showing
        ' wait until the owner is visible.
        If owningWindow.IsVisible = True Then
            Me.Owner = owningWindow
            Me.Show()
        Else
            AddHandler owningWindow.IsVisibleChanged, Sub(o, e)
                                                          If owningWindow.IsVisible = True Then
                                                              Me.Owner = owningWindow
                                                              Me.Show()
                                                              ' Places the overlay once at show time, since no
                                                              ' move or resize may follow.
                                                              Me.OnSizeLocationChanged()
                                                          End If
                                                      End Sub
        End If
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnClosing(e)

        If e.Cancel = False Then
            ' The owner is closed only if this close was not cancelled. It is deferred through the
            ' Dispatcher so that the close runs after this close finishes rather than inside it.
            Me.Dispatcher.BeginInvoke(New Action(Sub() Me.Owner.Close()))
        End If

    End Sub

    Private Sub OnSizeLocationChanged()
        ' Before the owner is shown the overlay has no Owner and no window to move. It is placed
        ' once it is shown.
        If Me.Owner Is Nothing Then Return

        ' Gives the element's top-left corner relative to the owner's client area, in
        ' device-independent units.
        Dim p_Location As Point = Me.m_PlacementTarget.TranslatePoint(New Point(0, 0), Me.Owner)
        Dim p_ActualSize As New Point(Me.m_PlacementTarget.ActualWidth, Me.m_PlacementTarget.ActualHeight)

        Dim hwndSource As HwndSource = CType(System.Windows.PresentationSource.FromVisual(Me.Owner), HwndSource)
        Dim compositionTarget As CompositionTarget = hwndSource.CompositionTarget

        ' Transform from logical to device coordinates.
        p_Location = compositionTarget.TransformToDevice.Transform(p_Location)
        ' At 144 DPI the scale is 1.5, so a 200 by 100 element becomes 300 by 150 pixels.
        p_ActualSize = compositionTarget.TransformToDevice.Transform(p_ActualSize)

        Dim w_Location As Win32.POINT = New Win32.POINT(CInt(p_Location.X), CInt(p_Location.Y))
        ' Overwrites the ByRef point with screen coordinates, which MoveWindow needs for a
        ' top-level window.
        Win32.ClientToScreen(hwndSource.Handle, w_Location)

        Dim w_ActualSize As New Win32.POINT(CInt(p_ActualSize.X), CInt(p_ActualSize.Y))

        Win32.MoveWindow(CType(PresentationSource.FromVisual(Me), HwndSource).Handle, w_Location.X, w_Location.Y, w_ActualSize.X, w_ActualSize.Y, True)

    End Sub

End Class

Namespace WBOverlay
''' <summary>
''' Declarations for the user32 functions used to place the overlay window.
''' </summary>
Friend NotInheritable Class Win32

    Friend Declare Function MoveWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean

    Friend Declare Function ClientToScreen Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpPoint As POINT) As Boolean

    ''' <summary>
    ''' Two 32-bit integers in declaration order, matching the Win32 POINT passed by reference to
    ''' ClientToScreen.
    ''' </summary>
    Public Structure POINT
        Public X As Integer
        Public Y As Integer

        Public Sub New(ByVal x As Integer, ByVal y As Integer)

            Me.X = x
            Me.Y = y

        End Sub

        Public Sub New(ByVal pt As POINT)

            Me.X = pt.X
            Me.Y = pt.Y

        End Sub
    End Structure
End Class
End Namespace
