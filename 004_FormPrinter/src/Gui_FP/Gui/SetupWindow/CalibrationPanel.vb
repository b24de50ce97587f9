' Shows one calibration page in the AW_Correction workspace and lets the user correct print
' offsets, either by dragging the single adjust object or by typing millimetre values into two
' up-down controls. Initialize must run once, with the setup file, before the other members are
' used. The setup file's CurrentPageUsedAdjustContent is the shared state: SetAdjustControl swaps
' it and subscribes to its LocationChanged event. From then on, drags update the up-downs through
' SetNupCorrectionDeltaByAdjustControl, and up-down edits write CorrectionDelta back. A flag stops
' these two paths from feeding each other. A delayed check shows a warning when either delta
' passes the adjust limit.
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.App.Common.Utils
Imports System.ComponentModel

Namespace Gui_FP.Gui.SetupWindow
Public Class CalibrationPanel
    Private ReadOnly Shared logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, NameOf(CalibrationPanel))
    ''' <summary>
    ''' Shared by every panel instance; each rebuilt page is attached to it, so the undo/redo
    ''' history is not bound to one page or one panel.
    ''' </summary>
    Private Shared ReadOnly sharedUndoRedoManager As New UndoRedo.UndoRedoManager

    ''' <summary>
    ''' Stays Nothing until Initialize runs, and most methods dereference it.
    ''' </summary>
    Private setupFile As SetupWindowFile_PrintResultOptimization
    ''' <summary>
    ''' Used with the form's page count to decide whether the page-switch link is offered.
    ''' </summary>
    Private enablePageSwitching As Boolean

    Public Sub New()
        InitializeComponent()
        AW_Correction.AutoScroll = False
    End Sub

    ''' <summary>
    ''' Returning False keeps control scaling from also scaling the child controls.
    ''' </summary>
    Protected Overrides ReadOnly Property ScaleChildren As Boolean
        Get
            Return False
        End Get
    End Property

#Region "Initialize"
    Private _Initialized As Boolean = False
    Public ReadOnly Property Initialized As Boolean
        Get
            Return _Initialized
        End Get
    End Property

    ''' <summary>
    ''' _Initialized is set last, so if workspace setup throws, the panel stays uninitialized and
    ''' Initialize can be called again; a second successful call is rejected.
    ''' </summary>
    Public Sub Initialize(usedSetupFile As SetupWindowFile_PrintResultOptimization, enablePageSwitching As Boolean)
        If usedSetupFile Is Nothing Then Throw New ArgumentNullException(NameOf(usedSetupFile))
        If Initialized Then Throw New InvalidOperationException("Das Control wurde bereits initialisiert")
        Me.setupFile = usedSetupFile
        Me.enablePageSwitching = enablePageSwitching
        InitializeWorkspace()
        UpdateOptionsVisibility()
        _Initialized = True
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the displayed page from the setup file; an adjust control already chosen for the
    ''' current page is kept rather than replaced by the best one.
    ''' </summary>
    Public Sub RefreshBySetupFile()
        UpdateDisplayedPageBySetupFile()
    End Sub
    Public Sub FocusWorkspace()
        AW_Correction.Focus()
    End Sub

    Private Sub InitializeWorkspace()
        With AW_Correction
            .ObjectsCanSelect = True
            .LogicScaleFactor = 2
            .ClipboardObjectEnable = False
            UpdateDisplayedPageBySetupFile()
        End With
    End Sub

#Region "PageUpdates"
    ''' <summary>
    ''' The page is cloned without objects, so the workspace holds just this one page, and its only
    ''' object is the adjust control that SetAdjustControl adds. The best control is picked only
    ''' when none has been chosen yet.
    ''' </summary>
    Private Sub UpdateDisplayedPageBySetupFile()
        Dim cloneAdjusterPage As AppWorkspace.AppWorkspace.AppWorkspacePage = setupFile.AdjustPage.CloneWithoutObjects()
        cloneAdjusterPage.InitializeUndoRedo(sharedUndoRedoManager)
        AW_Correction.Pages.Clear()
        AW_Correction.Pages.Add(cloneAdjusterPage)
        If setupFile.CurrentPageUsedAdjustContent Is Nothing Then
            SetAdjustControl(setupFile.GetBestAdjustControlForCurrentPage())
        Else
            SetAdjustControl(setupFile.CurrentPageUsedAdjustContent)
        End If
    End Sub
#End Region

