Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Forms.Integration

Namespace WBOverlay
    ''' <summary>
    ''' WebBrowserOverlay with a Windows Forms browser in place of the WPF one. The owner hides
    ''' and shows itself through its Opacity, which an owned window does not follow, so the
    ''' overlay hides while the owner's Opacity is 0 and shows otherwise.
    ''' </summary>
    Public Class WebBrowserOverlayWF
        Inherits WebBrowserOverlay

        Private m_WebBrowser As New System.Windows.Forms.WebBrowser()

        Public Sub New(ByVal p_PlacementTarget As FrameworkElement)
            MyBase.New(p_PlacementTarget)
            Me.Content = New WindowsFormsHost With {.Child = m_WebBrowser}

            Dim owningWindow As Window = Window.GetWindow(p_PlacementTarget)
            DependencyPropertyDescriptor.FromProperty(UIElement.OpacityProperty, GetType(Window)).AddValueChanged(owningWindow, Sub() FollowOwner(owningWindow))
            AddHandler owningWindow.IsVisibleChanged, Sub() FollowOwner(owningWindow)
        End Sub

        Public Shadows ReadOnly Property WebBrowser() As System.Windows.Forms.WebBrowser
            Get
                Return m_WebBrowser
            End Get
        End Property

        Private Sub FollowOwner(ByVal p_Owner As Window)
            If p_Owner.Opacity = 0 Then
                Me.Hide()
            ElseIf p_Owner.IsVisible AndAlso Me.Owner IsNot Nothing Then
                Me.Show()
            End If
        End Sub
    End Class
End Namespace
