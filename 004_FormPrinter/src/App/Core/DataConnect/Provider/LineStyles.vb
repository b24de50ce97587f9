' Line styles for SetBorder: None (0) or Continuous (1).
Namespace App.Core.DataConnect.Provider
  Public Enum LineStyles
    None
    Continuous
  End Enum
End Namespace
