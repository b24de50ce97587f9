' Underline styles; Single and Double are bracketed because they are Visual Basic keywords.
Namespace App.Core.DataConnect.Provider
  Public Enum UnderlineStyles
    None
    [Single]
    [Double]
  End Enum
End Namespace
