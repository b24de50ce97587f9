' Shows a print preview of the pages and renderer that a PrintPreviewModel supplies, where the
' user can zoom, page through, toggle background rendering and start the model's print action. All
' setup runs in OnShown: handlers are wired, the preview control gets the model's pages, the zoom
' is fitted, then the buttons are synced to the model. Every zoom source passes through
' UpdateScaleFactor, so the control, slider and label stay aligned. While the model can still
' print, closing needs confirmation, and a confirmed close returns Abort.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.Theme

Namespace Gui_FP.Gui.FPWindows

    Public Class PrintPreviewView

        Private ReadOnly _model As PrintPreviewModel

        ''' <summary>
        ''' OnShown and OnClosing read _model, so a form built with this constructor has no model;
        ''' the model constructor is the one for callers.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub New(ByVal model As PrintPreviewModel)
            Me.New
            _model = model
        End Sub

        ''' <summary>
        ''' Pages and renderer are loaded before the fit, so the optimal scale is calculated with
        ''' the model's pages in place.
        ''' </summary>
        Protected Overrides Sub OnShown(e As EventArgs)
            Register_ZoomControls()
            Register_PaginationControls()
            InitPreviewControl()
            SetOptimalScaleFactor()
            UpdateGui()
            MyBase.OnShown(e)
        End Sub

        Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
            ' B_AbortOrClose sets Abort before closing, so a close from that button skips this
            ' prompt.
            If _model.CanPrint AndAlso Me.DialogResult <> DialogResult.Abort Then
                If Context.Interactions.AskUser("Druckvorgang abbrechen?", App.Common.Interactions.NotificationLevel.Warning) Then
                    Me.DialogResult = DialogResult.Abort
                Else
                    ' Declining the prompt keeps the window open.
                    e.Cancel = True
                End If
            End If

            MyBase.OnClosing(e)
        End Sub

        Protected Overrides Sub OnClosed(e As EventArgs)

            MyBase.OnClosed(e)
        End Sub

        Private Sub B_Print_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_Print.Click
            ' The GUI is refreshed afterwards because printing may change CanPrint, which disables
            ' Print and changes the caption to close.
            _model.ExecutePrintAction.Invoke()

            UpdateGui()
        End Sub

        Private Sub B_AbortOrClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_AbortOrClose.Click
            If _model.CanPrint Then
                Me.DialogResult = DialogResult.Abort
            End If
            Me.Close()
        End Sub

        Private Sub UpdateGui()
            Me.B_Print.Enabled = _model.CanPrint
            ' The ampersand marks the mnemonic letter of each caption.
            Me.B_AbortOrClose.Text = IIf(_model.CanPrint, "&Abbrechen", "Schli&eßen")
            ' If the value differs, this raises CheckedChanged, which writes the same value back
            ' to the model and repaints the preview.
            CB_RenderBackground.Checked = _model.RenderBackground
            CB_RenderBackground.Visible = _model.CanToggleRenderBackground
        End Sub

        Private Sub CB_RenderBackground_CheckedChanged(sender As Object, e As EventArgs) Handles CB_RenderBackground.CheckedChanged
            _model.RenderBackground = CB_RenderBackground.Checked
            PC_Preview.Refresh()
        End Sub

#Region "SetupPreviewControl"

        Private Sub InitPreviewControl()
            With PC_Preview
                .ObjectsCanSelect = False
                .AutoMoveViewPoint = False
                .LogicScaleFactor = 1
                .ClipboardObjectEnable = False
                .Renderer = _model.Renderer
                .SetAutoScrollMargin(0, 0)
            End With

            ' Clearing first keeps earlier pages from being listed twice.
            PC_Preview.Pages.Clear()
            PC_Preview.Pages.AddRange(_model.Pages)
        End Sub

        Private Sub PC_Preview_DrawCanvasBackGround(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PC_Preview.DrawCanvasBackground
            ' Static keeps one renderer for every paint instead of creating one per call.
            Static wk As New ShadowFrameRenderer
            If PC_Preview.SelectedPage IsNot Nothing Then
                Using m As New Matrix
                    ' The graphics are shifted to the selected page's canvas offset so the frame
                    ' lines up with the scaled page. The transform is reset afterwards so later
                    ' drawing is not shifted. With no selected page, nothing is drawn.
                    With PC_Preview.CanvasTranslationVector(PC_Preview.SelectedPage)
                        Call m.Translate(.X, .Y)
                    End With
                    e.Graphics.Transform = m
                End Using

                wk.RenderShadowFrame(e.Graphics, PC_Preview.CanvasRectScaled(PC_Preview.SelectedPage))

                e.Graphics.ResetTransform()
            End If
        End Sub

#End Region

#Region "SetupZoomControlls"

        Private Sub Register_ZoomControls()
            AddHandler ZC_Zoom.ValueChange, Sub(sender As Object, e As AppWorkspace.AdditionalControls.ZoomControl.ValueEventArgs)
                                                UpdateScaleFactor(e.NewValue)
                                            End Sub

            ' Scale changes made inside the control come back here so the slider and label follow
            ' them.
            AddHandler PC_Preview.ScaleFactorChanged, Sub(sender As Object, args As EventArgs)
                                                          UpdateScaleFactor(PC_Preview.LogicScaleFactor)
                                                      End Sub

            AddHandler B_AutoAdjustZoom.Click, Sub()
                                                   SetOptimalScaleFactor()
                                               End Sub

            AddHandler l_Zoom.Click, Sub()
                                         ShowZoomDialog()
                                     End Sub
        End Sub

        Private Sub SetOptimalScaleFactor()
            ' The fitted scale is clamped to the slider's range. For example, 0.1 with a minimum
            ' of 0.25 becomes 0.25.
            UpdateScaleFactor(PC_Preview.CalculateOptimalScaleFactor().EnsureBetweenBounds(ZC_Zoom.MinValue, ZC_Zoom.MaxValue))
        End Sub

        Private Sub ShowZoomDialog()
            Using dialog As New Zoom()
                dialog.ZoomFactor = PC_Preview.LogicScaleFactor
                dialog.WindowZoomFactor = PC_Preview.CalculateOptimalScaleFactor()

                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    UpdateScaleFactor(dialog.ZoomFactor)
                End If
            End Using
        End Sub

        Private Sub UpdateScaleFactor(ByVal newLocicScaleFactor As Single)
            PC_Preview.LogicScaleFactor = newLocicScaleFactor
            ' Reading the value back from the control makes the slider show the value the control
            ' actually holds.
            ZC_Zoom.Value = PC_Preview.LogicScaleFactor
            ' For example, a scale of 0.756 shows as "76 %".
            l_Zoom.Text = Math.Round(PC_Preview.LogicScaleFactor * 100, 0) & " %"
            l_Zoom.Update()
            PC_Preview.Update()
        End Sub

#End Region

#Region "SetupPaginationControlls"

        Private Sub Register_PaginationControls()
            AddHandler PC_Preview.SelectedPageChanged, Sub(sender As Object, args As EventArgs)
                                                           UpdatePagination()
                                                       End Sub


            AddHandler B_PreviousPage.Click, Sub(sender As Object, args As EventArgs)
                                                 ' Math.Max keeps the index from going below zero.
                                                 PC_Preview.SelectedPageIndex = Math.Max(0, PC_Preview.SelectedPageIndex - 1)
                                             End Sub

            AddHandler B_NextPage.Click, Sub(sender As Object, args As EventArgs)
                                             ' The index is capped at Pages.Count, and
                                             ' UpdatePagination disables this button on the last
                                             ' page.
                                             PC_Preview.SelectedPageIndex = Math.Min(PC_Preview.Pages.Count, PC_Preview.SelectedPageIndex + 1)
                                         End Sub

        End Sub

        Private Sub UpdatePagination()
            ' For example, index 2 with five pages shows "3 von 5".
            L_CurrentAndMaxPage.Text = String.Format("{0} von {1}", PC_Preview.SelectedPageIndex + 1, PC_Preview.Pages.Count)

            B_PreviousPage.Enabled = PC_Preview.SelectedPageIndex > 0
            ' With five pages, Next stays enabled for indexes 0 through 3.
            B_NextPage.Enabled = PC_Preview.SelectedPageIndex < PC_Preview.Pages.Count - 1
        End Sub

#End Region

    End Class

End Namespace
