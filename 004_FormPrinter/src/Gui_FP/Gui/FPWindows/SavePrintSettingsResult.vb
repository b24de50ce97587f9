' Choices when saving print settings: all, print configuration only, none, or abort.
Namespace Gui_FP.Gui.FPWindows
  Public Enum SavePrintSettingsResult
    SaveAll
    SavePrintConfigurationOnly
    SaveNone
    Abort
  End Enum
End Namespace
