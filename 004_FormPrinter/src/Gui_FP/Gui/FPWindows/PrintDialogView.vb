' Runs a print dialog form that edits a CustomPrintDialogModel in both directions: control events
' write choices into the model, and the model's PropertyChanged events push values back into the
' controls. Flags keep the two directions from re-triggering each other. OnShown fills the printer
' and page-range lists, copies the model into the controls and only then attaches the control
' handlers. A thread-pool timer polls WMI for each printer's offline state every three seconds and
' marshals the results onto the UI thread until the form closes. Printing first checks the typed
' page range and writes it into the document's PrinterSettings before returning OK; any other
' close is reported as Abort.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Threading
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.Utils.Extensions
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.GuiLogic.Printing

Namespace Gui_FP.Gui.FPWindows
Public Class PrintDialogView

    ''' <summary>
    ''' Set by the constructor that takes a model; every handler reads and writes through it.
    ''' </summary>
    ReadOnly model As CustomPrintDialogModel
    ''' <summary>
    ''' A System.Threading timer created with no due time, so it stays idle until
    ''' StartPrintStatusUpdater calls Change; its callback runs on a pool thread, not the UI thread.
    ''' </summary>
    ReadOnly printStatusUpdater As New Timer(Sub() UpdatePrinterStatus())

    ''' <summary>
    ''' Shared by all dialogs and used here only to ask for the default printer's name.
    ''' </summary>
    ReadOnly Shared printerSettingsInstance As New PrinterSettings

    ''' <summary>
    ''' True while PrintDialogModel_PropertyChanged copies model values into the controls, so the
    ''' stage checkbox handler does not write those same values back into the model.
    ''' </summary>
    Private updatingGuiByPropertyChanged As Boolean = False
    ''' <summary>
    ''' Remembers the stage mode that was active before the checkbox was cleared, so checking it
    ''' again restores that mode instead of a fixed one; starts as ConfirmEveryPage.
    ''' </summary>
    Private lastPrintRecordsIndiduallyCheckedState As PrintPagesInStageMode = PrintPagesInStageMode.ConfirmEveryPage
    ''' <summary>
    ''' Set while SetPrintRangeInPrintDocument clears the page text box, so TB_PageArea_TextChanged
    ''' does not react; without it, choosing the current page would clear the text and switch the
    ''' combo straight back to all pages.
    ''' </summary>
    Private resetPageArea As Boolean = False

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub New()
        ' dieser Aufruf ist für Designer erforderlich
        InitializeComponent()
        ' The top margin centers the spinner vertically in the print line row, e.g. a row height
        ' of 30 and a spinner height of 20 give a margin of 5.
        NUP_CopyCount.Margin = New Padding(NUP_CopyCount.Margin.Left, (FPL_PrintLine.Height - NUP_CopyCount.Height) / 2, NUP_CopyCount.Margin.Right, 0)
        Me.Size = Me.Size.Intersect(Screen.GetWorkingArea(Me).Size)
        ' The driver's own dialog is reached through winspool, which only Windows has.
        LL_NativePrintDialog.Visible = Environment.OSVersion.Platform = PlatformID.Win32NT
        ' Fügen Sie alle Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Public Sub New(ByVal model As CustomPrintDialogModel)
        ' Chains to the designer constructor so the controls exist before the model is stored.
        Me.New()
        Me.model = model
    End Sub

    Private Sub B_Print_Click(sender As Object, e As EventArgs) Handles B_Print.Click
        ' On an invalid range the dialog stays open with the text selected, so the user can retype
        ' it at once.
        If Not ValidateAndSetPrintArea() Then
            TB_PageArea.Focus()
            TB_PageArea.SelectAll()
        Else
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub B_Cancel_Click(sender As Object, e As EventArgs) Handles B_Cancel.Click
        ' Leaves DialogResult untouched; OnClosed turns it into Abort.
        Me.Close()
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        ' The lists are filled first because UpdateGuiByPrintDocument and the status timer look
        ' items up by title.
        InitializePrinterCombo()
        InitializePrintRangeAvailableItems()

        ' The tags mark the landscape choice: item 0 is portrait (False), item 1 is landscape
        ' (True).
        DirectCast(RC_Landscape.Items(0), RibbonComboItem).Tag = False
        DirectCast(RC_Landscape.Items(1), RibbonComboItem).Tag = True

        StartPrintStatusUpdater()
        UpdateGuiByPrintDocument()
        UpdatePaperFeedLabelText()
        ' Model enum values are used directly as item indices, so the combo item order must match
        ' the PrintModus and PageAlign numbering.
        RC_PrintModus.SelectedIndex = model.PrintModus 'Leeres Formular Bedrucken
        RC_Landscape.SelectedIndex = model.PageAlign 'Vertikal Bedrucken
        CB_PrintOnHardMargin.Checked = model.PrintFromHardMargin
        NUP_CopyCount.Value = model.PageCopies
        Me.Text = model.Title
        ' Keeps the print button's right edge fixed while its width adapts to the new caption,
        ' never narrower than Cancel; e.g. a right edge of 400 and a width of 110 put its left
        ' edge at 290.
        Dim previousPrintButtonRight As Integer = B_Print.Right
        B_Print.Text = model.PrintButtonText
        B_Print.Width = {B_Print.PreferredSize.Width + 20, B_Cancel.Width}.Max
        B_Print.Left = previousPrintButtonRight - B_Print.Width
        Dim previousPageName As Integer = TB_PageArea.Right
        ' Stretches the page text box from the label's right edge to where its own right edge was.
        TB_PageArea.Left = L_Pages.Right
        TB_PageArea.Width = previousPageName - TB_PageArea.Left

        UpdateCheckboxesByModel()

        ' Handlers are attached only after the controls hold the model's values, so the initial
        ' assignments above do not write back into the model.
        Call BindCombo(RC_Printer, Sub(elem) model.PrinterName = elem.Title)
        Call BindCombo(RC_PrintModus, Sub(elem) model.PrintModus = RC_PrintModus.SelectedIndex)
        Call BindCombo(RC_SelectedPages, Sub() SetPrintRangeInPrintDocument())
        Call BindCombo(RC_Landscape, Sub(elem) model.PageAlign = CType(RC_Landscape.SelectedIndex, PageAlign))
        AddHandler CB_PrintOnHardMargin.CheckedChanged, Sub() model.PrintFromHardMargin = CB_PrintOnHardMargin.Checked
        AddHandler CB_PrintPagesIndividually.CheckedChanged, Sub() UpdateModelPrintInStageAfterCheckedChanged()
        AddHandler CB_PrintRecordsIndividually.CheckedChanged, Sub() model.PrintRecordsIndividually = CB_PrintRecordsIndividually.Checked
        AddHandler LL_SwitchPaperFeedForwardOrBackward.LinkClicked, Sub() model.PaperFeedOnTheBack = Not model.PaperFeedOnTheBack
        AddHandler NUP_CopyCount.ValueChanged, Sub() model.PageCopies = NUP_CopyCount.Value
        ' Subscribed last; from here on, model changes flow back into the controls.
        AddHandler model.PropertyChanged, AddressOf PrintDialogModel_PropertyChanged

        RC_Printer.CalculateItemWidth()
        RC_Landscape.CalculateItemWidth()
        RC_PrintModus.CalculateItemWidth()
        RC_SelectedPages.CalculateItemWidth()

        Me.RC_Printer.Focus()

        MyBase.OnShown(e)
    End Sub

    Private Sub SetPrintRange(printerSettings As PrinterSettings)
        Dim fromPage As Integer = printerSettings.FromPage
        Dim toPage As Integer = printerSettings.ToPage

        Select Case printerSettings.PrintRange
            ' Each PrinterSettings range maps to one combo item; a range with no case here leaves
            ' the selection as it is.
            Case printerSettings.PrintRange.AllPages
                RC_SelectedPages.SelectedItem = PrintRangeItemAllPages
            Case printerSettings.PrintRange.CurrentPage
                ' The current-page item exists only when the model defines a current page, so
                ' otherwise the selection is left unchanged.
                If model.CurrentPageDefined Then RC_SelectedPages.SelectedItem = PrintRangeItemCurrentPage
            Case printerSettings.PrintRange.SomePages
                RC_SelectedPages.SelectedItem = PrintRangeItemCustom
                ' A single page shows as one number, e.g. 4, and a span as 3-5.
                TB_PageArea.Text = IIf(fromPage = toPage, fromPage, $"{fromPage}-{toPage}")
        End Select
    End Sub

    Private Sub UpdateModelPrintInStageAfterCheckedChanged()
        ' Ignores checkbox changes made by UpdateCheckboxesByModel during a model update.
        If updatingGuiByPropertyChanged Then Return
        If CB_PrintPagesIndividually.Checked Then
            ' Checking restores the mode remembered when the box was last cleared.
            model.PrintPagesInStageConfiguration = lastPrintRecordsIndiduallyCheckedState
        Else
            ' Already NeverConfirm: there is nothing to remember, and storing NeverConfirm would
            ' lose the mode to restore later.
            If model.PrintPagesInStageConfiguration = PrintPagesInStageMode.NeverConfirm Then Return
            lastPrintRecordsIndiduallyCheckedState = model.PrintPagesInStageConfiguration
            model.PrintPagesInStageConfiguration = PrintPagesInStageMode.NeverConfirm
        End If
    End Sub

    Private Sub PrintDialogModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Try
            ' The flag is cleared in Finally, so a failing update cannot leave the checkbox
            ' handler switched off.
            updatingGuiByPropertyChanged = True
            Select Case e.PropertyName
                Case NameOf(model.ShowWarningNoSuccessfullPrint)
                    Call PopulateWarnings()
                Case NameOf(model.PrintDocument)
                    Call UpdateGuiByPrintDocument()

                Case NameOf(model.PrintModus)
                    RC_PrintModus.SelectedIndex = model.PrintModus
                    Call UpdateGraficElements()
                Case NameOf(model.PageAlign)
                    RC_Landscape.SelectedIndex = model.PageAlign
                    Call UpdateGraficElements()
                Case NameOf(model.PaperFeedOnTheBack)
                    Call UpdatePaperFeedLabelText()
                    Call UpdatePrintAlignInstruction()
                Case NameOf(model.PrintPagesInStageConfiguration)
                    Call UpdateCheckboxesByModel()
                Case NameOf(model.PageCopies)
                    NUP_CopyCount.Value = model.PageCopies
            End Select
            ' Prefix matches also catch related properties such as the Visible and Enabled
            ' variants, which all feed UpdateCheckboxesByModel.
            If e.PropertyName.StartsWith("PrintPagesIndividually") Then
                Call UpdateCheckboxesByModel()
            ElseIf e.PropertyName.StartsWith(NameOf(model.PrintRecordsIndividually)) Then
                Call UpdateCheckboxesByModel()
            End If
        Finally
            updatingGuiByPropertyChanged = False
        End Try

    End Sub

    ''' <summary>
    ''' The stage checkbox shows whether any confirmation happens: it is checked for every mode
    ''' except NeverConfirm.
    ''' </summary>
    Private Sub UpdateCheckboxesByModel()
        FLP_PrintInStages_HorizontalHelper.Visible = model.PrintPagesIndividuallyVisible
        FLP_PrintInStages_HorizontalHelper.Enabled = model.PrintPagesIndividuallyEnabled
        CB_PrintPagesIndividually.Checked = model.PrintPagesInStageConfiguration <> PrintPagesInStageMode.NeverConfirm
        CB_PrintRecordsIndividually.Visible = model.PrintRecordsIndividuallyVisible
        CB_PrintRecordsIndividually.Checked = model.PrintRecordsIndividually
    End Sub

    ''' <summary>
    ''' Gathers the demo warning and the unprinted-configuration warning, separated by a blank line;
    ''' with neither, the label is empty and the panel is hidden.
    ''' </summary>
    Private Sub PopulateWarnings()
        Dim newLine = Environment.NewLine
        Dim warnings = New List(Of String)()
        If model.ShowWarningPrintDemo Then
            warnings.Add($"ACHTUNG{newLine}{newLine}Da Sie die Testversion des FormPrinters verwenden, wird beim Druckvorgang zusätzlich ein Kreuz durch das Formular gezeichnet.")
        End If
        If model.ShowWarningNoSuccessfullPrint Then
            warnings.Add($"Das Formular wurde noch nie mit der ausgewählten Druckkonfiguration erfolgreich bedruckt. Die Position des gedruckten Textes ist möglicherweise noch nicht ganz optimal.{newLine}Nach dem Druckvorgang haben Sie die Möglichkeit, die Druckposition zu optimieren.")
        End If
        L_WarningMsgs.Text = String.Join(newLine & newLine, warnings.ToArray())
        P_Warnings.Visible = warnings.Any()
        SetWarningsHeight()
    End Sub

    ''' <summary>
    ''' Also runs when the warnings panel resizes: the container fills the panel below its own top,
    ''' and the label takes the height its wrapped text needs at its current width.
    ''' </summary>
    Private Sub SetWarningsHeight() Handles P_Warnings.SizeChanged
        P_WarningScrollbarContainer.Height = P_Warnings.Height - P_WarningScrollbarContainer.Top
        L_WarningMsgs.Height = L_WarningMsgs.GetPreferredSize(New Size(L_WarningMsgs.Width, P_WarningScrollbarContainer.Height - L_WarningMsgs.Top)).Height
        L_WarningMsgs.Height = L_WarningMsgs.GetPreferredSize(New Size(L_WarningMsgs.Width, P_WarningScrollbarContainer.Height - L_WarningMsgs.Top)).Height
    End Sub

    Private Sub StartPrintStatusUpdater()
        ' First poll at once, then every 3000 ms.
        Call Me.printStatusUpdater.Change(0, 3000)
    End Sub

    Private Sub UpdateGraficElements()
        UpdateIcons()
        UpdatePrintAlignInstruction()
        ' The page range panel and the hard-margin option depend on model state; the hard-margin
        ' checkbox appears only in TextAndBackground mode.
        P_PageRange.Visible = model.ShowPrintRange
        CB_PrintOnHardMargin.Visible = model.PrintModus = PrintModus.TextAndBackground
    End Sub

    Private Sub UpdateIcons()
        Dim isVertical = model.Format.IsVertical
        ' Flip when the print orientation differs from the form's own: a vertical form printed
        ' landscape, or a horizontal form printed portrait.
        Dim flip As Boolean = (isVertical And model.PageAlign = PageAlign.Landscape) Or (Not isVertical And model.PageAlign = PageAlign.Portait)
        DirectCast(RC_PrintModus.Items(0), RibbonComboItem).Image = If(isVertical,
                If(flip, My.Resources.PrintTextOnly_VerticalPrintFlipped, My.Resources.PrintTextOnly_Vertical),
                If(flip, My.Resources.PrintTextOnly_HorizontalPrintFlipped, My.Resources.PrintTextOnly_Horizontal))
        ' For text with background the image depends on page align and, in portrait, on the form's
        ' orientation; landscape always uses the horizontal image.
        DirectCast(RC_PrintModus.Items(1), RibbonComboItem).Image = If(model.PageAlign = PageAlign.Portait,
                If(isVertical, My.Resources.PrintTextAndBackground_Vertical, My.Resources.PrintTextAndBackground_VerticalPrintFlipped),
                My.Resources.PrintTextAndBackground_Horizontal)
        ' Invalidate repaints the combo so the new images appear.
        RC_PrintModus.Invalidate()

        DirectCast(RC_Landscape.Items(0), RibbonComboItem).Image = If(isVertical, My.Resources.Vertical_PrintVertical, My.Resources.Landscape_PrintVertical)
        DirectCast(RC_Landscape.Items(1), RibbonComboItem).Image = If(isVertical, My.Resources.Vertical_PrintLandscape, My.Resources.Landscape_PrintLandscape)
        RC_Landscape.Invalidate()
    End Sub

    Private Sub UpdatePrintAlignInstruction()
        Dim img As Image = Nothing
        ' Reads the feeder side from the configuration flag, not from the model.
        Dim backSideFeeder As Boolean = Context.Config(Settings.FlagProperties.PrinterPaperFeedOnTheBack)
        Dim isHorizontal = model.Format.IsHorizontal
        Dim printModusTextOnly = model.PrintModus = PrintModus.TextOnly

        ' With background printing only a text instruction is shown and img stays Nothing, which
        ' clears the picture; text-only printing picks one of eight pictures by feeder side, form
        ' orientation and page align.
        If Not printModusTextOnly Then
            L_TextualPaperAlignInstruction.Text = $"Legen Sie das Papier {If(model.PageAlign = PageAlign.Landscape, "horizontal", "vertikal")} in den Druckerschacht."
        Else
            If backSideFeeder Then
                If isHorizontal Then
                    If model.PageAlign = PageAlign.Landscape Then
                        img = My.Resources.Hinten_Horizontal_Landscape
                    Else
                        img = My.Resources.Hinten_Horizontal_Portrait
                    End If
                Else
                    If model.PageAlign = PageAlign.Landscape Then
                        img = My.Resources.Hinten_Vertikal_Landscape
                    Else
                        img = My.Resources.Hinten_Vertikal_Portrait
                    End If
                End If
            Else
                If isHorizontal Then
                    If model.PageAlign = PageAlign.Landscape Then
                        img = My.Resources.Vorne_Horizontal_Landscape
                    Else
                        img = My.Resources.Vorne_Horizontal_Portrait
                    End If
                Else
                    If model.PageAlign = PageAlign.Landscape Then
                        img = My.Resources.Vorne_Vertikal_Landscape
                    Else
                        img = My.Resources.Vorne_Vertikal_Portrait
                    End If
                End If
            End If
        End If

        ' The text instruction and the paper-feed switch are mutually exclusive: the switch is
        ' offered only for text-only printing.
        L_TextualPaperAlignInstruction.Visible = Not printModusTextOnly
        P_SwitchPaperFeedForwardOrBackward.Visible = printModusTextOnly
        PB_PaperAlignInstruction.Image = img
    End Sub

    Private Sub InitializePrintRangeAvailableItems()
        ' Rebuilt from scratch; the current-page entry is offered only when the model defines a
        ' current page, matching SetPrintRange.
        RC_SelectedPages.Items.Clear()
        RC_SelectedPages.Items.Add(PrintRangeItemAllPages)
        If model.CurrentPageDefined Then RC_SelectedPages.Items.Add(PrintRangeItemCurrentPage)
        RC_SelectedPages.Items.Add(PrintRangeItemCustom)
    End Sub

    Private Sub UpdatePaperFeedLabelText()
        ' The link offers the opposite side of the current setting, e.g. a back feed shows the
        ' question for the front.
        Dim labelText = If(model.PaperFeedOnTheBack, "Papiereinzug vorne?", "Papiereinzug hinten?")
        LL_SwitchPaperFeedForwardOrBackward.Text = labelText
    End Sub

    Private Sub InitializePrinterCombo()
        RC_Printer.Items.Clear()
        ' Clearing PrinterName makes the settings report the system default printer, whose item
        ' then gets a distinct icon.
        printerSettingsInstance.PrinterName = Nothing
        Dim defaultPrinterName As String = printerSettingsInstance.PrinterName
        For Each printer In PrinterSettings.InstalledPrinters
            Dim item = New RibbonComboItem
            ' Item titles are the installed printer names; model.PrinterName and the WMI status
            ' poll both match items by these titles.
            RC_Printer.Items.Add(item)
            item.Title = printer
            item.Image = If(printer = defaultPrinterName, My.Resources.DefaultPrinter, My.Resources.Printer)
        Next
    End Sub

    Protected Overrides Sub OnClosed(e As EventArgs)
        ' Stops further status polls once the form is closed.
        Me.printStatusUpdater.Change(Timeout.Infinite, Timeout.Infinite)
        ' Anything other than a confirmed print, e.g. Cancel or the window's close box, is
        ' reported as Abort.
        If Me.DialogResult <> DialogResult.OK Then Me.DialogResult = DialogResult.Abort
        MyBase.OnClosed(e)
    End Sub

    ''' <summary>
    ''' Runs on the timer thread. Item lookups, description changes and the redraw are marshalled
    ''' to the UI thread through Invoke.
    ''' </summary>
    Private Sub UpdatePrinterStatus()
        Try
            ' A WMI query over all printers; a failure anywhere lands in the Catch below.
            Dim query As String = String.Format("SELECT Name, WorkOffline from Win32_Printer")
            Dim searcher = New ManagementObjectSearcher(query)
            Dim printers = searcher.Get()
            Dim statusChanged As Boolean = False
            For Each printer As ManagementObject In printers
                Dim printerName As String = printer.Properties("Name").Value
                Dim isOffline As Boolean
                ' If WorkOffline cannot be parsed, isOffline stays False and the printer shows as
                ' ready.
                Boolean.TryParse(printer.Properties("WorkOffline").Value, isOffline)
                Dim status As String = If(isOffline, "Offline", "Bereit")
                ' Invoke runs synchronously on the UI thread, so a statusChanged value set inside
                ' it is visible after the loop.
                Me.Invoke(Sub()
                              Dim item = RC_Printer.Items.Cast(Of RibbonComboItem).FirstOrDefault(Function(v) v.Title = printerName)
                              If (Not item Is Nothing) Then
                                  If (item.Description <> status) Then
                                      item.Description = status
                                      statusChanged = True
                                  End If
                              End If
                          End Sub)
            Next
            ' One repaint after all printers, and only if some description changed.
            If statusChanged Then
                Me.Invoke(Sub()
                              RC_Printer.Invalidate()
                          End Sub)
            End If
        Catch ex As Exception
            ' Any failure blanks every status and stops polling for the rest of the dialog's life.
            For Each oItem As RibbonComboItem In RC_Printer.Items
                oItem.Description = ""
            Next
            Call Me.printStatusUpdater.Change(Timeout.Infinite, Timeout.Infinite)
        End Try

    End Sub

    ''' <summary>
    ''' Setzt die Zustände der Buttons (y-achse) sowie den Seitenbereichstext (links im Menü)
    ''' auf Basis der aktuellen Printer Einstelllungen.
    ''' </summary>
    Private Sub UpdateGuiByPrintDocument()
        Dim modelPrinter = model.PrinterName
        ' Selects the item titled with the model's printer, or clears the selection when none
        ' matches.
        RC_Printer.SelectedItem = RC_Printer.Items.Cast(Of RibbonComboItem).FirstOrDefault(Function(v) v.Title = modelPrinter)
        Dim physicalPage As PaperSize = model.PrintDocument.DefaultPageSettings.PaperSize
        Dim paperFormat As USize = model.Format
        ' Compares the physical paper with the form's format through VerticalLandscape. If they
        ' match, only the paper name is shown; otherwise the form's size in cm is shown with the
        ' physical paper named below it, and the picture is placed 5 px right of the label.
        If physicalPage.USize.VerticalLandscape = paperFormat.VerticalLandscape Then
            PB_VirtualPaperSize.Visible = False
            L_PaperSize.Text = "Papierformat: " & physicalPage.PaperName
        Else
            L_PaperSize.Text = $"Papierformat: {Context.ConvertToCm(paperFormat.VerticalLandscape.Width, True)}cm x {Context.ConvertToCm(paperFormat.VerticalLandscape.Height, True)}cm{Environment.NewLine}(physikalische auf {physicalPage.PaperName})"
            PB_VirtualPaperSize.Left = L_PaperSize.Right + 5
            PB_VirtualPaperSize.Visible = True
        End If
        ' Range, warnings and graphics are refreshed after the printer, so they reflect the
        ' current document.
        SetPrintRange(model.PrintDocument.PrinterSettings)
        PopulateWarnings()
        UpdateGraficElements()
    End Sub

    Private Shared Sub BindCombo(combo As RibbonCombo, updateModelAction As Action(Of RibbonComboItem))
        ' Each combo change passes the selected item to the action; some actions ignore it and
        ' read the combo directly.
        AddHandler combo.SelectedIndexChanged, Sub() updateModelAction.Invoke(combo.SelectedItem)
    End Sub

    Private Sub LL_NativePrintDialog_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_NativePrintDialog.LinkClicked
        ' Orientation before the driver dialog, compared afterwards to detect a change.
        Dim oLand = model.Landscape
        Dim pset As PrinterSettings = model.PrintDocument.PrinterSettings
        ' GetHdevmode returns a global memory handle that this method must free with GlobalFree on
        ' every path.
        Dim hdevMode = pset.GetHdevmode(model.PrintDocument.DefaultPageSettings)
        Dim devModePtr = UnsafeNativeMethods.GlobalLock(hdevMode)
        ' With mode 0, DocumentProperties returns the DEVMODE size the driver needs, which is used
        ' to size buf.
        Dim devModeSize As Integer = SafeNativeMethods.DocumentProperties(Me.Handle, IntPtr.Zero, pset.PrinterName, devModePtr, devModePtr, 0)
        Dim buf As IntPtr = Marshal.AllocHGlobal(devModeSize)
        ' Mode 14 combines DM_IN_BUFFER, DM_IN_PROMPT and DM_OUT_BUFFER: it starts from the
        ' current DEVMODE, shows the driver's dialog and writes the result into buf.
        Dim dialogResultCode = SafeNativeMethods.DocumentProperties(Me.Handle, IntPtr.Zero, pset.PrinterName, buf, devModePtr, 14)
        UnsafeNativeMethods.GlobalUnlock(hdevMode)
        ' 1 = IDOK. On cancel or error buf holds no valid DEVMODE, so nothing is applied.
        If dialogResultCode <> 1 Then
            UnsafeNativeMethods.GlobalFree(hdevMode)
            Marshal.FreeHGlobal(buf)
            Return
        End If
        ' Applies the driver's settings to both the printer settings and their default page
        ' settings before the buffers are freed.
        pset.SetHdevmode(buf)
        pset.DefaultPageSettings.SetHdevmode(buf)
        UnsafeNativeMethods.GlobalFree(hdevMode)
        Marshal.FreeHGlobal(buf)
        model.PrintDocument.PrinterSettings.DefaultPageSettings.PaperSize = model.PrintDocument.DefaultPageSettings.PaperSize
        ' If the driver changed the orientation, PageAlign is toggled, and the model's
        ' PropertyChanged then updates the orientation combo and icons; e.g. portrait before and
        ' landscape chosen in the driver gives Landscape.
        If model.PrintDocument.PrinterSettings.DefaultPageSettings.Landscape <> oLand Then
            model.PageAlign = If(model.PageAlign = App.Core.DataModel.PageAlign.Landscape, PageAlign.Portait, PageAlign.Landscape)
        End If
    End Sub

    Private Sub TB_PageArea_TextChanged(sender As Object, e As EventArgs) Handles TB_PageArea.TextChanged
        ' Ignores edits made by SetPrintRangeInPrintDocument.
        If resetPageArea Then Return
        ' Typing switches the range combo: empty text means all pages and any other text a custom
        ' range; the combo binding then runs SetPrintRangeInPrintDocument.
        If TB_PageArea.Text = "" Then
            RC_SelectedPages.SelectedItem = PrintRangeItemAllPages
        Else
            RC_SelectedPages.SelectedItem = PrintRangeItemCustom
        End If
    End Sub

    Private Sub SetPrintRangeInPrintDocument()
        ' Guards TB_PageArea_TextChanged while the text is cleared below.
        resetPageArea = True
        If RC_SelectedPages.SelectedItem Is PrintRangeItemAllPages Then
            model.PrintDocument.PrinterSettings.PrintRange = PrintRange.AllPages
            TB_PageArea.Text = ""
        ElseIf RC_SelectedPages.SelectedItem Is PrintRangeItemCurrentPage Then
            Try
                model.PrintDocument.PrinterSettings.PrintRange = PrintRange.CurrentPage
            Catch ex As InvalidEnumArgumentException
                ' Mono's setter refuses CurrentPage; its field takes it, as .NET's setter does.
                GetType(PrinterSettings).GetField("print_range", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(model.PrintDocument.PrinterSettings, PrintRange.CurrentPage)
            End Try
            TB_PageArea.Text = ""
        ElseIf RC_SelectedPages.SelectedItem Is PrintRangeItemCustom Then
            ' Only the range kind is set here; FromPage and ToPage are written by
            ' ValidateAndSetPrintArea when printing.
            model.PrintDocument.PrinterSettings.PrintRange = PrintRange.SomePages
        End If
        resetPageArea = False
    End Sub

    Private Function ValidateAndSetPrintArea() As Boolean
        Dim pageRange As Range(Of Integer) = Nothing
        Dim isValid As Boolean = True
        ' Blank text means the model's full page span; otherwise the text must parse and lie
        ' within MinimumPage to MaximumPage. E.g. with pages 1 to 10, 3-5 sets From 3 and To 5,
        ' while 8-12 is rejected with a warning.
        If TB_PageArea.Text.Trim() = "" Then
            pageRange = Range.Create(Of Integer)(model.MinimumPage, model.MaximumPage)
        ElseIf Not RangeResolver.TryParseRange(TB_PageArea.Text, pageRange) Then
            Context.Interactions.InformUser("Der Druckbereich ist ungültig." & vbNewLine & "Bitte geben Sie eine Seite oder einen Druckbereich an, z.B. 3-5", NotificationLevel.Error)
            isValid = False
        ElseIf pageRange.LowerBound < model.MinimumPage OrElse pageRange.UpperBound > model.MaximumPage Then
            Context.Interactions.InformUser(
                $"Der ausgewählte Seitenbereich ist ungültig. Bitte geben Sie einen Seitenbereich zwischen {model.MinimumPage} und {model.MaximumPage} an", NotificationLevel.Warning)
            isValid = False
        End If
        ' Page bounds are written only for a valid range, and are written also when the range kind
        ' is all pages or current page.
        If isValid Then
            model.PrintDocument.PrinterSettings.FromPage = pageRange.LowerBound
            model.PrintDocument.PrinterSettings.ToPage = pageRange.UpperBound
        End If
        Return isValid
    End Function

    Private Sub LL_PrintInStageConfig_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_PrintInStageConfig.LinkClicked
        ' Opens the stage configuration modally over this dialog on the same model; its changes
        ' reach these controls through PropertyChanged.
        Using view = New PrintInStagesConfigurationView(model)
            view.ShowDialog(Me)
        End Using
    End Sub

End Class
End Namespace
