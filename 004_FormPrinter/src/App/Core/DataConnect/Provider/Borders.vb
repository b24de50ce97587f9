Namespace App.Core.DataConnect.Provider
  ''' <summary>
  ''' Each side is one bit, so sides combine with Or, e.g. Left Or Bottom = 9.
  ''' </summary>
  Public Enum Borders
    Left = 1 << 0      'Links
    Top = 1 << 1       'Oben
    Right = 1 << 2       'Rechts
    Bottom = 1 << 3           'Unten
  End Enum
End Namespace
