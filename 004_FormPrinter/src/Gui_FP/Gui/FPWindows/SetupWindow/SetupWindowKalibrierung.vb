' Runs a printer and scanner calibration wizard inside a setup window whose tab strip is hidden.
' The first page prints a calibration sheet, or offers a link that wipes all stored calibrations.
' The second page fills its input boxes with the expected marker positions and lets the user
' overwrite them with measured margins in millimetres. It then hands the absolute positions to the
' calibration tasks to calibrate the printer and after that the scanner, and saves the
' configuration.
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.Gui_FP.GuiLogic


Namespace Gui_FP.Gui.FPWindows.SetupWindow
Public Class SetupWindowKalibrierung
#Region "Definitions"
    ''' <summary>
    ''' Every calibration member reads through this property, so SetSetupFile in the constructor
    ''' must have run first; the cast fails if the setup file is not a SetupWindowFile_Kalibrierung.
    ''' </summary>
    Private ReadOnly Property CalibrationTasksInstance() As CalibrationTasks
        Get
            Return CType(SetupFile, SetupWindowFile_Kalibrierung).CalibrationTasks
        End Get
    End Property
    Private ReadOnly Property MarkerPaperSize() As USize
        Get
            Return CalibrationTasksInstance.CalibrationPrinterPaperSize
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New(ByVal SetupFile As SetupWindowFile_Kalibrierung)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        TabControl1.HideTabs = True

        ' Must come before any page is shown, because the page handlers reach
        ' CalibrationTasksInstance through SetupFile.
        SetSetupFile(SetupFile)
    End Sub

#End Region

    Protected Overrides Property SelectedTab() As TabPageExtended
        Get
            Return TabControl1.SelectedTab
        End Get
        Set(ByVal value As TabPageExtended)
            TabControl1.SelectedTab = value
        End Set
    End Property

