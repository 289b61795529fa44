Namespace Entities
    ''' <summary>
    ''' With no explicit values, the members take 0 through 4 in declared order.
    ''' </summary>
    Public Enum TypeOfChange
        Add
        Update
        Replace
        CancelOther
        CancelAll
    End Enum
End Namespace
