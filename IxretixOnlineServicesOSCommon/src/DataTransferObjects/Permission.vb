Namespace DataTransferObjects
    ''' <summary>
    ''' Marked Flags, so values combine bitwise, and None, being zero, sets no bit.
    ''' </summary>
    <Flags()> _
    Public Enum Permission
        None = 0
        Tester = 1
    End Enum
End Namespace