#Region "Adjust Control"
    ''' <summary>
    ''' When a different control is passed, the old one loses its handler and returns to
    ''' OriginalLocation, so an abandoned candidate keeps no user move. The new one is subscribed
    ''' and its delta is copied into the up-downs. Passing the current control again skips this,
    ''' which avoids subscribing twice, but the page objects are still replaced and the view
    ''' recentred.
    ''' </summary>
    Private Sub SetAdjustControl(control As AdjustContent)
        If control IsNot setupFile.CurrentPageUsedAdjustContent Then
            If setupFile.CurrentPageUsedAdjustContent IsNot Nothing Then
                RemoveHandler setupFile.CurrentPageUsedAdjustContent.LocationChanged, AddressOf HandleAdjustControlLocationChangedEvent
                setupFile.CurrentPageUsedAdjustContent.Location = setupFile.CurrentPageUsedAdjustContent.OriginalLocation
            End If
            setupFile.CurrentPageUsedAdjustContent = control
            AddHandler control.LocationChanged, AddressOf HandleAdjustControlLocationChangedEvent
            SetNupCorrectionDeltaByAdjustControl()
        End If

        With AW_Correction
            .SelectedPage.Objects.Clear()
            .SelectedPage.Objects.Add(control)
            ' The view point is computed relative to the canvas, so the canvas location is added
            ' to get workspace coordinates.
            .ViewPointScaled = CalculateOptimalViewPoint(setupFile.CurrentPageUsedAdjustContent, .ClientSize, .ScaleFactor).Add(.CanvasRectScaled(.SelectedPage).Location)
        End With
    End Sub
    ''' <summary>
    ''' Centres the view on the scaled hot spot, shifted by a fifth of the client width toward the
    ''' side the content extends to. Example: client 1000x600, scale 1, hot spot (400,300), Left
    ''' align: X becomes 600, so the result is (100,0). The hot spot then appears at screen x 300,
    ''' left of centre, which leaves more room on its right.
    ''' </summary>
    Private Shared Function CalculateOptimalViewPoint(adjustControl As AdjustContent, workspaceClientSize As Size, scaleFactor As Single) As Point
        'Das HotSpot wird als Basis für die Berechnung der Sicht, die automatisch gewählt wird, benötigt
        'Die Berechnung muss anhand der Bildgröße erfolgen (die Logischen Elemente des Workspace sind nicht zu verwenden)
        Dim scaledHotSpot As PointF = adjustControl.HotSpot.Multiply(scaleFactor)
        Dim calcedHotSpot As PointF = scaledHotSpot

        Select Case adjustControl.HotSpotAlign
            Case HorizontalAlignment.Left : calcedHotSpot.X += workspaceClientSize.Width / 5
            Case HorizontalAlignment.Right : calcedHotSpot.X -= workspaceClientSize.Width / 5
        End Select

        Return New Point(calcedHotSpot.X - workspaceClientSize.Width / 2, calcedHotSpot.Y - workspaceClientSize.Height / 2)
    End Function
    ''' <summary>
    ''' Raised whenever the adjust object is moved in the workspace, so the up-downs follow the
    ''' drag.
    ''' </summary>
    Private Sub HandleAdjustControlLocationChangedEvent(sender As Object, e As EventArgs)
        SetNupCorrectionDeltaByAdjustControl()
    End Sub
#End Region

#Region "NupDeltas"
    ''' <summary>
    ''' For keys other than navigation, Backspace or keys with a modifier, both reads of Text give
    ''' the same string, so Select(length, 0) just puts the caret at the end. Example: "1.25"
    ''' becomes Select(4, 0). Enter is also marked handled.
    ''' </summary>
    Private Shared Sub HandleNupDelta_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles NUP_VerticalDelta.KeyUp, NUP_HorizontalDelta.KeyUp
        Dim isArrowKey As Boolean = (e.KeyCode = Keys.Left Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.Home Or e.KeyCode = Keys.End)
        ' Any held Shift, Ctrl or Alt makes e.Modifiers non-zero, so such key combinations are
        ' left alone.
        Dim isModifierKey As Boolean = (e.KeyCode = Keys.Back Or CUInt(e.Modifiers) <> 0 Or e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.ControlKey)
        If Not isArrowKey And Not isModifierKey Then
            Dim selectionStartText As String = DirectCast(sender, Control).Text
            Dim selectionStart As Decimal = DirectCast(sender, NumericUpDown).Value
            DirectCast(sender, NumericUpDown).Select(selectionStartText.Length, DirectCast(sender, Control).Text.Length - selectionStartText.Length)
            e.Handled = (e.KeyCode = Keys.Enter)
        End If
    End Sub

    ''' <summary>
    ''' Skipped while the values are being set from the adjust control; otherwise the rounded
    ''' millimetre values would be written back into CorrectionDelta.
    ''' </summary>
    Private Sub HandleNupDelta_ValueChanged(sender As Object, e As EventArgs) Handles NUP_HorizontalDelta.ValueChanged, NUP_VerticalDelta.ValueChanged
        If Not _nupValuesCurrentlyUpdated Then SetAdjustControlDeltaByNups()
    End Sub

    Private _nupValuesCurrentlyUpdated As Boolean = False
    ''' <summary>
    ''' Converts the delta from hundredths of an inch to millimetres, rounded to 4 decimals. Each
    ''' axis has its own Try, so a value the up-down rejects leaves only that control at its old
    ''' value and the other is still updated.
    ''' </summary>
    Private Sub SetNupCorrectionDeltaByAdjustControl()
        _nupValuesCurrentlyUpdated = True
        Try
            NUP_HorizontalDelta.Value = Math.Round(Context.ConvertInch100ToMm(setupFile.CurrentPageUsedAdjustContent.CorrectionDelta.X), 4)
        Catch ex As Exception
        End Try
        Try
            NUP_VerticalDelta.Value = Math.Round(Context.ConvertInch100ToMm(setupFile.CurrentPageUsedAdjustContent.CorrectionDelta.Y), 4)
        Catch ex As Exception
        End Try
        CheckAdjustWarningVisiblilityDelayed()
        _nupValuesCurrentlyUpdated = False
    End Sub
    Private Sub SetAdjustControlDeltaByNups()
        SetAdjustControl(Convert.ToSingle(NUP_HorizontalDelta.Value),
                         Convert.ToSingle(NUP_VerticalDelta.Value))
    End Sub
    ''' <summary>
    ''' Converts the millimetre values back to hundredths of an inch and replaces both components of
    ''' CorrectionDelta.
    ''' </summary>
    Private Sub SetAdjustControl(horizontalDeltaNupValue As Single, verticalDeltaNupValue As Single)
        setupFile.CurrentPageUsedAdjustContent.CorrectionDelta = New PointF(Context.ConvertMmToInch100(horizontalDeltaNupValue),
                                                              Context.ConvertMmToInch100(verticalDeltaNupValue))
    End Sub

    ''' <summary>
    ''' Hiding the warning happens at once. Showing it waits 300 ms on a separate thread and then
    ''' marshals to the UI thread with Invoke. CheckAdjustWarningVisiblility reads the up-downs
    ''' again at that point, so a value that dropped back under the limit in the meantime shows no
    ''' warning. Invoke failures, for example after the panel is gone, are swallowed.
    ''' </summary>
    Private Sub CheckAdjustWarningVisiblilityDelayed()
        If ReachAdjustBorder Then 'Eine Kalibrierung ist nur überhaupt erst notwendig, wenn die Nups eine Grenze überschreiten
            'Damit die Nups zuerst korrekt verändert werden, wird eine stark verzögerte Prüfung durchgeführt die Reaktion auf eine größere Distanz dann allerdings auch mehr Zeit benötigt
            Dim delayThread As New Threading.Thread(Sub()
                                                        Threading.Thread.Sleep(300)
                                                        Try
                                                            Invoke(New MethodInvoker(Sub() CheckAdjustWarningVisiblility()))
                                                        Catch ex As Exception
                                                        End Try
                                                    End Sub)
            delayThread.Start()
        Else
            P_AdjustLimitWarning.Visible = False 'Die Prüfung muss nicht zwangsläufig daher verzögert werden
        End If
    End Sub
    Private Sub CheckAdjustWarningVisiblility()
        P_AdjustLimitWarning.Visible = ReachAdjustBorder
    End Sub
    ''' <summary>
    ''' True when either axis is strictly beyond 9.98 mm in magnitude. Example: horizontal -10.0
    ''' gives 10.0 &gt; 9.98, so True; exactly 9.98 gives False.
    ''' </summary>
    Private ReadOnly Property ReachAdjustBorder As Boolean
        Get
            Return SiteReachAdjustBorder(Convert.ToSingle(NUP_HorizontalDelta.Value)) Or SiteReachAdjustBorder(Convert.ToSingle(NUP_VerticalDelta.Value))
        End Get
    End Property
    Private Shared Function SiteReachAdjustBorder(value As Single) As Boolean
        Return Math.Abs(value) > 9.98
    End Function
#End Region

#Region "Options"
    ''' <summary>
    ''' Collapsed by default, so only the options link shows; the setter reapplies visibility only
    ''' after Initialize, because UpdateOptionsVisibility reads setupFile.
    ''' </summary>
    Private _OptionsCollapsed As Boolean = True
    <DefaultValue(True)>
    Public Property OptionsCollapsed As Boolean
        Get
            Return _OptionsCollapsed
        End Get
        Set(value As Boolean)
            _OptionsCollapsed = value
            If Initialized Then UpdateOptionsVisibility()
        End Set
    End Property
    ''' <summary>
    ''' The options link is hidden once the panel expands. If it had focus, focus moves to
    ''' ll_selectOtherControl so it is not left on a hidden control. The page link also needs more
    ''' than one form page and page switching enabled.
    ''' </summary>
    Private Sub UpdateOptionsVisibility()
        Dim wasFocusedOption As Boolean = ll_options.Focused
        ll_options.Visible = OptionsCollapsed
        ll_selectOtherControl.Visible = Not OptionsCollapsed
        LL_selectOtherPage.Visible = Not OptionsCollapsed And setupFile._formular.Pages.Count > 1 And enablePageSwitching
        ll_resetCalibrationControl.Visible = Not OptionsCollapsed
        If wasFocusedOption Then ll_selectOtherControl.Focus()
    End Sub
    Private Sub ll_options_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ll_options.LinkClicked
        Me.OptionsCollapsed = False
    End Sub

    Private Sub ll_selectOtherControl_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ll_selectOtherControl.LinkClicked
        ' The setup file supplies the next candidate; SetAdjustControl resets the position of the
        ' one being left.
        SetAdjustControl(setupFile.GetNextBestAdjustControlForCurrentPage())
        logger.Info("Es wurde ein abweichendes AdjustControl gewählt.")
    End Sub
    ''' <summary>
    ''' Restores the best control's original location before selecting it. This works whether that
    ''' control is already the current one or another candidate is.
    ''' </summary>
    Private Sub ll_reset_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ll_resetCalibrationControl.LinkClicked
        Dim adjustControl As AdjustContent = setupFile.GetBestAdjustControlForCurrentPage()
        adjustControl.Location = adjustControl.OriginalLocation
        SetAdjustControl(adjustControl)
    End Sub

    ''' <summary>
    ''' Repeats the prompt only for non-numeric or out-of-range input. An empty answer, as returned
    ''' on Cancel, ends without change. A page without printed content shows an error but also ends
    ''' the loop. Example: input "2" gives index 1, and the page is rebuilt only if that differs
    ''' from AdjustPageIndex.
    ''' </summary>
    Private Sub LL_selectOtherPage_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_selectOtherPage.LinkClicked
        Dim userInputMessage As String = $"Bitte geben Sie die Seitennummer ein, auf welcher Sie die Positionen des Textes korrigieren möchten (Nummer zwischen 1 und {setupFile._formular.Pages.Count})"

        Dim userInputValid As Boolean
        Do
            Dim userInput As String = InputBox(userInputMessage, "Seite festlegen", CStr(setupFile.AdjustPageIndex + 1))
            userInputValid = True
            If Not String.IsNullOrEmpty(userInput) Then
                Dim inputNumber As Integer
                If Not Integer.TryParse(userInput, inputNumber) OrElse inputNumber < 1 OrElse inputNumber > setupFile._formular.Pages.Count Then
                    Context.Interactions.InformUser($"Bitte geben Sie eine gültige Zahl zwischen 1 und {setupFile._formular.Pages.Count} an", App.Common.Interactions.NotificationLevel.Error)
                    userInputValid = False
                ElseIf Not setupFile.HasContentInPage(setupFile._formular.Pages(inputNumber - 1)) Then
                    Context.Interactions.InformUser($"Auf der gewünschten Seite wurden beim letzten Druckvorgang keine Inhalte gedruckt.{vbNewLine}Bitte wählen Sie eine andere Seite oder befüllen Sie die gewünschte Seite und führen Sie die Kalibrierung anschließend erneut aus.", App.Common.Interactions.NotificationLevel.Error)
                    userInputValid = True
                Else
                    Dim newPageIndex As Integer = inputNumber - 1
                    If newPageIndex <> setupFile.AdjustPageIndex Then
                        setupFile.AdjustPageIndex = newPageIndex
                        UpdateDisplayedPageBySetupFile()
                    End If
                End If
            End If
        Loop While Not userInputValid
    End Sub

    ''' <summary>
    ''' Only sets the flag on the setup file; this panel does not read it again.
    ''' </summary>
    Private Sub LL_AdjustShouldPos_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_AdjustShouldPos.LinkClicked
        Context.Interactions.InformUser("Im Anschluss an diesem Vorgang haben Sie Gelegenheit, die Soll-Positionen zu korrigieren.", App.Common.Interactions.NotificationLevel.Info)
        setupFile.AdjustShouldPosAfterFinish = True
    End Sub
#End Region

End Class
End Namespace
