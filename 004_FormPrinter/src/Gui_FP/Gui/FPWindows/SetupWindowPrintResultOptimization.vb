' Drives a step-by-step print-result optimization guide whose state lives in the
' SetupWindowFile_PrintResultOptimization exposed as SetupFile. Clicks on command links and the
' start button call MoveToGuideAction on SetupFile, and the window then either finishes the setup
' or shows SetupFile's current page. Each page's Shown handler fills its German labels from
' SetupFile values. Three calibration panels (top left, top right, bottom) are initialized the
' first time their page is shown and refreshed from SetupFile on later visits. The final page
' picks one result panel from SetupFile's adjustment and error flags.
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.SetupWindow
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.FpCalibartion
Imports System.Drawing.Drawing2D
Imports FormPrinter.[Shared]

Namespace Gui_FP.Gui.FPWindows
Partial Public Class SetupWindowPrintResultOptimization
    Inherits SetupWindowBase

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Tabs are hidden, so pages change only through the guide actions wired below. The click
    ''' handlers read SetupFile only when clicked, not at registration.
    ''' </summary>
    Public Sub New(setupFile As SetupWindowFile)
        InitializeComponent()
        TabControl1.HideTabs = True
        SetSetupFile(setupFile)
        RegisterGuideCommmands(Controls.Cast(Of Control))
    End Sub
    ''' <summary>
    ''' Walks the control tree recursively, so command links nested in panels or tab pages are found
    ''' too. A link whose Tag is not a non-empty String is skipped. Calling this twice on the same
    ''' controls would attach a second handler to each link.
    ''' </summary>
    Private Sub RegisterGuideCommmands(controlRoots As IEnumerable(Of Control))
        For Each ctr As Control In controlRoots
            If TypeOf ctr Is CommandLink Then
                Dim commandName = TryCast(ctr.Tag, String)
                If Not String.IsNullOrEmpty(commandName) Then
                    AddHandler ctr.Click, Sub()
                                              SetupFile.MoveToGuideAction(commandName)
                                              ' A current page of Nothing means the guide has no
                                              ' further page, so the setup is completed instead of
                                              ' displayed.
                                              If SetupFile.CurrentSetupPage Is Nothing Then
                                                  CompleteSetup()
                                              Else
                                                  DisplayCurrentSetupFilePage()
                                              End If
                                          End Sub
                End If
            End If

            If ctr.Controls.Count > 0 Then RegisterGuideCommmands(ctr.Controls.Cast(Of Control))

        Next
    End Sub
    Public ReadOnly Property SetupFile As SetupWindowFile_PrintResultOptimization
        Get
            ' Narrows the base SetupFile. DirectCast throws if the base holds a different setup
            ' file type.
            Return DirectCast(MyBase.SetupFile, SetupWindowFile_PrintResultOptimization)
        End Get
    End Property

    Private Sub TP_GenCauseFound_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_GenCauseFound.Shown
        L_SolutionMsg.Text = SetupFile.GenCauseSolutionMsg

    End Sub

    Private Sub TP_PaperFormat_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_PaperFormat.Shown
        ' ChrW(160) is a non-breaking space, which keeps each number on the same line as "cm".
        L_PrintedPageHasFormat.Text = String.Format("Ist das Papier, auf welchem gedruckt wurde, genau {0}" & ChrW(160) & "cm breit und {1}" & ChrW(160) & "cm hoch?",
                                                    Context.ConvertToCm(SetupFile._formular.Format.Width, True),
                                                    Context.ConvertToCm(SetupFile._formular.Format.Height, True))

    End Sub
    Private Sub TP_SolRot_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_SolRot.Shown
        L_SolChangePageAlign.Text = String.Format("Ändern Sie die  Ausrichtung der Seite beim Druck auf ""{0}"" (Siehe Bild rechts)",
                                                  SetupFile.OtherPrintAlignTitle)
    End Sub
    Private Sub TP_SolPrintBorder_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_SolPrintBorder.Shown
        ' Placeholder {0} is the line break and {1} is the alignment title, matching the argument
        ' order.
        L_SolBorderChangePageAlign.Text = String.Format("Ändern Sie die  Ausrichtung der Seite beim Druck auf ""{1}"" (Siehe Bild rechts).{0}Da der nicht druckbare Bereich an allen Seiten unterschiedlich groß ist, lässt sich das Problem mit der Drehung um 90° evtl. lösen.", vbNewLine,
                                                  SetupFile.OtherPrintAlignTitle)
    End Sub

    Private Sub UpdateNeededCalibrationSteps()
        Dim neededCalibration = SetupFile.CalibrationSteps
        ' The doubled braces survive this first Format as {0}. For example, with 3 steps the
        ' template becomes "…(Stelle {0} von 3)", and the headers read 1, 2 and 3 of 3. With 1
        ' step, Math.Min makes all three headers read 1 of 1.
        Dim titleTemplate = String.Format("Zeigen Sie, wo der Text gedruckt wurde (Stelle {{0}} von {0})", neededCalibration)
        KalibTL_L_Header.Text = String.Format(titleTemplate, 1)
        KalibTR_L_Header.Text = String.Format(titleTemplate, Math.Min(neededCalibration, 2))
        KalibBottom_L_Header.Text = String.Format(titleTemplate, Math.Min(neededCalibration, 3))

    End Sub
    Private Sub TP_CalibrationInit_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_CalibrationInitialization.Shown

        B_StartCalibration.Focus()
    End Sub
    Private Sub B_StartCalibration_Click(sender As Object, e As EventArgs) Handles B_StartCalibration.Click
        ' Same move as a guide link, but without the end-of-guide check, so this action is
        ' expected to lead to a page.
        SetupFile.MoveToGuideAction("StartCalibration")
        DisplayCurrentSetupFilePage()

    End Sub
    Private Sub TP_KalibrationTopLeft_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_KalibrationTopLeft.Shown
        ' The header update and the AdjustPageChanged subscription run only on CP_TopLeft's first
        ' initialization, so the handler is attached once. After that, the event keeps all three
        ' headers current.
        If CP_TopLeft.Initialized = False Then
            UpdateNeededCalibrationSteps()
            AddHandler SetupFile.AdjustPageChanged, Sub() UpdateNeededCalibrationSteps()
            CP_TopLeft.Initialize(SetupFile, True)
        Else
            CP_TopLeft.RefreshBySetupFile()
        End If
        SynchronizeCalibrationOptionsCollapsed()
        CP_TopLeft.FocusWorkspace()
    End Sub
    Private Sub TP_KalibrationTopRight_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_KalibrationTopRight.Shown
        If CP_TopRight.Initialized = False Then
            CP_TopRight.Initialize(SetupFile, True)
        Else
            CP_TopRight.RefreshBySetupFile()
        End If
        SynchronizeCalibrationOptionsCollapsed()
        CP_TopRight.FocusWorkspace()

    End Sub
    Private Sub TP_KalibrationBottom_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_KalibrationBottom.Shown
        If CP_Bottom.Initialized = False Then
            CP_Bottom.Initialize(SetupFile, True)
        Else
            CP_Bottom.RefreshBySetupFile()
        End If
        SynchronizeCalibrationOptionsCollapsed()
        CP_Bottom.FocusWorkspace()

    End Sub
    Private Sub TP_KalibrationFinished_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_KalibrationFinished.Shown
        ' With changes, the error flag picks success or error. Without changes and with 0 steps,
        ' no-calibration is shown. Without changes and with, say, 2 steps, none of these three
        ' match, so the fallback below applies.
        P_SuccessfullCalibration.Visible = SetupFile.HasAdjustChanges And (Not SetupFile.HasCalibrationCalculationError)
        P_MatrixCalculationError.Visible = SetupFile.HasAdjustChanges And SetupFile.HasCalibrationCalculationError
        P_NoCalibrationPossible.Visible = SetupFile.CalibrationSteps = 0 And Not SetupFile.HasAdjustChanges
        ' This is the fallback panel, shown whenever none of the success, error and
        ' no-calibration panels is visible.
        P_NoChangesInAdjustment.Visible = Not P_SuccessfullCalibration.Visible And Not P_NoCalibrationPossible.Visible And Not P_MatrixCalculationError.Visible

        CB_AdjustShouldPos.Checked = SetupFile.AdjustShouldPosAfterFinish
        ' The option to adjust after finishing is offered only on success or when nothing changed.
        P_AdjustShouldPos.Visible = P_SuccessfullCalibration.Visible Or P_NoChangesInAdjustment.Visible
        ' Places the info icon 1 pixel right of the checkbox, so it follows the checkbox's width.
        PB_InfoAdjustShouldPos.Left = CB_AdjustShouldPos.Right + 1

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CB_AdjustShouldPos.CheckedChanged
        SetupFile.AdjustShouldPosAfterFinish = CB_AdjustShouldPos.Checked
    End Sub

    Private Sub SynchronizeCalibrationOptionsCollapsed()
        ' Options stay collapsed only if all three panels are collapsed. For example, TL
        ' collapsed, TR expanded and Bottom collapsed gives False, which expands all three.
        Dim collapsedOptions = CP_TopLeft.OptionsCollapsed And CP_TopRight.OptionsCollapsed And CP_Bottom.OptionsCollapsed
        CP_TopLeft.OptionsCollapsed = collapsedOptions
        CP_TopRight.OptionsCollapsed = collapsedOptions
        CP_Bottom.OptionsCollapsed = collapsedOptions
    End Sub

    Private Sub CL_AdditionalErrorHandling_Click(sender As Object, e As EventArgs) Handles CL_AdditionalErrorHandling.Click
        Dialogs.Dialogs.OpenUrl(SetupFile.WeblinkForFurtherErrorTipps)
    End Sub

End Class

End Namespace
