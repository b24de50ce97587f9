' Chooses on each call how the page is placed on the printer paper, based on the paper size
' virtualization in the print data bag: the printer-specific virtual paper size filter, the hard
' margin filter, or neither. Both filters are created once, wrap the same lockableInner from the
' base class, and are registered as the delegator's options.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.GuiLogic.Printing

Namespace App.Core.OutputTasks
Public Class RenderFilterDelegator
    Inherits DelegatorBaseTask(Of PageWithContent, PrintRenderContext, VoidValue)

#Region "Konstruktor"

    Private ReadOnly printerSpecificVirtualPaperSizeFilter As PrinterSpecificVirtualPaperSizeFilter(Of PageWithContent)
    Private ReadOnly hardMarginFilter As HardMarginVirtualPaperSize
    Private ReadOnly printDataBag As IPrintDataBag

    Public Sub New(inner As IChainTask(Of PageWithContent, PrintRenderContext, VoidValue), printDataBag As IPrintDataBag)
        MyBase.New(inner)

        If printDataBag Is Nothing Then Throw New ArgumentNullException(NameOf(printDataBag))

        Me.printDataBag = printDataBag

        printerSpecificVirtualPaperSizeFilter = New PrinterSpecificVirtualPaperSizeFilter(Of PageWithContent)(lockableInner)
        hardMarginFilter = New HardMarginVirtualPaperSize(lockableInner)

        RegisterDelegatorOptions(printerSpecificVirtualPaperSizeFilter, hardMarginFilter)
    End Sub

#End Region

    Protected Overrides Function SelectOptionForPerform(data As PageWithContent, arg As PrintRenderContext) As IChainTask(Of PageWithContent, PrintRenderContext, VoidValue)

        Select Case printDataBag.PaperSizeVirtualization
            Case PaperSizeVirtualization.PrinterSpecificVirtualPaperSize
                Return printerSpecificVirtualPaperSizeFilter
            Case PaperSizeVirtualization.FromHardMarginVirtualPaperSize
                Return hardMarginFilter
            Case PaperSizeVirtualization.NoVirtualPaperSize
                ' Returning Nothing selects neither filter for this mode.
                Return Nothing
            Case Else
                ' Any enum value other than the three handled ones fails with
                ' InvalidOperationException instead of choosing a filter.
                Throw New InvalidOperationException("Unknown paperSizeVirtualization")
        End Select

    End Function
End Class

End Namespace
