' Lets the user choose which DataConnect records of a form go to a print run or a PDF export, and
' then starts that output. The check list mirrors the record collection index for index. Checking
' an item writes that record's PrintByMergePrint flag, and the output reads the flags, not the
' list. When the licensed consecutive option is ticked, the list is disabled and records are
' generated from the current record instead. Both output buttons fetch their records from
' GetSelectedRecords at click time, and they are enabled only while something would be output.
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.GuiLogic

Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Seriendruck: die DataConnect-Datensätze des Formulars, die gedruckt oder als PDF exportiert
''' werden sollen (gemerkt je Datensatz in PrintByMergePrint), und, wo die Lizenz es erlaubt,
''' fortlaufende Datensätze aus dem aktuellen Datensatz.
''' </summary>
Public Class Seriendruck
    Inherits Form

    Private ReadOnly CLB_Datensaetze As New CheckedListBox With {.CheckOnClick = True, .IntegralHeight = False, .Size = New Size(360, 240)}
    Private ReadOnly B_AlleAuswaehlen As New Button With {.Text = "Alle auswählen", .AutoSize = True}
    Private ReadOnly B_KeineAuswaehlen As New Button With {.Text = "Keine auswählen", .AutoSize = True}
    Private ReadOnly CB_Fortlaufend As New CheckBox With {.Text = "Fortlaufende Datensätze aus dem aktuellen Datensatz, Anzahl:", .AutoSize = True}
    ''' <summary>
    ''' Number of consecutive records to generate, from 1 to 9999; it is passed on as an Integer.
    ''' </summary>
    Private ReadOnly NUD_Fortlaufend As New NumericUpDown With {.Minimum = 1, .Maximum = 9999, .Width = 70}
    Private ReadOnly B_Drucken As New Button With {.Text = "&Drucken...", .AutoSize = True}
    Private ReadOnly B_PdfExport As New Button With {.Text = "Als &PDF exportieren...", .AutoSize = True}
    ''' <summary>
    ''' Because this button is also set as CancelButton, pressing Escape closes the window too.
    ''' </summary>
    Private ReadOnly B_Schliessen As New Button With {.Text = "Schließen", .AutoSize = True, .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Fixed at construction; every record access goes through its DataConnect.
    ''' </summary>
    Private ReadOnly formular As FormularProject

    Public Sub New()
        ' Uses the form currently held by the application context.
        Me.New(Context.Formular)
    End Sub

    Public Sub New(formular As FormularProject)
        If formular Is Nothing Then Throw New ArgumentNullException(NameOf(formular))
        ' Checked up front because the Datensaetze property dereferences DataConnect without a
        ' check.
        If formular.DataConnect Is Nothing Then Throw New InvalidOperationException("Für den Seriendruck muss DataConnect eingerichtet sein.")
        Me.formular = formular
        InitializeComponent()
        ' The controls must exist before LoadRecords fills the list and sets the button states.
        LoadRecords()
    End Sub

    Private Sub InitializeComponent()
        Text = "Seriendruck"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        CancelButton = B_Schliessen

        Dim layout As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(10), .Dock = DockStyle.Fill}
        Dim selectLine As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        selectLine.Controls.AddRange({B_AlleAuswaehlen, B_KeineAuswaehlen})
        Dim consecutiveLine As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        consecutiveLine.Controls.AddRange({CB_Fortlaufend, NUD_Fortlaufend})
        ' Fortlaufende Datensätze nur mit der Lizenz dafür.
        consecutiveLine.Visible = Context.LicenseManager.HasPermission(Features.ConsecutiveRecordPrint)
        Dim buttonLine As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        buttonLine.Controls.AddRange({B_Drucken, B_PdfExport, B_Schliessen})
        layout.Controls.AddRange({New Label With {.Text = "Folgende Datensätze ausgeben:", .AutoSize = True}, CLB_Datensaetze, selectLine, consecutiveLine, buttonLine})
        Controls.Add(layout)

        AddHandler CLB_Datensaetze.ItemCheck, AddressOf CLB_Datensaetze_ItemCheck
        AddHandler B_AlleAuswaehlen.Click, Sub() SetAllChecked(True)
        AddHandler B_KeineAuswaehlen.Click, Sub() SetAllChecked(False)
        AddHandler CB_Fortlaufend.CheckedChanged, Sub() UpdateEnabledState()
        AddHandler B_Drucken.Click, Sub() PrintRecords()
        AddHandler B_PdfExport.Click, Sub() ExportRecordsToPdf()
        AddHandler B_Schliessen.Click, Sub() Close()
    End Sub

    Private ReadOnly Property Datensaetze As DataConnectManager.DatensatzCollection
        Get
            Return formular.DataConnect.Datensätze
        End Get
    End Property

    Private Sub LoadRecords()
        CLB_Datensaetze.Items.Clear()
        For Each record In Datensaetze
            ' Items are added in collection order and never sorted, so a list index equals the
            ' record index the ItemCheck handler writes to.
            CLB_Datensaetze.Items.Add(record.Title, record.PrintByMergePrint)
        Next
        UpdateEnabledState()
    End Sub

    Private Sub CLB_Datensaetze_ItemCheck(sender As Object, e As ItemCheckEventArgs)
        ' ItemCheck is raised before the check state changes, so the new state is taken from
        ' e.NewValue and not from the list.
        Datensaetze(e.Index).PrintByMergePrint = (e.NewValue = CheckState.Checked)
        ' Beim Füllen im Konstruktor gibt es noch kein Handle; LoadRecords aktualisiert danach selbst.
        If IsHandleCreated Then BeginInvoke(New Action(AddressOf UpdateEnabledState))
    End Sub

    Private Sub SetAllChecked(value As Boolean)
        For i = 0 To CLB_Datensaetze.Items.Count - 1
            ' Each change goes through the ItemCheck handler, so the record flags follow the list.
            CLB_Datensaetze.SetItemChecked(i, value)
        Next
    End Sub

    Private Sub UpdateEnabledState()
        NUD_Fortlaufend.Enabled = CB_Fortlaufend.Checked
        CLB_Datensaetze.Enabled = Not CB_Fortlaufend.Checked
        ' For example, with consecutive off and no record flagged this is False, and both output
        ' buttons are disabled.
        Dim anyRecord = CB_Fortlaufend.Checked OrElse Datensaetze.Any(Function(r) r.PrintByMergePrint)
        B_Drucken.Enabled = anyRecord
        B_PdfExport.Enabled = anyRecord
    End Sub

    ''' <summary>
    ''' The records to output: the consecutive ones made from the current record, or the checked
    ''' ones in their order.
    ''' </summary>
    Private Function GetSelectedRecords() As IEnumerable(Of IRecord)
        If CB_Fortlaufend.Checked Then
            ' Starts from the collection's selected record; the checked items play no part here.
            Return formular.DataConnect.GetConescutiveService().CreateCosecutiveRecords(Datensaetze.SelectedDatensatz, CInt(NUD_Fortlaufend.Value))
        End If
        ' Returns the flagged records in collection order. ToArray fixes the result, so later
        ' checks in the list do not alter it.
        Return Datensaetze.Where(Function(r) r.PrintByMergePrint).Cast(Of IRecord)().ToArray()
    End Function

    Private Sub PrintRecords()
        Dim records As IEnumerable(Of IRecord)
        Try
            ' Generating records can fail with a DataConnectException; the user then gets a
            ' warning and nothing is printed.
            records = GetSelectedRecords()
        Catch ex As DataConnectException
            Context.Interactions.InformUser(ex.Message, NotificationLevel.Warning)
            Return
        End Try
        Context.MainForm.Formular_Print(True, records)
    End Sub

    Private Sub ExportRecordsToPdf()
        ' Returns quietly if the export permission is still missing after the promotion step.
        If Not Context.LicenseManager.HasPermissionAfterPromotion(Features.Export) Then Return
        ' Refreshes the current record before the dialog opens and before any records are
        ' gathered.
        Datensaetze.RefreshCurrentRecord()

        Using dialog As New ExportToPdf()
            dialog.FormularName = formular.FormularName(False)
            dialog.LoadFromConfig(Context.Config, formular)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Dialog settings are saved only when the dialog ends with OK.
            dialog.SaveToConfig(Context.Config, formular)

            Dim records As IEnumerable(Of IRecord)
            Try
                records = GetSelectedRecords()
            Catch ex As DataConnectException
                Context.Interactions.InformUser(ex.Message, NotificationLevel.Warning)
                Return
            End Try

            Dim exportTask As PdfExportTask
            ' Chooses between one file per record in a folder and all records in one file.
            If dialog.EinDatensatzProDatei Then
                ' The record name goes into the file name through the path pattern's {0}.
                exportTask = PdfExportTask.CreateForExportPdfPerRecord(dialog.SelectedFolderPath, dialog.FilePattern.Replace(ExportToPdf.DatensatznamePlatzhalter, "{0}"))
                ' Per-record export opens the target folder; the single-file branch below executes
                ' the created file instead.
                exportTask.OpenAfterCreation = If(dialog.OpenFolderAfterExport, OpenBehaviour.OpenInExplorer, OpenBehaviour.DontOpen)
            Else
                exportTask = PdfExportTask.CreateForExportPdfAllDataInOneFile(dialog.SelectedFilePath)
                exportTask.OpenAfterCreation = If(dialog.OpenFolderAfterExport, OpenBehaviour.Execute, OpenBehaviour.DontOpen)
            End If
            ' Runs inside Using, so the dialog is disposed only after this export call returns.
            exportTask.ExecuteExportTask(formular.Pages, records)
        End Using
    End Sub

End Class
End Namespace
