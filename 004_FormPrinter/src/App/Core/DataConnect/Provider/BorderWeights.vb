' Border line weights, from Harline (0) up to Thick (3).
Namespace App.Core.DataConnect.Provider
  Public Enum BorderWeights
    Harline
    Thin
    Medium
    Thick
  End Enum
End Namespace
