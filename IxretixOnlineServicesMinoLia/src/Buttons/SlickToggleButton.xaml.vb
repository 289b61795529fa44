' A toggle button subclass that adds three string properties: corner radius, highlight background
' and pressed background. Each is a plain property over its own private field, not a dependency
' property, so setting it raises no change notification. Nothing in this class reads the values.
Imports System
Imports Microsoft.VisualBasic
Imports System.Windows
Imports System.Windows.Controls


Namespace Buttons
Public Class SlickToggleButton
    Inherits System.Windows.Controls.Primitives.ToggleButton

    Private _CornerRadius As String
    Private _HighlightBackground As String
    Private _PressedBackground As String

    Public Property CornerRadius() As String
        Get
            Return _CornerRadius
        End Get
        Set(ByVal value As String)
            _CornerRadius = value
        End Set
    End Property

    Public Property HighlightBackground() As String
        Get
            Return _HighlightBackground
        End Get
        Set(ByVal value As String)
            _HighlightBackground = value
        End Set
    End Property


    Public Property PressedBackground() As String
        Get
            Return _PressedBackground
        End Get
        Set(ByVal value As String)
            _PressedBackground = value
        End Set
    End Property

End Class
End Namespace
