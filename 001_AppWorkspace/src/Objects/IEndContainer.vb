Namespace Objects
Public Interface IEndContainer
    ''' <summary>
    ''' Implicit values: Startside is 0 and Endside is 1. Refer to it as IEndContainer.Side.
    ''' </summary>
    Enum Side
        Startside
        Endside
    End Enum
End Interface
End Namespace
