Namespace Services
    ''' <summary>
    ''' Declares no members, so an implementation has nothing to supply.
    ''' </summary>
    Public Interface IMemberCRUDServices
    End Interface
End Namespace
