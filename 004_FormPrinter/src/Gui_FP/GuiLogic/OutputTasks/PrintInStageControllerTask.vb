' Drives the optional step-by-step print confirmation, where the user confirms each chunk of pages
' before it goes to the printer. PrintInStageControllerTask runs once per chunk. It fills the
' dialog model from the printer, the staging settings and the chunk's record and page range. It
' shows the dialog only when staging is on, and writes the user's staging choice back before
' passing the chunk inward. PrintInStagesDataProvider holds those settings: single-record and
' serial printing use separate storage. It also remembers the last enabled configuration, so
' switching staging off and on again restores it.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.FPWindows

Namespace Gui_FP.GuiLogic.OutputTasks

    Public Class PrintInStageControllerTask
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue)

        Private ReadOnly formularPages As IEnumerable(Of AppWorkspace.AppWorkspace.AppWorkspacePage)
        Private ReadOnly model As PrintInStageModel
        Private ReadOnly printInStageDataProvider As PrintInStagesDataProvider
        Private pages As List(Of AppWorkspace.AppWorkspace.AppWorkspacePage)

        Public Sub New(inner As IChainTask(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue), model As PrintInStageModel, formularPages As IEnumerable(Of AppWorkspace.AppWorkspace.AppWorkspacePage), printInStageDataProvider As PrintInStagesDataProvider)
            MyBase.New(inner)
            If model Is Nothing Then Throw New ArgumentNullException(NameOf(model))
            If printInStageDataProvider Is Nothing Then Throw New ArgumentNullException(NameOf(printInStageDataProvider))
            Me.printInStageDataProvider = printInStageDataProvider
            Me.formularPages = formularPages
            Me.model = model
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of PageWithContent)))
            ' Collects each distinct page across all chunks; InitializeModel depends on this list,
            ' so InitializePerform must run before the first Perform.
            pages = New List(Of AppWorkspace.AppWorkspace.AppWorkspacePage)(From a In allData.Flatten() Group By a.Page Into Group Select Page)
            MyBase.InitializePerform(allData)
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), document As PrintDocument) As VoidValue
            ' Materialized once because the chunk is enumerated several times below and then
            ' handed to the inner task.
            Dim pagesWithContent As List(Of PageWithContent) = data.ToList()
            Me.InitializeModel(document)
            Me.SetCurrentRecordInModel(pagesWithContent)
            Me.SetCurrentPageNumberInModel(pagesWithContent)
            If model.PrintInStages Then
                ' Any answer other than OK cancels the whole print by throwing AbortException
                ' instead of skipping the chunk.
                If model.ShowDialog() <> Windows.Forms.DialogResult.OK Then Throw New AbortException()
                ' Done before printing, so turning staging off in the dialog is saved to the
                ' provider and, through it, to the formular's settings.
                Me.StoreModelResult()
            End If
            ' Calls the inner task directly rather than through MyBase.Perform, and returns an
            ' empty VoidValue whatever the inner result is.
            inner.Perform(pagesWithContent, document)
            Return New VoidValue()
        End Function

        Private Sub SetCurrentPageNumberInModel(currentChunk As List(Of PageWithContent))
            If model.DisplayCurrentPageNumber Then
                ' This local shadows the pages field and uses the formular's own page order, not
                ' the distinct pages gathered from the data.
                Dim pages As AppWorkspace.AppWorkspace.AppWorkspacePage() = formularPages.ToArray()
                ' Numbers are one-based positions in the formular: with pages [A, B, C] and a
                ' chunk running from B to C, the dialog shows 2 to 3. A page not found gives
                ' IndexOf -1, which becomes 0.
                model.CurrentPageNumberFrom = Array.IndexOf(pages, currentChunk.First().Page) + 1
                model.CurrentPageNumberTo = Array.IndexOf(pages, currentChunk.Last().Page) + 1
            End If
        End Sub

        Private Sub SetCurrentRecordInModel(currentChunk As List(Of PageWithContent))
            If printInStageDataProvider.PrintRecordsInStageConfiguration = PrintRecordsInStageMode.ConfirmEveryRecord Then
                ' When every record must be confirmed, grouping the chunk by Content must be
                ' IsSingle; otherwise the single title shown would not cover the whole chunk.
                If (From a In currentChunk Group By a.Content Into Group).IsSingle = False Then
                    Throw New InvalidOperationException("Die Bestätigung des Druckvorgangs soll für jeden Datensatz angezeigt werden; es wurde aber mehr als ein Datensatz übermittelt")
                End If

                ' A chunk without a record (Nothing) yields a Nothing title instead of failing.
                model.CurrentRecord = GetRecordTitle(currentChunk.First().Content)
            End If
        End Sub

        Private Sub InitializeModel(document As PrintDocument)
            With Me.model
                .PrinterName = document.PrinterSettings.PrinterName
                ' Page numbers are shown only when a page staging mode is set (non-zero) and the
                ' print has more than one distinct page.
                .DisplayCurrentPageNumber =
                    CBool(Me.printInStageDataProvider.PrintPagesInStageConfiguration) _
                    And pages.MoreThanOne()
                .PrintInStages = Me.printInStageDataProvider.PrintInStages
                ' The dialog is always allowed to switch staging on or off; the switch is saved by
                ' StoreModelResult.
                .CanModifyPrintInStages = True
            End With
        End Sub

        Private Shared Function GetRecordTitle(record As IRecord) As String
            If record Is Nothing Then Return Nothing
            Return record.Title
        End Function

        Private Sub StoreModelResult()
            Me.printInStageDataProvider.SetPrintInStagesValue(Me.model.PrintInStages)
        End Sub

    End Class

    Public Class PrintInStagesDataProvider

        Private ReadOnly _formular As FormularProject
        Private ReadOnly _printMultipleRecords As Boolean

        Public Sub New(formular As FormularProject, printMultipleRecords As Boolean)
            _formular = formular
            _printMultipleRecords = printMultipleRecords
            If printMultipleRecords Then
                ' Seeds the remembered record mode, so enabling staging before any mode was ever
                ' set confirms each record in serial printing and never confirms in single
                ' printing.
                _lastPositivePrintRecordsInStageConfiguration = PrintRecordsInStageMode.ConfirmEveryRecord
            Else
                _lastPositivePrintRecordsInStageConfiguration = PrintRecordsInStageMode.NeverConfirm
            End If
            UpdateLastPositivePrintInStageValues()
        End Sub

        Protected Sub New()

        End Sub

        ''' <summary>
        ''' Single printing reads and writes the formular's normal page setting; serial printing
        ''' uses its separate serial setting.
        ''' </summary>
        Public Overridable Property PrintPagesInStageConfiguration As PrintPagesInStageMode
            Set(value As PrintPagesInStageMode)
                If Not _printMultipleRecords Then
                    _formular.PrintPagesInStageConfiguration = value
                Else
                    _formular.SerialPrintPrintPagesInStageConfiguration = value
                End If
                UpdateLastPositivePrintInStageValues()
            End Set
            Get
                If Not _printMultipleRecords Then
                    Return _formular.PrintPagesInStageConfiguration
                Else
                    Return _formular.SerialPrintPrintPagesInStageConfiguration
                End If
            End Get
        End Property

        ''' <summary>
        ''' For single printing, the record mode exists only in this provider instance and is not
        ''' written to the formular.
        ''' </summary>
        Dim _PrintRecordsInStageMode As PrintRecordsInStageMode = PrintRecordsInStageMode.NeverConfirm
        Public Overridable Property PrintRecordsInStageConfiguration As PrintRecordsInStageMode
            Set(value As PrintRecordsInStageMode)
                If Not _printMultipleRecords Then
                    _PrintRecordsInStageMode = value
                Else
                    _formular.SerialPrintPrintRecordsInStageConfiguration = value
                End If
                UpdateLastPositivePrintInStageValues()
            End Set
            Get
                If Not _printMultipleRecords Then
                    Return _PrintRecordsInStageMode
                Else
                    Return _formular.SerialPrintPrintRecordsInStageConfiguration
                End If
            End Get
        End Property

        Public Overridable ReadOnly Property PrintInStages As Boolean
            Get
                ' Staging counts as on when either mode is non-zero; Or evaluates both getters.
                Return (CInt(PrintPagesInStageConfiguration) <> 0) Or
                       (CInt(PrintRecordsInStageConfiguration) <> 0)
            End Get
        End Property

        ''' <summary>
        ''' Last configuration seen while staging was on, used by SetPrintInStagesValue(True) to
        ''' restore it; the page mode defaults to confirming every page.
        ''' </summary>
        Dim _lastPositivePrintPageInStageConfiguration As PrintPagesInStageMode = PrintPagesInStageMode.ConfirmEveryPage
        Dim _lastPositivePrintRecordsInStageConfiguration As PrintRecordsInStageMode
        Dim _printInStageValueUpdating As Boolean = False
        Private Sub UpdateLastPositivePrintInStageValues()
            ' The flag stops the intermediate setter calls in SetPrintInStagesValue from
            ' overwriting the remembered values.
            If PrintInStages And _printInStageValueUpdating = False Then
                _lastPositivePrintPageInStageConfiguration = PrintPagesInStageConfiguration
                _lastPositivePrintRecordsInStageConfiguration = PrintRecordsInStageConfiguration
            End If
        End Sub

        Public Overridable Sub SetPrintInStagesValue(value As Boolean)
            ' Without this flag, turning staging off would first set the page mode to NeverConfirm
            ' while the record mode was still active. PrintInStages would still be true, so
            ' NeverConfirm would be saved as the remembered page mode.
            Me._printInStageValueUpdating = True
            If value Then
                PrintPagesInStageConfiguration = _lastPositivePrintPageInStageConfiguration
                PrintRecordsInStageConfiguration = _lastPositivePrintRecordsInStageConfiguration
            Else
                PrintPagesInStageConfiguration = PrintPagesInStageMode.NeverConfirm
                PrintRecordsInStageConfiguration = PrintRecordsInStageMode.NeverConfirm
            End If
            Me._printInStageValueUpdating = False
        End Sub
    End Class

End Namespace
