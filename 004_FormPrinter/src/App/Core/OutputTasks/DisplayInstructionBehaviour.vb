' How often instructions are shown: per page and record, per record, once, or never.
Namespace App.Core.OutputTasks
  Public Enum DisplayInstructionBehaviour
    ShowForEachPageAndRecord
    ShowForEachRecord
    ShowOnce
    ShowNever
  End Enum
End Namespace
