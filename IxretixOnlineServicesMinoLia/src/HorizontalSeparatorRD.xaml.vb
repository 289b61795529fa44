''' <summary>
''' Declares a class that has no members of its own in this code.
''' </summary>
Public Class HorizontalSeparatorRD
End Class
