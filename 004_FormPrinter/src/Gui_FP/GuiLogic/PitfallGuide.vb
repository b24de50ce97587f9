Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Config
Imports FormPrinter.App.Core.Calibration

Namespace Gui_FP.GuiLogic
    ''' <summary>
    ''' Mögliche Stolpersteine, welche dem 
    ''' </summary>
    Public Class PitfallGuide
        ''' <summary>
        ''' Wird vor einem Druck ausgeführt, um mögliche Gefahren zu erkennen und ihnen vorzubeugen.
        ''' </summary>
        ''' <remarks>
        ''' Gefahren:
        '''     - Drucker nicht kalibriert => Bietet Kalibrierung an
        '''     - Nicht optimales Papierformat gewählt => erklärt Benutzen der Papierformatauswahl
        '''     - andere?
        ''' </remarks>
        ''' <exception cref="AbortException">Wenn Benutzer einen Dialog zur Stapelkalibrierung abbrechen soll, ohne Abbruch einer Aktion zu provozieren.</exception>
        Public Shared Sub SuggestPrinterCalibrationIfRecommend(ByVal printer As System.Drawing.Printing.PrinterSettings)
            ' Calibration is offered only for physical printers that are not yet calibrated.
            Dim printerName = printer.PrinterName
            If PrinterCalibrationRecommend(printer) Then
                Dim result = PitfallGuide.SuggestAndExecuteCalibration(printerName)
                Dim isCalibrated = Context.Config.IsCalibrated(printerName, CalibrationDevice.Printer)

                ' A true result means the user declined or finished setup. If the printer is still
                ' uncalibrated then, the refusal is remembered. A cancelled setup window leaves
                ' the suggestion active for next time.
                If result And Not isCalibrated Then
                    'Benutzer will Kalibrierung nicht durchführen, macht sicherlich Sinn.
                    'Also geben wir uns beim nächsten Mal damit zufrieden.
                    PitfallGuide.DontSuggestCalibrationAgainForPrinter(printerName)
                End If
                ' The hint about the menu entry is shown once overall, tracked by a config flag.
                If Not isCalibrated Then PitfallGuide.InformForManualCalibrationIfNotShown()
            End If
        End Sub

        Private Shared Function PrinterCalibrationRecommend(ByVal printer As System.Drawing.Printing.PrinterSettings) As Boolean
            Dim printerName = printer.PrinterName
            'Bedingungen für eine Nachtragung:
            ' - nicht Export zu PDF oder XPS-Dateien
            ' - Drucker noch nie kalibriert
            If printer.PrintToFile Then Return False
            If PitfallGuide.PrinterNameContainsExportKeywords(printer.PrinterName) Then Return False
            Return Not Context.Config.IsCalibrated(printerName, CalibrationDevice.Printer)
        End Function

        Private Shared Function PrinterNameContainsExportKeywords(name As String) As Boolean
            name = name.ToLower()
            ' Matching ignores case. XPS needs both words, while any name containing "pdf" counts
            ' as export.
            If name.Contains("xps") And name.Contains("writer") Then Return True
            If name.Contains("pdf") Then Return True
            'Etwaige weitere Export-Programme am ehesten an dieser Stelle Hinzufügen
            Return False
        End Function

#Region "Tasks for Calibration"
        ''' <summary>
        ''' Fragt Benutzer, ob er den gewählten Drucker nun kalibrieren will. Falls er es will, gibt es einen entsprechenden Dialog zur Stapelkalibrierung.
        ''' </summary>
        ''' <param name="printerName">Der Drucker im Dialog als vorgewählter Drucker angezeigt wird.</param>
        ''' <returns>True, wenn Benutzer kalibriert, oder nicht kalibrieren will. False, wenn Dialog abgebrochen wurde.</returns>
        Private Shared Function SuggestAndExecuteCalibration(ByVal printerName As String) As Boolean
            If Context.Interactions.AskUser("Für ein optimales Druckergebnis mit dem Drucker """ & printerName & """ wird empfohlen, den Drucker einmalig zu kalibrieren. Ohne die Kalibrierung wird das Formular möglicherweise an der falschen Stelle bedruckt. " & vbNewLine & _
                 "Kalibrierung jetzt starten?", NotificationLevel.Normal) Then
                ' Only OK from the setup window counts as done. Any other result is treated as a
                ' cancel.
                Return Gui.Dialogs.Dialogs.ShowDialog_SetupWindow(New Gui.FPWindows.SetupWindow.SetupWindowFile_Kalibrierung(), Nothing) = DialogResult.OK
            Else
                Return True
            End If
        End Function

        Private Shared Sub DontSuggestCalibrationAgainForPrinter(ByVal printerName As String)
            ' Stores an empty correction for the printer, which is how a declined suggestion is
            ' remembered.
            Dim emptyCalibration = New CalibrationCorrection(printerName, CalibrationDevice.Printer)
            Context.Config.Calibration(printerName, CalibrationDevice.Printer) = emptyCalibration
        End Sub

        Private Shared Sub InformForManualCalibrationIfNotShown()
            If Not Context.Config(Settings.FlagProperties.CalibrationLocationMessageDisplayed) Then
                Context.Interactions.InformUser("Sie können die Kalibrierung des Druckers zu einem späteren Zeitpunkt im Menü unter Extras-->Kalibrierung starten.", NotificationLevel.Normal)
                Context.Config(Settings.FlagProperties.CalibrationLocationMessageDisplayed) = True
            End If
        End Sub
#End Region
    End Class
End Namespace