#Region "Edit Tab 1"

    Private Sub TabPage5_NextButtonClicked(ByVal sender As Object, ByVal e As Gui.Controls.TabPageExtended.NextEventArgs) Handles TP_KalibrierungEinleitung.NextButtonClicked
        Try
            ' Both failure paths set e.Handled. An AbortException does so silently, while any
            ' other error is also shown to the user and sent to the error report.
            CalibrationTasksInstance.ExecutePrintCalibration()

        Catch aex As AbortException
            e.Handled = True

        Catch ex As Exception
            MsgBox(String.Format("Beim Drucken ist ein unerwarteter Fehler aufgetreten"), MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            ErrorReport.ReportError(ErrorReport.ErrorIDs.TaskBuilderError, ex, Environment.StackTrace)
            e.Handled = True
        End Try
    End Sub

    Private Sub T5_LL_Zurücksetzen_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles T5_LL_Zurücksetzen.LinkClicked
        If MsgBox("Sollen alle Kalibrierungseinstellungen wirklich zurückgesetzt werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then
            ' The config is cleared, saved without waiting for the save to finish, and the window
            ' closes straight away.
            Context.Config.Calibrations.Clear()
            Context.Config.save_async()
            MsgBox("Die Einstellungen wurden zurückgesetzt.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
            Close()
        End If
    End Sub

#End Region

#Region "Edit Tab 2"
    ''' <summary>
    ''' Converts between absolute marker coordinates and the margins shown in the boxes. Top-right X
    ''' is counted from the right edge and bottom-left Y from the bottom edge; top-left is used as
    ''' is. For example, with a paper width of 850 and a top-right marker at X 800, the box holds a
    ''' margin of 50, and reading it back gives 850 - 50 = 800.
    ''' </summary>
    Private Property MeasuredMarkerPos() As MarkerGroup
        Get
            Dim marker As New MarkerGroup()
            marker.TopLeft = MeasuredTopLeftMargin
            marker.TopRight = New UPointF(MarkerPaperSize.Width - MeasuredTopRightMargin.X, MeasuredTopRightMargin.Y)
            marker.BottomLeft = New UPointF(MeasuredBottomLeftMargin.X, MarkerPaperSize.Height - MeasuredBottomLeftMargin.Y)
            Return marker
        End Get
        Set(ByVal value As MarkerGroup)
            Me.MeasuredTopLeftMargin = value.TopLeft
            Me.MeasuredTopRightMargin = New UPointF(MarkerPaperSize.Width - value.TopRight.X, value.TopRight.Y)
            Me.MeasuredBottomLeftMargin = New UPointF(value.BottomLeft.X, MarkerPaperSize.Height - value.BottomLeft.Y)
        End Set
    End Property

    ''' <summary>
    ''' The boxes hold millimetres. The property converts them to and from hundredths of an inch,
    ''' the unit used by MarkerGroup and the paper size.
    ''' </summary>
    Private Property MeasuredTopLeftMargin() As UPointF
        Get
            Return New UPointF( _
                        ConvertFromGuiUnitToInch100(T6_NUP_TopLeft_X.Value), _
                        ConvertFromGuiUnitToInch100(T6_NUP_TopLeft_Y.Value))
        End Get
        Set(ByVal value As UPointF)
            T6_NUP_TopLeft_X.Value = ConvertToGuiUnit(value.X)
            T6_NUP_TopLeft_Y.Value = ConvertToGuiUnit(value.Y)
        End Set
    End Property

    Private Property MeasuredTopRightMargin() As UPointF
        Get
            Return New UPointF( _
                    ConvertFromGuiUnitToInch100(T6_NUP_TopRight_X.Value), _
                    ConvertFromGuiUnitToInch100(T6_NUP_TopRight_Y.Value))
        End Get
        Set(ByVal value As UPointF)
            T6_NUP_TopRight_X.Value = ConvertToGuiUnit(value.X)
            T6_NUP_TopRight_Y.Value = ConvertToGuiUnit(value.Y)
        End Set
    End Property

    Private Property MeasuredBottomLeftMargin() As UPointF
        Get
            Return New UPointF( _
                    ConvertFromGuiUnitToInch100(T6_NUP_BottomLeft_X.Value), _
                    ConvertFromGuiUnitToInch100(T6_NUP_BottomLeft_Y.Value))
        End Get
        Set(ByVal value As UPointF)
            T6_NUP_BottomLeft_X.Value = ConvertToGuiUnit(value.X)
            T6_NUP_BottomLeft_Y.Value = ConvertToGuiUnit(value.Y)
        End Set
    End Property

    ''' <summary>
    ''' Millimetres are the unit shown in the GUI.
    ''' </summary>
    Private Shared Function ConvertToGuiUnit(ByVal inch100 As Single) As Single
        Return Context.ConvertInch100ToMM(inch100)
    End Function
    Private Shared Function ConvertFromGuiUnitToInch100(ByVal guiUnit As Single) As Single
        Return Context.ConvertMMToInch100(guiUnit)
    End Function


    Private Sub TabPage6_Shown(ByVal sender As Object, ByVal e As Gui.Controls.TabPageExtended.ExtendetEventArgs) Handles TP_Kalibrierung.Shown
        ' Runs each time the page is shown, so any values the user typed earlier are replaced by
        ' the expected positions.
        Me.MeasuredMarkerPos = CalibrationTasksInstance.ExpectedPrinterMarkerPos
    End Sub

    Private Sub TabPage6_NextButtonClicked(ByVal sender As Object, ByVal e As Gui.Controls.TabPageExtended.NextEventArgs) Handles TP_Kalibrierung.NextButtonClicked
        Try
            ' If printer calibration fails, setup is aborted and the method returns before scanner
            ' calibration and before the config is saved.
            CalibrationTasksInstance.ExecuteCalibratePrinter(Me.MeasuredMarkerPos)

        Catch ex As Exception
            MsgBox("Bei der Kalibrierung ist ein unerwarteter Fehler aufgetreten. Die Kalibrierung wird nun beendet.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            ErrorReport.ReportError(ErrorReport.ErrorIDs.UnexpectedCalibartionError, ex, Environment.StackTrace)
            AbortSetup()
            Return
        End Try

        Try
            ' Once the printer is calibrated, a scanner failure only changes the message shown.
            ' The Finally block saves the config whether or not the scanner step succeeded.
            CalibrateScaner()
            MsgBox("Drucker und Scanner wurden erfolgreich kalibriert. Bereits von Ihnen erstellte Formulare müssen ggf. erneut eingescannt und deren Textfelder etc. erneut ausgerichtet werden, damit Sie von der Kalibrierung profitieren können.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
        Catch ex As MarkerNotFoundException
            MsgBox("Der Drucker wurde erfolgreich kalibriert, der Scanner konnte nicht kalibriert werden, da die Markierungspunkte nicht erfasst werden konnten.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
        Catch ex As Exception
            MsgBox("Der Drucker wurde erfolgreich kalibriert, der Scanner konnte nicht kalibriert werden, da die Seite nicht gescannt bzw. übertragen werden konnten.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
        Finally
            Context.Config.save_async()
        End Try
    End Sub

    ''' <summary>
    ''' As long as the user chooses Retry, the method calls itself again, and each retry adds one
    ''' call level. Cancel rethrows the MarkerNotFoundException to the caller, and other exceptions
    ''' pass through without a prompt.
    ''' </summary>
    Private Sub CalibrateScaner()
        Try
            CalibrationTasksInstance.ExecuteCalibrateScanner()

        Catch ex As MarkerNotFoundException
            If MsgBox("Es konnten nicht alle Markierungspunkte erfasst werden. Wenn diese in schlechter Qualität gedruckt wurden, können Sie die Kreise und Punkte mit einem Stift nachschwärzen. Achten Sie darauf, das Formular wie auf der Skizze dargestellt in den Scanner zu legen.", MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, Context.MsgBoxÜberschrift) = MsgBoxResult.Retry Then
                CalibrateScaner()
            Else
                Throw
            End If
        End Try
    End Sub


#End Region

End Class
End Namespace
