' Holds the mutable settings and state shared by the print output tasks as plain auto-properties
' with no validation: booleans start as False and references as Nothing. The delegators read it on
' every call, for example the formular's PrintWithSchablone flag and the paper size virtualization
' mode. Values must therefore be assigned before rendering starts, and later changes affect the
' pages that follow.
Imports FormPrinter.Gui_FP.GuiLogic.Printing

Namespace App.Core.OutputTasks

Public Class PrintDataBag
    Implements IPrintDataBag

    Public Property CurrentOpenedPage As DataModel.PageWithContent Implements IPrintDataBag.CurrentOpenedPage

    Public Property IsSerialPrint As Boolean Implements IPrintDataBag.IsSerialPrint

    Public Property PrintMultipleRecords As Boolean Implements IPrintDataBag.PrintMultipleRecords

    Public Property SelectedPaperSizeIsAppropriate As Boolean Implements IPrintDataBag.SelectedPaperSizeIsAppropriate

    Public Property ShouldShowPrintPreview As Boolean Implements IPrintDataBag.ShouldShowPrintPreview

    Public Property KeepPrintPreviewOpenAfterPrint As Boolean Implements IPrintDataBag.KeepPrintPreviewOpenAfterPrint

    Public Property OwnerWindow As IWin32Window Implements IPrintDataBag.OwnerWindow

    ''' <summary>
    ''' RenderFilterDelegator reads this to pick the virtual paper size filter, and throws on a
    ''' value outside its known cases.
    ''' </summary>
    Public Property PaperSizeVirtualization As PaperSizeVirtualization Implements IPrintDataBag.PaperSizeVirtualization

    Public Property ShouldShowPrinterSettings As Boolean Implements IPrintDataBag.ShouldShowPrinterSettings

    Public Property ShowPrintInstruction As Boolean Implements IPrintDataBag.ShowPrintInstruction

    Public Property ShowPrintOptimizationAfterPrint As Boolean Implements IPrintDataBag.ShowPrintOptimizationAfterPrint

    Public Property DefaultPrinterNameOverride As String Implements IPrintDataBag.DefaultPrinterNameOverride

    Public Property DefaultPaperSourceNameOverride As String Implements IPrintDataBag.DefaultPaperSourceNameOverride

    Public Property Formular As DataModel.FormularProject Implements IPrintDataBag.Formular
End Class

End Namespace
