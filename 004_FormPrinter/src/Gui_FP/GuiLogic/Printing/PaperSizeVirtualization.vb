' Paper size virtualization: printer-specific, derived from hard margins, or none.
Namespace Gui_FP.GuiLogic.Printing
  Public Enum PaperSizeVirtualization
    PrinterSpecificVirtualPaperSize
    FromHardMarginVirtualPaperSize
    NoVirtualPaperSize
  End Enum
End Namespace
