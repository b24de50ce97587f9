Namespace Gui_FP.GuiLogic.Printing
  ''' <summary>
  ''' Gibt an, welche Elemente gedruckt werden sollen
  ''' </summary>
  Public Enum PrintModus
    ''' <summary>
    ''' TextOnly is value 0 and therefore the default of an unset print mode.
    ''' </summary>
    TextOnly
    TextAndBackground
  End Enum
End Namespace
