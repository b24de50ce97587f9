''' <summary>
''' Overflow checking: a display-and-check toggle and a query for whether overflow occurs.
''' </summary>
Public Interface ICanCheckOverflow
  Property DisplayAndCheckOverflow As Boolean

  Function IsOverflow() As Boolean
End Interface
