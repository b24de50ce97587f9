' Wires the main workspace and page slider to the form: context menus, keyboard shortcuts,
' selection and focus tracking, canvas background painting and a fallback screen for render
' errors. Register_AppWorkspace attaches most handlers; the rest are bound through Handles
' clauses. SelControlsChanged keeps the focused-control array in _SelectedFocusedControls, which
' the SelectedFocusedControls property returns. It detaches the BoundsChanged and
' MaxCharLengthChanged handlers from the old array before it replaces it. Static locals hold
' per-form state across calls: the cached delegates, a shadow frame renderer and flags that limit
' license and render-error reports to one each.
Imports System.ComponentModel
Imports AppWorkspace
Imports AppWorkspace.AdditionalControls
Imports AppWorkspace.Objects
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.Permission
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.Gui_FP.Gui.Theme
Imports System.Linq
Imports FormPrinter.Gui_FP.Gui.Theme.Elements
Imports WIA
Imports FormPrinter.App.Core.Scanner
Imports FormPrinter.Gui_FP.Gui.Dialogs.Dialogs

Namespace Gui_FP.Gui.FPWindows
Partial Public Class MainWorkspaceForm
    Implements IDataConnectMappingTab

#Region "Eigenschaften"
#End Region

#Region "Properties"

    ''' <summary>
    ''' Holds the focused controls from the previous selection until SelControlsChanged replaces
    ''' them, so handlers can be detached from exactly those controls.
    ''' </summary>
    Private ReadOnly Property SelectedFocusedControls As SelectableControlBase()
        Get
            Return _SelectedFocusedControls
        End Get
    End Property
#End Region

