' Output file grouping: one file per page and record, one per record, or one for all.
Namespace Gui_FP.GuiLogic
  Public Enum GroupingBehaviour
    OneFileForEachPageAndRecord
    OneFileForEachRecord
    OneFileForAll
  End Enum
End Namespace
