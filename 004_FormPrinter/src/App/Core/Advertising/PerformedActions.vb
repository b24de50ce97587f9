' Bit flags stored as Long, so actions can be combined; for example, 1 Or 4 = 5 holds both
' SwitchedToEditMode and PerformAutoRecogning.
Namespace App.Core.Advertising
  <Flags>
  Public Enum PerformedActions As Long
    SwitchedToEditMode = 1
    CreateFormular = 2
    PerformAutoRecogning = 4
    UsingDataConnect = 8
    UpdateToVersion53 = 16
  End Enum
End Namespace
