' Runs the printer and scanner calibration as a two-tab setup and offers it to the user once when
' the scanner is not calibrated. Construction sets the global KalibrierungIsRunning flag. Both
' CompleteSetup and AbortSetup clear it before the base records the dialog result, so every
' finished or aborted run resets it. The shared check reads the config flag and the calibration
' state, may show the setup as a dialog, and records in the config that the suggestion was made.
Imports AppWorkspace
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core
Imports FormPrinter.Gui_FP.GuiLogic.ScanAssitantLogic.ScanAssistantOperationsEnum
Imports FormPrinter.Gui_FP.GuiLogic.ScanAssitantLogic
Namespace Gui_FP.Gui.FPWindows.SetupWindow
Public Class SetupWindowFile_Kalibrierung
    Inherits SetupWindowFile

    ''' <summary>
    ''' Built once per instance with the temp-file manager of the dialogs, which registers the
    ''' scanned file that CalibrationTasks releases.
    ''' </summary>
    Private ReadOnly _CalibrationTasks As New CalibrationTasks(Dialogs.Dialogs.TmpFileManager)

    Public Sub New()
        MyBase.New("Kalibrierung")

        Context.KalibrierungIsRunning = True
    End Sub

    Public Overrides ReadOnly Property SetupWindowClass() As System.Type
        Get
            Return GetType(SetupWindowKalibrierung)
        End Get
    End Property

    Protected Overrides Function GetSetupTabs() As System.Collections.Generic.IEnumerable(Of System.Windows.Forms.TabPage)
        With DirectCast(SetupWindow, SetupWindowKalibrierung)
            Return New TabPage() {.TP_KalibrierungEinleitung, .TP_Kalibrierung}
        End With
    End Function

    Public ReadOnly Property CalibrationTasks() As CalibrationTasks
        Get
            Return _CalibrationTasks
        End Get
    End Property

    Public Overrides Sub AbortSetup()
        FinalizeSetup()

        MyBase.AbortSetup()

    End Sub

    Public Overrides Sub CompleteSetup()
        FinalizeSetup()

        MyBase.CompleteSetup()
    End Sub

    Private Sub FinalizeSetup()
        Context.KalibrierungIsRunning = False
    End Sub


    Public Shared Function CheckShowScannerKalibrierung() As Boolean
        Dim Result As Boolean = False

        ' Prompts only if the suggestion was never made and the default scanner device has no
        ' calibration.
        If Not Context.Config(Settings.FlagProperties.ScannerCalibrationSuggested) AndAlso Not ScannerIsCalibrated Then
            If MsgBox("Für ein optimales Ergebnis sollte zunächst Drucker (und Scanner) mit dem FormPrinter kalibriert werden. Kalibrierung jetzt starten?", _
                    MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then
                FormPrinter.Gui_FP.Gui.Dialogs.Dialogs.ShowDialog_SetupWindow(New SetupWindowFile_Kalibrierung, Nothing)
                ' True means the user accepted and the dialog was shown, whether or not the
                ' calibration then succeeded.
                Result = True
            End If

            ' Checked again after the dialog, so a declined or unfinished calibration shows where
            ' to start it later.
            If Not ScannerIsCalibrated Then MsgBox("Sie können die Kalibrierung zu einem späteren Zeitpunkt im Menü unter Extras-->Kalibrierung starten.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)

            ' Marked as suggested in every path that reaches this point, so the prompt appears at
            ' most once per configuration.
            Context.Config(Settings.FlagProperties.ScannerCalibrationSuggested) = True
            Context.Config.save_async()
        End If

        Return Result
    End Function

    Private Shared ReadOnly Property ScannerIsCalibrated() As Boolean
        Get
            Return Context.Config.IsCalibrated( _
                "DefaultScanner", _
                Context.Config.GetScannerDeviceAsCalibrationDevice)
        End Get
    End Property
End Class
End Namespace
