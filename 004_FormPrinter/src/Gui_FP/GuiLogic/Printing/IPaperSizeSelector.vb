' Sets the best paper size for the selected printer on a PrintDocument, using the formular flags
' and the print data bag, and reports whether the paper sizes are valid.
Imports System.Drawing.Printing
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.GuiLogic.Printing
  Public Interface IPaperSizeSelector

    Sub SetBestPaperSizeForSelectedPrinter(document As PrintDocument, flags As FormularProject.FormularProjectFlags, additionalData As IPrintDataBag)

    ReadOnly Property PaperSizesAreValid As Boolean

  End Interface
End Namespace
