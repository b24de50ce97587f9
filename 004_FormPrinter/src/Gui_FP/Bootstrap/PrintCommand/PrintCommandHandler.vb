' Runs a print job described by command-line arguments. HandlePrintCommand first checks the
' RemoteControl license feature, then parses the "print" verb into PrintOptions. Parse errors go
' to the user; otherwise a pipeline loads the form, resolves the record numbers and page range,
' checks the printer and executes a PrintTask. Each Try helper informs the user itself and returns
' False, so the pipeline only maps failure to a return code: 0 on success, 1 when an
' AbortException ends the job, and -1 for other failures. The loaded FormularProject belongs to
' the pipeline and is disposed in its Finally block.
Option Explicit On

Imports System.Drawing.Printing
Imports CommandLine
Imports CommandLine.Text
Imports FormPrinter.App
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.GuiLogic
Imports log4net

Namespace Gui_FP.Bootstrap.PrintCommand
    Public Class PrintCommandHandler

        ''' <summary>
        ''' Uses the assembly of Context with the fixed name "PrintCommand", so all entries from
        ''' this handler share one logger.
        ''' </summary>
        Private Shared ReadOnly _Logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "PrintCommand")

        Private Const ReturnCodeSuccess = 0
        Private Const ReturnCodeAbort = 1
        Private Const ReturnCodeGeneralError = -1

        ''' <summary>
        ''' Passed on to FormularProject.Load when the form file is opened.
        ''' </summary>
        Private ReadOnly _licenseManager As FormPrinter.App.Common.License.ILicenseManager

        Public Sub New(licenseManager As FormPrinter.App.Common.License.ILicenseManager)
            _licenseManager = licenseManager
        End Sub

        ''' <summary>
        ''' Verarbeitet die PrintCommand Argumente.
        ''' </summary>
        ''' <param name="args">Argumente</param>
        Public Function HandlePrintCommand(args As String()) As Int32
            ' Arguments are logged one per line before any check, so rejected calls are also
            ' traceable.
            _Logger.Info($"Folgende Argumente für PrintCommand erhalten: {String.Join(vbCrLf, args)}")

            ' Without this feature nothing is parsed or printed; the user is told and -1 is
            ' returned.
            If Not Context.LicenseManager.HasPermission(FormPrinter.App.Core.License.Features.RemoteControl) Then
                Context.Interactions.InformUser("Für den Druck über Argumente ist eine andere Edition des FormPrinters erforderlich.",
                                                Common.Interactions.NotificationLevel.Error)
                Return ReturnCodeGeneralError
            End If

            ' With a single verb type the parser does not take "print" as the verb (commandlineparser
            ' #384); a second type makes it read the verb.
            Dim parserResult As ParserResult(Of Object) = CommandLine.Parser.Default.ParseArguments(Of PrintOptions, Object)(args)

            'Callbacks
            Return parserResult.MapResult(
                Function(options As PrintOptions) HandlePrintCommand(options),
                Function(errors As IEnumerable(Of CommandLine.[Error])) HandleParseErrors(errors))
        End Function

        ''' <summary>
        ''' The steps run in a fixed order because later ones need earlier results: records and page
        ''' range are validated against the loaded form. The first step that returns False ends the
        ''' job with -1 and skips printing.
        ''' </summary>
        Private Function HandlePrintCommand(options As PrintOptions) As Int32
            Dim formular As FormularProject = Nothing
            Dim records As IReadOnlyCollection(Of DataConnect.IRecord) = Nothing
            Dim printRange As Range(Of Int32) = Nothing

            Try
                'Daten laden
                If Not TryLoadFormular(options, formular) Then Return ReturnCodeGeneralError

                'Daten aufbereiten
                If Not TryGetRecords(options.PrintRecords, formular, records) Then Return ReturnCodeGeneralError
                ' The page range is optional; when it is omitted, printRange stays Nothing and is
                ' handed to the task as such. The upper limit is the form's page count.
                If options.PrintRange IsNot Nothing AndAlso Not TryParsePrintRange(options.PrintRange, formular.Pages.Count, printRange) Then Return ReturnCodeGeneralError
                If Not ValidatePrinterName(options) Then Return ReturnCodeGeneralError

                'Ausgabe vorbereiten und ausführen
                If Not CreateAndExecutePrintTask(options, formular, records, printRange) Then Return ReturnCodeGeneralError
            Catch ex As AbortException
                ' An AbortException counts as a cancellation, not an error: no message is shown
                ' and 1 is returned.
                Return ReturnCodeAbort
            Catch ex As Exception
                Context.Interactions.InformUser("Beim Drucken ist ein unerwarteter Fehler aufgetreten", Common.Interactions.NotificationLevel.Error)
                _Logger.Error(ex)
                Return ReturnCodeGeneralError
            Finally
                ' Runs on every exit path, including early validation returns; formular is still
                ' Nothing if loading failed, hence the null-conditional call.
                formular?.Dispose()
            End Try

            Return ReturnCodeSuccess
        End Function

        ''' <summary>
        ''' A Nothing PrinterName means no printer was requested and passes. Otherwise the name must
        ''' equal an entry of InstalledPrinters under the default case-sensitive string comparison.
        ''' </summary>
        Private Shared Function ValidatePrinterName(options As PrintOptions) As Boolean
            If options.PrinterName IsNot Nothing AndAlso Not PrinterSettings.InstalledPrinters.OfType(Of String).Contains(options.PrinterName) Then
                Context.Interactions.InformUser($"Der Drucker ""{options.PrinterName}"" wurde nicht gefunden", Common.Interactions.NotificationLevel.Error)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' formular is assigned only on success. Any load warning makes the form get disposed and
        ''' rejected, and the handler reports the warnings as errors. Only FormularLoadException is
        ''' caught here; other exceptions reach the caller's general handler.
        ''' </summary>
        Private Function TryLoadFormular(options As PrintOptions, ByRef formular As FormularProject) As Boolean
            Dim errorHandler = New FormularErrorHandler(Context.Interactions)
            Try
                Dim loadedFormular = FormularProject.Load(options.FormularFilePath, _licenseManager, Nothing)
                If loadedFormular.GetLoadWarnings().Any Then
                    errorHandler.HandleLoadWarningsAsError(loadedFormular.GetLoadWarnings)
                    loadedFormular.Dispose()
                Else
                    formular = loadedFormular
                    Return True
                End If
            Catch ex As FormularLoadException
                errorHandler.HandleLoadExceptionOnlyInformUser(ex, options.FormularFilePath)
            End Try

            Return False
        End Function

        ''' <summary>
        ''' False when printing failed (the user has been told).
        ''' </summary>
        Private Shared Function CreateAndExecutePrintTask(options As PrintOptions, formular As FormularProject, records As IReadOnlyCollection(Of DataConnect.IRecord), printRange As Range(Of Int32)) As Boolean
            _Logger.Info("Beginne Druckvorgang")
            Try
                Dim printTask As PrintTask
                ' Any selected record switches to a serial print task; an empty collection prints
                ' the form as a simple task.
                If records.Any Then
                    printTask = PrintTask.CreatePrintTaskForSerialPrint(formular)
                Else
                    printTask = PrintTask.CreateSimplePrintTask(formular)
                End If

                printTask.SelectedPage = Nothing  'Kein Druck einzelner Seiten erlauben
                printTask.ShowPrinterSettings = options.ShowPrintSettings
                printTask.ShowPrintOptimizationAfterPrint = False
                printTask.PrintRange = printRange
                printTask.PrinterName = options.PrinterName
                printTask.PaperSourceName = options.PaperSource
                printTask.ShowPrintPreview = options.ShowPrintPreview
                printTask.KeepPrintPreviewOpenAfterPrint = options.KeepPrintPreviewOpen
                ' The task's Boolean result is returned unchanged; records are passed even when
                ' empty.
                Return printTask.ExecutePrintTask(records)
            Finally
                ' Logged in Finally so the end entry appears even when the task throws; the
                ' exception still propagates to the caller's handlers.
                _Logger.Info("Druckvorgang beendet")
            End Try
        End Function

        Private Shared Function TryGetRecords(printRecordsArgument As String,
                         formular As FormularProject, ByRef records As IEnumerable(Of DataConnect.IRecord)) As Boolean
            Try
                records = GetRecords(printRecordsArgument, formular)
                Return True
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidOperationException
                Context.Interactions.InformUser("Bei der Interpretation des print-records-Parameters ist folgender Fehler aufgetreten: " & vbCrLf & vbCrLf & ex.Message, Common.Interactions.NotificationLevel.Error)
                Return False
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Record numbers are 1-based and checked against the form's DataConnect records, maximum
        ''' first, then minimum. With 10 records, {3, 12} fails the maximum check and {0, 2} fails
        ''' the minimum check. {2, 3} yields Datensätze(1) and Datensätze(2). When no numbers
        ''' resolve, an empty array is returned and the form prints without data records.
        ''' </summary>
        Private Shared Function GetRecords(printRecordsArgument As String, formular As FormularProject) As IEnumerable(Of DataConnect.IRecord)
            Dim records As IEnumerable(Of DataConnect.IRecord)
            Dim recordNumbers = RangeResolver.ParseAndResolveRanges(printRecordsArgument)
            If recordNumbers.Any Then
                If Not formular.HasDataConnect Then Throw New InvalidOperationException("Der PrintRecords-Parameter ist nur bei Formularen mit DataConnect-Verbindung erlaubt.")
                Dim maxRecordNumber = recordNumbers.Max
                Dim maxAvailableNumber = formular.DataConnect.Datensätze.Count
                If maxRecordNumber > maxAvailableNumber Then Throw New InvalidOperationException("Ungültige Datensatz-Nummer. Es wurden nur " & maxAvailableNumber & " Datensätze verfügbar")
                If recordNumbers.Min < 1 Then Throw New InvalidOperationException("Die Datensatz-Nummer muss größer oder gleich 1 sein.")

                ' Each number is shifted to a 0-based index; ToArray evaluates the lookup once.
                records = (From nummer In recordNumbers Select formular.DataConnect.Datensätze(nummer - 1)).ToArray
            Else
                records = {}
            End If

            Return records
        End Function

        ''' <summary>
        ''' Bounds are inclusive from 1 to pageCount. For example, with 3 pages a range with upper
        ''' bound 3 is accepted and one with upper bound 4 is rejected. The out-of-range case throws
        ''' InvalidOperationException so it shares the catch and message path with format errors.
        ''' printRange is only assigned when valid.
        ''' </summary>
        Private Shared Function TryParsePrintRange(printRangeStr As String, pageCount As Int32, ByRef printRange As Range(Of Int32)) As Boolean
            Try
                Dim range = RangeResolver.ParseRange(printRangeStr)
                Dim availableMin = 1
                Dim availableMax = pageCount

                If range.LowerBound < availableMin OrElse range.UpperBound > availableMax Then Throw New InvalidOperationException($"Der Bereich muss zwischen {availableMin} und {availableMax} liegen")
                printRange = range

                Return True
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidOperationException
                Context.Interactions.InformUser("Bei der Interpretation des print-range-Parameters ist folgender Fehler aufgetreten: " & vbCrLf & vbCrLf & ex.Message, Common.Interactions.NotificationLevel.Error)
            End Try

            Return False
        End Function

        ''' <summary>
        ''' One bullet is built per error using CommandLineParser's SentenceBuilder. If the user
        ''' agrees, the remote-control help page opens. Either way -1 is returned.
        ''' </summary>
        Private Shared Function HandleParseErrors(errors As IEnumerable(Of CommandLine.[Error])) As Int32

            Dim helpText = String.Join(vbCrLf,
                                       errors.Select(SentenceBuilder.Create().FormatError). 'Lediglich Textbausteine der Errors generieren
                                              Select(Function(x) "* " & x)) 'Als Aufzählung zusammenfügen

            Dim question = "Die Startparameter sind nicht korrekt." & vbCrLf & vbCrLf &
                           helpText & vbCrLf & vbCrLf &
                           "Möchten Sie detailierte Informationen zu den Startparametern erhalten?"
            If Context.Interactions.AskUser(question, Common.Interactions.NotificationLevel.Error) Then
                Dialogs.OpenUrl(Weblinks.UrlRemoteControl)
            End If

            Return ReturnCodeGeneralError
        End Function

    End Class

End Namespace
