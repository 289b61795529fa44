' A user control whose constructor only loads its XAML-defined content.
Imports System.Windows.Controls

Partial Public Class HorizontalSeparator
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
