' Prepares a PrintDocument as one link of a chain task, then hands it to the inner link through
' MyBase.Perform. Perform zeroes the margins with the origin at the margins and picks the printer:
' the print data bag's override if set, otherwise the default printer selector. It then lets the
' paper size selector choose a size for that printer and applies an optional paper source override
' and the configured resolution. The printer is chosen first because paper sizes, sources and
' resolutions are read from that printer's settings. The document is kept so that a successful
' Close can record its printer as the last used one.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.GuiLogic.Printing
    ''' <summary>
    '''     Entscheidet sich für den geeigneten Drucker, Papiereinzug und Papiergröße.
    ''' </summary>
    Public Class PrintConfigurator(Of TData, TResult)
        Inherits ChainTaskLink(Of TData, PrintDocument, TResult)

        ''' <summary>
        ''' Chooses the paper size only after the printer name has been set; see SetPaperSize.
        ''' </summary>
        Private ReadOnly paperSizeSelector As PaperSizeSelector
        Private ReadOnly printDataBag As IPrintDataBag

        ''' <summary>
        ''' Set by Perform and read by Close(True), so Close depends on Perform having stored a
        ''' document first.
        ''' </summary>
        Private lastUsedPrintDocument As PrintDocument

        Private ReadOnly defaultSelectedPrinterProvider As DefaultPrinterSelector
        ''' <summary>
        ''' Taken from the print data bag at construction; its Flags are passed on to the paper size
        ''' selector.
        ''' </summary>
        Private ReadOnly formular As FormularProject

        Sub New(inner As IChainTask(Of TData, PrintDocument, TResult),
                printDataBag As IPrintDataBag,
                paperSizeSelector As PaperSizeSelector,
                defaultSelectedPrinterProvider As DefaultPrinterSelector)
            MyBase.New(inner)
            Me.paperSizeSelector = paperSizeSelector
            Me.defaultSelectedPrinterProvider = defaultSelectedPrinterProvider

            Me.printDataBag = printDataBag
            Me.formular = printDataBag.Formular
        End Sub

        Public Overrides Function Perform(data As TData, printDocument As PrintDocument) As TResult
            With printDocument
                ' With OriginAtMargins True and all margins zero, drawing coordinates are measured
                ' from the page edge rather than from an inset margin.
                .OriginAtMargins = True
                .DefaultPageSettings.Margins = New Margins(0, 0, 0, 0) ' /!\ ByVal-Setter, so no directly modification of DefaultPageSettings.Margins by using this setter
            End With
            ' Order matters: the paper size (set inside this call), the source and the resolution
            ' are all looked up in the lists of the printer chosen here.
            SetPreferedPrinterInDocument(printDocument)
            SetPaperSource(printDocument)
            SetPrintResolution(printDocument)

            lastUsedPrintDocument = printDocument

            Return MyBase.Perform(data, printDocument)
        End Function

        Private Sub SetPreferedPrinterInDocument(printDocument As PrintDocument)
            ' IIf evaluates both branches, so DefaultSelectedPrinter is read even when an override
            ' exists; its Object result is converted to the printer name string on assignment.
            printDocument.PrinterSettings.PrinterName =
                IIf(printDataBag.DefaultPrinterNameOverride IsNot Nothing,
                    printDataBag.DefaultPrinterNameOverride,
                    defaultSelectedPrinterProvider.DefaultSelectedPrinter)

            SetPaperSize(printDocument)
        End Sub

        Private Sub SetPaperSize(printDocument As PrintDocument)
            paperSizeSelector.SetBestPaperSizeForSelectedPrinter(printDocument, CType(formular.Flags, FormularProject.FormularProjectFlags), printDataBag)
        End Sub

        Private Shared Sub SetPrintResolution(printDocument As PrintDocument)
            ' A configured value of 0 leaves the printer's current resolution untouched.
            If Context.Config.PrintingResolution = 0 Then Exit Sub
            ' Matches on Kind only; if the printer offers no resolution of that kind, the document
            ' keeps its existing resolution without any error.
            Dim resolutionToSet =
                printDocument.PrinterSettings.PrinterResolutions.Cast(Of PrinterResolution)().
                    FirstOrDefault(Function(v) v.Kind = Context.Config.PrintingResolution)
            If resolutionToSet IsNot Nothing Then
                printDocument.DefaultPageSettings.PrinterResolution = resolutionToSet
            End If
        End Sub

        Private Sub SetPaperSource(printDocument As PrintDocument)
            Dim defaultPaperSourceNameOverride = printDataBag.DefaultPaperSourceNameOverride
            ' Without an override the printer's default source stays; with one, the name must
            ' equal a SourceName of the selected printer.
            If defaultPaperSourceNameOverride IsNot Nothing Then
                Dim paperSources = printDocument.PrinterSettings.PaperSources.Cast(Of PaperSource)().ToArray()
                Dim selectedPaperSource = paperSources.FirstOrDefault(Function(x) x.SourceName = defaultPaperSourceNameOverride)
                If selectedPaperSource IsNot Nothing Then
                    printDocument.DefaultPageSettings.PaperSource = selectedPaperSource
                Else
                    ' An unknown name aborts printing with an error listing every source the
                    ' printer offers, e.g. for two trays "folgende 2 Fächer bereit:" followed by a
                    ' blank line and one "* name" line per tray.
                    Dim paperSourceNames = printDocument.PrinterSettings.PaperSources.Cast(Of PaperSource)().Select(Function(x) "* " & x.SourceName)

                    Throw New InvalidOperationException(
                        String.Format(
                            "Das gewünschte Papierfach ""{0}"" ist für den Drucker " & vbCrLf & """{1}"" nicht gültig. " & vbCrLf & "Der Drucker stellt folgende {2} Fächer bereit: {3}{4}{5}",
                            defaultPaperSourceNameOverride,
                            printDocument.PrinterSettings.PrinterName,
                            paperSourceNames.Count,
                            vbCrLf,
                            vbCrLf,
                            String.Join(vbCrLf, paperSourceNames)))
                End If
            End If
        End Sub

        Public Overrides Sub Close(success As Boolean)
            If success Then
                ' Only a successful run stores the printer as last used, so a failed print does
                ' not record its printer.
                defaultSelectedPrinterProvider.SetLastUsedPrinter(lastUsedPrintDocument.PrinterSettings.PrinterName)
            End If
            MyBase.Close(success)
        End Sub

    End Class
End Namespace
