' Mutable bag of settings for one print run, which IPaperSizeSelector also receives as additional
' data. It holds the current page, paper size virtualization, serial and multi-record flags, and
' the preview, printer-settings, instruction and optimization switches. It also holds printer and
' paper source name overrides, the formular and the owner window.
Imports System.Windows.Forms
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.GuiLogic.Printing

Namespace App.Core.OutputTasks
  Public Interface IPrintDataBag
    Property CurrentOpenedPage As PageWithContent
    Property PaperSizeVirtualization As PaperSizeVirtualization
    Property IsSerialPrint As Boolean
    Property PrintMultipleRecords As Boolean
    Property SelectedPaperSizeIsAppropriate As Boolean
    Property ShouldShowPrintPreview As Boolean
    Property KeepPrintPreviewOpenAfterPrint As Boolean
    Property ShouldShowPrinterSettings As Boolean
    Property ShowPrintInstruction As Boolean
    Property ShowPrintOptimizationAfterPrint As Boolean
    Property DefaultPrinterNameOverride As String
    Property DefaultPaperSourceNameOverride As String

    Property Formular As FormularProject
    Property OwnerWindow As IWin32Window

  End Interface
End Namespace