#Region "Methoden"
    ''' <summary>
    ''' Adds the template item to the "FormularManipulationGroup" group and the add and delete page
    ''' items to the "BasicOperationGroup" group of the page slider's menu.
    ''' </summary>
    Private Sub PS_PageSlider_CreateContextMenu(sender As Object, e As AppWorkspace.AppWorkspace.ContextMenuEventArgs) Handles PS_PageSlider.CreateContextMenu
        'Formular mit Schablonen
        e.MenuData.ConfirmItems("FormularManipulationGroup", New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("Formularschablone", PageSliderContextMenuItem_SelPageFormularschablone, AddressOf PageSliderContextMenuItem_SelPageFormularschablone_Click))
        e.MenuData.ConfirmItems("BasicOperationGroup", New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("AddPage", PageSliderContextMenuItem_Add, AddressOf PageSliderContextMenuItem_Add_Click),
                                New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("DeletePage", PageSliderContextMenuItem_Delete, AddressOf PageSliderContextMenuItem_Delete_Click))

        If e.MenuData.MenuGroups.Contains("Clipboard") Then
            e.MenuData.MenuGroups("Clipboard").MenuItems("Copy").Handlers.Add(
                Sub(itm, eNCM)
                End Sub)
        End If

    End Sub

    ''' <summary>
    ''' Does nothing without a loaded Formular. Ctrl+N adds a page and Ctrl+F changes the template.
    ''' Delete, without Ctrl and only when CanDeletePages allows it, removes the selected pages.
    ''' </summary>
    Private Sub CheckPS_PageSlider_ShortCut(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If Context.Formular Is Nothing Then Exit Sub
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.N
                    Formular_NewPage()
                Case Keys.F
                    ' The template change needs exactly one page, so selecting zero or two pages
                    ' makes Ctrl+F do nothing.
                    If Me.PS_PageSlider.SelectedItems.Count <> 1 Then Exit Select
                    SelPage_ChangeSchablone()
            End Select
        ElseIf e.KeyCode = Keys.Delete AndAlso CanDeletePages Then
            Me.PS_PageSlider.DeleteSelectedPages()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' EditValueChanged, FocusChanged and SelectedTextChanged are reached through the type name, so
    ''' one subscription covers every instance. Calling this twice would run each handler twice per
    ''' event.
    ''' </summary>
    Private Sub Register_AppWorkspace()
        AddHandler Me.AWS_Main.RenderError, AddressOf HandleRenderError
        AddHandler Me.AWS_Main.GotFocus, Sub() UpdateControlDependingFunctionality()
        AddHandler Me.AWS_Main.LostFocus, Sub() UpdateControlDependingFunctionality()
        AddHandler Me.AWS_Main.PageListChanged, AddressOf AWS_Main_PageListChanged
        AddHandler Me.AWS_Main.SelectedObjectsChanged, AddressOf SelControlsChanged
        AddHandler Me.AWS_Main.ScaleFactorChanged, AddressOf AWS_Main_ScaleFactoryChanged
        AddHandler SelectableControlBase.EditValueChanged, AddressOf UpdateControlDepended_EditMode
        ' Shows a control's settings panel in FFLP_Settings while it has focus and removes it when
        ' focus is lost, so only focused controls' panels stay listed.
        AddHandler SelectableControlBase.FocusChanged, Sub(SelControlBase, HasFocus)
                                                           If HasFocus Then
                                                               Me.FFLP_Settings.Controls.Add(SelControlBase.SettingsPanel)
                                                           Else
                                                               Me.FFLP_Settings.Controls.Remove(SelControlBase.SettingsPanel)
                                                           End If
                                                       End Sub
        AddHandler SelTextBox.SelectedTextChanged, AddressOf ShowDialog_TextBoxModifications

    End Sub

    ''' <summary>
    ''' The Static delegates are created once per form, so the same delegate objects are passed to
    ''' AddHandler and RemoveHandler on every call.
    ''' </summary>
    Private Sub SelControlsChanged(newSelControls As IEnumerable(Of AppWorkspace.AppWorkspace.ISelectableObject))
        'Auto-Save-Reference:
        Static BoundsChangedEventHandler As EventHandler = AddressOf SelControl_BoundsChanged
        Static MaxCharLengthChanged As EventHandler(Of EventArgs) = AddressOf SelTextBox_MaxCharLengthChanged

        'Event-Handler entfernen:
        For Each SelControl In Me.SelectedFocusedControls
            ' Handlers must be removed from the old array before it is replaced, or controls that
            ' leave the selection keep raising BoundsChanged into this form.
            RemoveHandler SelControl.BoundsChanged, BoundsChangedEventHandler
            Dim SelTextBox As SelTextBox = TryCast(SelControl, SelTextBox)
            If SelTextBox IsNot Nothing Then
                RemoveHandler SelTextBox.MaxCharLengthChanged, MaxCharLengthChanged
            End If
        Next

        'Fokusierte Steuerelemente updaten:
        Me._SelectedFocusedControls = newSelControls.Where(Function(SelObj As AppWorkspace.AppWorkspace.ISelectableObject) SelObj.HasFocus AndAlso TypeOf SelObj Is SelectableControlBase).Cast(Of SelectableControlBase).ToArray()
        ' Runs after the array is replaced, so dependent functionality reads the new selection.
        Me.UpdateControlDependingFunctionality()

        'Event-Handler hinzufügen:
        For Each SelControl In Me.SelectedFocusedControls
            ' Re-attaches the same cached delegates to the new focused controls, matching the
            ' removal loop above.
            AddHandler SelControl.BoundsChanged, BoundsChangedEventHandler
            Dim SelTextBox As SelTextBox = TryCast(SelControl, SelTextBox)
            If SelTextBox IsNot Nothing Then
                AddHandler SelTextBox.MaxCharLengthChanged, MaxCharLengthChanged
            End If
        Next

        Me.UpdateRulerInfo()
        Me.Update()
    End Sub

    ''' <summary>
    ''' When the license lacks MultiPages and more than one page exists, the violation is reported
    ''' once per form through the Static flag. The extra pages are left in place here.
    ''' </summary>
    Private Sub AWS_Main_PageListChanged(sender As Object, e As EventArgs)
        'Bei mehrseitigen Formularen, wenn Lizenz es nicht erlaubt das Projekt schließen
        If Not Context.LizenzRechte.Item(Permission.Feature.MultiPages) AndAlso Me.AWS_Main.Pages.Count > 1 Then
            Static AlreadyReported As Boolean = False
            If Not AlreadyReported Then
                ErrorReport.ReportError(FormPrinter.App.Core.Diag.ErrorReport.ErrorIDs.InvalidLizenzExceptionMultipage, New InvalidLizenzOperationException("Mehrseitige Formulare nicht erlaubt"), Environment.StackTrace, New String() {})
                AlreadyReported = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the visible horizontal strip over the full client height with the theme brush. It then
    ''' moves the origin to the selected page to draw the shadow frame around its scaled canvas
    ''' rectangle.
    ''' </summary>
    Private Sub AWS_Main_DrawCanvasBackGround(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles AWS_Main.DrawCanvasBackground
        ' The renderer is created on the first paint and reused afterwards.
        Static FrameRenderer As New Theme.ShadowFrameRenderer
        e.Graphics.FillRectangle(Theme.Global.Style.AktStyle.Workspace_RenderBrush(Me.AWS_Main.ClientRectangle), New Rectangle(e.Graphics.VisibleClipBounds.Left, 0, e.Graphics.VisibleClipBounds.Width, Me.AWS_Main.ClientSize.Height))
        If Me.AWS_Main.SelectedPage IsNot Nothing Then
            Dim Matrix As New Drawing2D.Matrix
            Dim CanvasTranslationVector As PointF = Me.AWS_Main.CanvasTranslationVector(Me.AWS_Main.SelectedPage)
            Matrix.Translate(CanvasTranslationVector.X, CanvasTranslationVector.Y)
            e.Graphics.Transform = Matrix
            FrameRenderer.RenderShadowFrame(e.Graphics, Me.AWS_Main.CanvasRectScaled(Me.AWS_Main.SelectedPage))
            ' The transform is reset so that later drawing on the same Graphics is not offset by
            ' the page translation.
            e.Graphics.ResetTransform()
        End If
    End Sub

    ''' <summary>
    ''' Builds items only for the right mouse button. The "EditFormular" item toggles the mode
    ''' through SwitchModie.
    ''' </summary>
    Private Sub AWS_Main_CreateContextMenu(sender As Object, e As AppWorkspace.AppWorkspace.ContextMenuEventArgs) Handles AWS_Main.CreateContextMenu
        If e.Button = MouseButtons.Right Then
            Dim TSMI_EditFormular As New ToolStripMenuItem("Formular bearbeiten", Nothing, Nothing, Keys.Control Or Keys.B)
            Dim MenuItem As New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("EditFormular", TSMI_EditFormular, AddressOf SwitchModie)
            ' Masks Context.Modus with the Edit flag, so a nonzero result marks the item as
            ' checked.
            TSMI_EditFormular.Checked = (Context.Modus And SelControls.SelectableControlBase.Modie.Edit) <> 0 'am Besten Kontextmenü aktiviert bei aktivem Edit-Modus
            If e.MenuData.MenuGroups.Contains("Clipboard") Then
                e.MenuData.MenuGroups("Clipboard").MenuItems("Copy").Handlers.Add(
                    Sub(itm, ee)
                    End Sub)
            End If
            ' The data mapping item is offered only with a selection, edit mode and a form that
            ' has DataConnect. Otherwise only the edit toggle is added.
            If Me.AWS_Main.SelectedObjects.Count > 0 AndAlso Context.Modus(SelControls.SelectableControlBase.Modie.Edit) AndAlso Context.Formular.HasDataConnect Then 'Control ausgewählt
                Dim TSMI_ChangeDataConnectMapping As New ToolStripMenuItem("DataConnect Zuordnung ändern")
                Dim MappingMenuItem As New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("ChangeDataConnectMapping", TSMI_ChangeDataConnectMapping, AddressOf SelControlDialog_ChangeDataMapping)
                e.MenuData.ConfirmItems("ApplicationGroup", MappingMenuItem, MenuItem)
            Else 'Kein Control ausgewählt
                e.MenuData.ConfirmItems("ApplicationGroup", MenuItem)
            End If
        End If
    End Sub

#End Region

#Region "Render Error"

#Region "Methods"
    ''' <summary>
    ''' Replaces the failed rendering with a dark screen that shows an icon above a centered
    ''' message, hides the workspace's controls and reports the first error per form.
    ''' </summary>
    Private Sub HandleRenderError(Sender As Object, e As AppWorkspace.AppWorkspace.RenderErrorEventArgs)
        Static FirstRenderErrorOccured As Boolean = False
        Try
            With e.Graphics
                .Clear(Color.FromArgb(35, 48, 65))
                .TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                Dim Font As New Font("Veranda", 10, FontStyle.Bold)
                Dim Brush As New SolidBrush(Color.White)
                Dim StringFormat As New Drawing.StringFormat
                StringFormat.Alignment = Drawing.StringAlignment.Center
                StringFormat.LineAlignment = Drawing.StringAlignment.Center
                ' {0} inserts a newline three times, leaving blank lines between the heading and
                ' the message. The message depends on whether a Formular is loaded.
                Dim Txt As String = String.Format("Oh Nein :({0}{0}{0}{1}", vbNewLine, If(Context.Formular Is Nothing, "Fehler beim Erzeugen der Oberfläche." & vbNewLine &
                                       "Bitte starten Sie den FormPrinter neu.", "Fehler beim Anzeigen des Formulars." & vbNewLine & "Bitte öffnen Sie das Formular erneut."))
                Dim ErrorIcon As Image = My.Resources.ErrorIcon
                Dim ControlSize As Size = DirectCast(Sender, Control).Size
                Dim MaxTextSize As New Size(Math.Min(ControlSize.Width, 2000), ControlSize.Height)
                Dim TextSize As SizeF = e.Graphics.MeasureString(Txt, Font, MaxTextSize, StringFormat)
                ' Both dimensions are clamped to the control width, so the icon is drawn square
                ' with the icon's width as its size.
                Dim MaxErrorIconSize As New SizeF(Math.Min(ControlSize.Width, ErrorIcon.Width), Math.Min(ControlSize.Width, ErrorIcon.Width))
                Dim IconContainerSize As New Size(MaxErrorIconSize.Width, ErrorIcon.Height + 50)
                ' Centers text plus icon container vertically. For example, height 600, icon
                ' height 100 (container 150) and text height 40 give a text top of (600+150-40)/2
                ' = 355, and the icon starts at 355-150 = 205.
                Dim TextArea As New RectangleF((ControlSize.Width - TextSize.Width) / 2, (ControlSize.Height + IconContainerSize.Height - TextSize.Height) / 2, TextSize.Width, TextSize.Height)
                e.Graphics.DrawImage(ErrorIcon, New RectangleF((ControlSize.Width - MaxErrorIconSize.Width) / 2, TextArea.Top - IconContainerSize.Height, MaxErrorIconSize.Width, MaxErrorIconSize.Height))
                e.Graphics.DrawString(Txt, Font, Brush, TextArea, StringFormat)
                StringFormat.Dispose()
                Brush.Dispose()
                Font.Dispose()
            End With
            ' Only the main workspace's page objects are hidden; render errors from other senders
            ' just draw the screen.
            If Sender Is AWS_Main Then
                For Each SelObj As AppWorkspace.AppWorkspace.ISelectableObject In Me.AWS_Main.SelPageObjects
                    Dim SelControl As SelectableControl = TryCast(SelObj, SelectableControl)
                    If SelControl IsNot Nothing Then
                        'We saved the world because SelControl.Remove caused triggered EditChanged event on textbox element.
                        SelControl.RefControl.Visible = False
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        ' Reached even when drawing throws, because the Catch above swallows drawing exceptions;
        ' the Static flag limits reporting to the first error per form.
        If FirstRenderErrorOccured = False Then
            FirstRenderErrorOccured = True
            ErrorReport.ReportError(ErrorReport.ErrorIDs.RenderError, e.Exception, Environment.StackTrace, New String() {"Control=" & Sender.ToString()})
        End If
    End Sub
#End Region

#End Region

End Class

Partial Class MainWorkspaceForm
    Inherits Form

End Class
End Namespace
