' Holds one printable form: its pages, page format, print flags, print offset, calibration
' matrices, attributes and an optional spreadsheet (DataConnect) or database data source, and
' reads and writes all of it as a serialized XML node tree. Loading goes from the constructor to
' the path overload of LoadFromFile, which turns I/O errors into FormularLoadException, and then
' to the data overload, which fills the properties while undo recording is off. The loaded tree is
' kept in fileData, so later saves start from it and keep nodes this class does not write. Each
' tracked property setter records its change through CheckForChanges into undo items created in
' InitializeUndoRedo, and undo replay writes values back through the same setters. Saving clones
' fileData, lets a strategy function update the copy, writes it with a backup and only then
' replaces fileData and SavePath, while a file watcher reports outside changes to the saved file.
Option Strict On

Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports UndoRedo

Namespace App.Core.DataModel
    Public NotInheritable Class FormularProject : Implements IDisposable, ICalibrationService

        ''' <summary>
        ''' Consulted while loading to decide which parts a file may bring in (extra pages,
        ''' DataConnect, database link, professional tools), and while saving to decide whether a
        ''' DataConnect node may be removed and whether the professional-tools mark is cleared.
        ''' </summary>
        Private ReadOnly licenseManager As ILicenseManager

        ''' <summary>
        ''' Named loggers taken from the assembly of Context; each load or save path writes its
        ''' errors to the logger for the file kind or subsystem involved.
        ''' </summary>
        Private Shared ReadOnly fmpxLogger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "fmpx")
        Private Shared ReadOnly fmpLogger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "fmp")
        Private Shared ReadOnly matrixLogger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "Matrix")
        Private Shared ReadOnly dataConnectLogger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "DataConnect")

        Private Sub New(licenseManager As ILicenseManager)
            Me.licenseManager = licenseManager
        End Sub

        ''' <summary>
        ''' Creates a blank form. The page collection needs the undo manager, which is a field
        ''' initializer and so already exists here. InitializeUndoRedo reads the current property
        ''' values as the starting state of each undo item, so the format and attributes set before
        ''' it form that baseline.
        ''' </summary>
        Public Sub New(licenseManager As ILicenseManager, Optional attributes As AttributeMgr = Nothing)
            Me.licenseManager = licenseManager
            _Pages = New AppWorkspace.AppWorkspace.PageCollection(UndoRedoManager)
            Me.Format = New USize(583, 413)
            If attributes IsNot Nothing Then Me.Attributes = attributes
            InitializeUndoRedo()
            ' Numbering continues across restarts because the counter lives in the temporary file.
            ' With a stored count of 3 the new form is named Formular4 and 4 is written back; if
            ' reading fails the count is 0, giving Formular1.
            Dim newFileCount As Integer = NewFormularFileCount + 1
            _FormularName = "Formular" & newFileCount
            NewFormularFileCount = newFileCount
        End Sub

        ''' <summary>
        ''' Load constructor: the undo machinery is prepared before LoadFromFile so that setters
        ''' called during loading find their undo items; LoadFromFile itself switches recording off
        ''' while it runs.
        ''' </summary>
        Private Sub New(filePath As String, licenseManager As ILicenseManager, Optional attributes As AttributeMgr = Nothing)
            Me.licenseManager = licenseManager
            If filePath Is Nothing Then Throw New ArgumentNullException(NameOf(filePath))
            _Pages = New AppWorkspace.AppWorkspace.PageCollection(UndoRedoManager)
            If attributes IsNot Nothing Then Me.Attributes = attributes
            InitializeUndoRedo()
            LoadFromFile(filePath)
        End Sub

        ''' <summary>
        ''' Entry point for opening a file. Apart from a null path, which raises
        ''' ArgumentNullException, every load failure reaches the caller as FormularLoadException.
        ''' </summary>
        Public Shared Function Load(filePath As String, licenseManager As ILicenseManager, Optional attributes As AttributeMgr = Nothing) As FormularProject
            Return New FormularProject(filePath, licenseManager, attributes)
        End Function

#Region "Dispose"
        'IDisposable
        Private _disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Sub Dispose(disposing As Boolean)
            ' Guarded by _disposedValue so that repeated calls release the undo helper, the data
            ' source and the pages only once.
            If Not Me._disposedValue Then
                If disposing Then
                End If
                undoHelper.Dispose()

                ' The data source is optional, hence the null check; the pages always exist after
                ' either public constructor.
                If Me.DataConnect IsNot Nothing Then Me.DataConnect.Dispose()
                _Pages.Dispose()

            End If
            Me._disposedValue = True
        End Sub

#Region "IDisposable Support"
        ' Diese Funktion wird vom Client ausgeführt, damit Bereinigungscode im Code
        '   aufgerufen werden kann.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region

        Private _DataConnect As DataConnectManager

        ''' <summary>
        ''' Assigning a different data source detaches the record-selection handler from the old
        ''' one, records the change as a single undo step and, for a non-null source, rebinds every
        ''' control to the selected record. Assigning the same instance does nothing.
        ''' </summary>
        Public Property DataConnect As DataConnectManager
            <DebuggerStepThrough>
            Get
                Return _DataConnect
            End Get
            Set(ByVal value As DataConnectManager)
                ' A Static local in an instance member exists once per project, so RemoveHandler
                ' receives the same delegate that AddHandler registered; a new lambda on each call
                ' would not detach anything.
                Static selDatensatzChangedHandler As EventHandler(Of EventArgs) = Sub(sender As Object, e As EventArgs) DataConnect_SelDatensatzChanged()
                If Me.DataConnect IsNot value Then
                    Dim oldDcm As DataConnectManager = Me.DataConnect

                    ' True when the old and new source read the same workbook, meaning only
                    ' settings such as the start cell were rebuilt; the undo step then takes
                    ' undoRedoNameDataConnectStartzelle as its title.
                    Dim rebuildedDcm As Boolean = Me.DataConnect IsNot Nothing AndAlso value IsNot Nothing AndAlso Me.DataConnect.WorkbookPath = value.WorkbookPath

                    If Me.DataConnect IsNot Nothing Then
                        RemoveHandler Me.DataConnect.Datensätze.SelectedDatensatzChanged, selDatensatzChangedHandler
                    End If

                    _DataConnect = value

                    ' The container groups the source change, the reset of the selected-record
                    ' item and the selection applied afterwards into one undo step.
                    UndoRedoManager.OpenUndoContainer()
                    Me.CheckForChanges(undoItemDataConnect, value, If(rebuildedDcm, undoRedoNameDataConnectStartzelle, Nothing))

                    If Me.DataConnect IsNot Nothing Then
                        AddHandler Me.DataConnect.Datensätze.SelectedDatensatzChanged, selDatensatzChangedHandler

                        ' Recomputed for the new source because the column range depends on the
                        ' columns the controls are bound to.
                        SetDataConnectUsedColumnRange()

                        ' The record item is reset to the empty record (Nothing, index -1) before
                        ' the current selection is applied, so the selection recorded next is
                        ' compared against a neutral start.
                        Me.CheckForChanges(undoItemDataConnectSelDatensatz, New UndoRecordDatensatz(Nothing, -1))
                        DataConnect_SelDatensatzChanged()

                        Context.Config.SetPerformedAction(Advertising.PerformedActions.UsingDataConnect)
                    Else
                        ' With no source left, every control loses its record binding.
                        For Each selControl In Me.SelControls
                            selControl.Record = Nothing
                        Next
                    End If

                    UndoRedoManager.CloseUndoContainer()

                    ' Raised after the undo container is closed, passing both the previous and the
                    ' new manager.
                    OnDataConnectChanged(oldDcm, value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Limits the data source to the columns actually bound. Example: controls bound to columns
        ''' 2 and 5 with title column 1 give FirstColumn = Min(1, 2) = 1 and LastColumn = 5. When no
        ''' control is bound, DefaultIfEmpty yields the single value 0, so FirstColumn becomes
        ''' Min(titleColumn, 0) and LastColumn becomes 0.
        ''' </summary>
        Public Sub SetDataConnectUsedColumnRange()
            If Me.DataConnect Is Nothing Then Return
            Dim usedSpalten As Integer() = (From selControl In Me.SelControls
                                            Where selControl.DataConnectColumnIndex > -1
                                            Select selControl.DataConnectColumnIndex).DefaultIfEmpty.ToArray
            Me.DataConnect.FirstColumn = Math.Min(Me.DataConnect.DatensatzTitleColumn, usedSpalten.Min)
            Me.DataConnect.LastColumn = usedSpalten.Max
        End Sub

        ''' <summary>
        ''' Read by Handle_UndoItem_DataConnect; while True, undo or redo of the data source item
        ''' does not assign DataConnect.
        ''' </summary>
        Public Property IgnoreUndoDataConnectChanged As Boolean = False


        Public ReadOnly Property HasDataConnect As Boolean
            Get
                Return Me.DataConnect IsNot Nothing
            End Get
        End Property

        Public Sub RefreshCurrentRecord()
            If Me.DataConnect IsNot Nothing Then
                Me.DataConnect.Datensätze.RefreshCurrentRecord()
            End If
        End Sub

        Public Event DataConnectChanged As EventHandler(Of DataConnectChangedEventArgs)

        Protected Sub OnDataConnectChanged(oldValue As DataConnectManager, newValue As DataConnectManager)
            RaiseEvent DataConnectChanged(Me, New DataConnectChangedEventArgs(oldValue, newValue))
        End Sub

        ''' <summary>
        ''' Pushes the newly selected record into every control and records the selection for undo.
        ''' The per-instance Static flag stops re-entry when assigning Record raises another
        ''' selection change, and it is reset in Finally so an exception cannot block later calls.
        ''' </summary>
        Private Sub DataConnect_SelDatensatzChanged()
            Static datensatzChangedInProgress As Boolean = False
            If datensatzChangedInProgress Then Return 'Rekursion verhindern
            ' The work runs through the error-handling wrapper under the name SelDatensatzChanged
            ' instead of directly.
            Context.ErrorHandling.PerformDataConnectFuncAfterDataConnectLoaded(Me, "SelDatensatzChanged",
                                                                               Sub()
                                                                                   Try
                                                                                       datensatzChangedInProgress = True
                                                                                       ' Captured before any control is updated, so the
                                                                                       ' undo value holds the record and index that caused
                                                                                       ' this call.
                                                                                       Dim undoDcdRec As New UndoRecordDatensatz(DataConnect.Datensätze.SelectedDatensatz, DataConnect.Datensätze.SelectedDatensatzIndex)
                                                                                       ' While the helper is replaying an undo item,
                                                                                       ' nothing is recorded or reassigned here; the
                                                                                       ' FinishUndoRedo handler applies the restored index
                                                                                       ' once replay ends.
                                                                                       If Not undoHelper.URItemChanging Then
                                                                                           OpenUndoContainer(undoItemDataConnectSelDatensatz.Title)
                                                                                           Try
                                                                                               Dim dcdsatz As DataConnectManager.Datensatz = Me.DataConnect.Datensätze.SelectedDatensatz
                                                                                               For Each selControl In Me.SelControls
                                                                                                   selControl.Record = dcdsatz
                                                                                               Next
                                                                                               CheckForChanges(undoItemDataConnectSelDatensatz, undoDcdRec)
                                                                                           Finally
                                                                                               ' Closed in Finally so a failing control assignment
                                                                                               ' cannot leave the undo container open.
                                                                                               CloseUndoContainer()
                                                                                           End Try
                                                                                       End If
                                                                                   Finally
                                                                                       datensatzChangedInProgress = False
                                                                                   End Try
                                                                               End Sub)
        End Sub

#Region "Printing"
        ''' <summary>
        ''' Gibt an, ob beim seriellen Druck ohne MergePrint alle Seiten auf einmal oder nur eine Seite per Bestätigung des Users gedruckt wird.
        ''' </summary>
        Public Property SerialPrintPrintPagesInStageConfiguration As PrintPagesInStageMode
            Get
                Return _SerialPrintPrintPagesInStageConfiguration
            End Get
            Set(value As PrintPagesInStageMode)
                ' Only a real change creates an undo version; assigning the current value is
                ' ignored. The records setting below follows the same rule.
                If value <> Me.SerialPrintPrintPagesInStageConfiguration Then
                    _SerialPrintPrintPagesInStageConfiguration = value

                    CheckForChanges(undoItemSerialPrintPrintPagesInStageConfiguration, value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Starting value until a file or the user sets it. LoadFromFile reads the stored value
        ''' only from a loaded DataConnect node and UpdateFileData writes it only there, so it is
        ''' kept in the file only together with a data source.
        ''' </summary>
        Private _SerialPrintPrintPagesInStageConfiguration As PrintPagesInStageMode = PrintPagesInStageMode.NeverConfirm

        ''' <summary>
        ''' Gibt an, ob beim seriellen Druck ohne MergePrint alle Seiten auf nach jedem Datensatz oder nach den einzelnen Seiten gedruckt wird. Ist <see cref="SerialPrintPrintPagesInStageConfiguration"/> auf <see cref="PrintPagesInStageMode.NeverConfirm"/> gesetzt, so ist diese Eigenschaft irrelevant.
        ''' </summary>
        Public Property SerialPrintPrintRecordsInStageConfiguration As PrintRecordsInStageMode
            Get
                Return _SerialPrintPrintRecordsInStageConfiguration
            End Get
            Set(value As PrintRecordsInStageMode)
                If value <> SerialPrintPrintRecordsInStageConfiguration Then
                    _SerialPrintPrintRecordsInStageConfiguration = value

                    CheckForChanges(undoItemSerialPrintPrintRecordsInStageConfiguration, value)
                End If
            End Set
        End Property

        Private _SerialPrintPrintRecordsInStageConfiguration As PrintRecordsInStageMode = PrintRecordsInStageMode.NeverConfirm
#End Region

        ''' <summary>
        ''' Reports the read-only attribute of the saved file; an unsaved project, or any exception
        ''' while reading the file info, yields False.
        ''' </summary>
        Public ReadOnly Property FileIsReadonly As Boolean
            Get
                Try
                    If SavePath IsNot Nothing Then Return New IO.FileInfo(SavePath).IsReadOnly
                Catch ex As Exception
                End Try
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Enthält nach dem Laden des Formulars einen Pfad an dem die zuletzt geladene FMP zu finden war, ansonten Nothing
        ''' </summary>
        Public Property SavePath As String
            Get
                Return _SavePath
            End Get
            Private Set(value As String)
                ' VB string comparison treats Nothing like an empty string, so switching between
                ' the two is not a change. A new path also renames the form to its file name,
                ' extension included.
                If value <> SavePath Then
                    _SavePath = value
                    _FormularName = IO.Path.GetFileName(SavePath)
                End If
            End Set
        End Property
        Private _SavePath As String = Nothing

        Private _FormularName As String = ""
        ''' <summary>
        ''' Enthält nach dem Laden des Formulars den Namen des Formulars
        ''' </summary>
        Public ReadOnly Property FormularName(Optional withExtension As Boolean = False) As String
            Get
                ' Returns the stored name unchanged when the extension is wanted or there is no
                ' dot; otherwise cuts at the last dot, so Invoice.v2.fmpx gives Invoice.v2. Names
                ' made for new forms have no dot and come back whole.
                If withExtension OrElse Not _FormularName.Contains(".") Then Return _FormularName
                Return _FormularName.Substring(0, _FormularName.LastIndexOf(".", StringComparison.InvariantCulture))
            End Get
        End Property

        ''' <summary>
        ''' Created by each public constructor with the undo manager and disposed in Dispose;
        ''' SelControls enumerates its contents.
        ''' </summary>
        Private ReadOnly _Pages As AppWorkspace.AppWorkspace.PageCollection

        Public ReadOnly Property Pages As AppWorkspace.AppWorkspace.PageCollection
            Get
                Return _Pages
            End Get
        End Property

        ''' <summary>
        ''' Held in memory only; neither load nor save in this class reads or writes it.
        ''' </summary>
        Public PdfExportLastFilePatternNonPersistent As String

#Region "Datenbankverbindung"
        ''' Gibt die Datenbankverbindung dieses Formulars zurück oder setzt sie
        Public Property DatabaseProperties As DatabaseProperties
            Get
                Return _databaseProperties
            End Get
            Set(ByVal value As DatabaseProperties)
                ' Nothing is refused. An absent connection is expressed by
                ' DatabaseProperties.Empty, the initial value, and UpdateFileData checks
                ' HasDatabaseConnection to decide whether the node is written.
                If value Is Nothing Then Throw New ArgumentNullException("Value")
                ' Compared by reference, so an equal but newly built object still counts as a
                ' change and creates an undo version.
                If Me.DatabaseProperties IsNot value Then
                    Dim oldDbProp = Me.DatabaseProperties
                    _databaseProperties = value
                    CheckForChanges(undoItemDataBase, value)
                    OnDatabaseConnectionChanged(oldDbProp, value)
                End If
            End Set
        End Property
        Private _databaseProperties As DatabaseProperties = DatabaseProperties.Empty

        Public Event DatabaseConnectionChanged As EventHandler(Of DatabaseConnectionChangedEventArgs)

        Protected Sub OnDatabaseConnectionChanged(oldValue As DatabaseProperties, newValue As DatabaseProperties)
            RaiseEvent DatabaseConnectionChanged(Me, New DatabaseConnectionChangedEventArgs(oldValue, newValue))
        End Sub
#End Region

        ''' <summary>
        ''' The project itself implements the calibration service; this property exposes it under
        ''' the interface so callers can reach the explicitly implemented members.
        ''' </summary>
        Public ReadOnly Property Calibrations As ICalibrationService
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Picks the calibration for a printer, paper tray and paper size from the form's own set
        ''' plus the program defaults. Entries for another printer or tray pass the first filter
        ''' only when confirmed. The second filter keeps sizes within 5 % on both sides: for a
        ''' wanted width of 210 a stored 200 gives |1 - 210/200| = 0.05 and passes, while 199 gives
        ''' about 0.055 and is dropped.
        ''' </summary>
        Private Function ICalibrationService_GetCalibrationForPrinter(printerName As String, paperSourceName As String, printerPaperSize As USize) As CalibrationMatrix Implements ICalibrationService.GetCalibrationForPrinter
            Dim filteredList As New List(Of CalibrationMatrix)(Me.calibrationSet.Concat(Context.Config.GetDefaultCalibrations).Where(Function(v) Not ((v.PrinterName <> printerName Or v.PaperSourceName <> paperSourceName) And Not v.IsConfirmed)))
            ' Sorted with CalibrationMatrixOrder: matching printer and tray first, then confirmed
            ' before unconfirmed, then the smallest distance in paper size.
            Dim ordered = filteredList.Where(Function(v) Math.Abs(1 - printerPaperSize.Width / v.PrinterPaperSize.Width) <= 0.05F And Math.Abs(1 - printerPaperSize.Height / v.PrinterPaperSize.Height) <= 0.05F).
                OrderBy(Function(v) v, New CalibrationMatrixOrder(printerName, paperSourceName, printerPaperSize))

            ' When nothing qualifies, an identity matrix for the requested printer, tray and size
            ' becomes the result.
            Dim result As CalibrationMatrix = ordered.DefaultIfEmpty(CalibrationMatrix.CreateIdentity(printerName, paperSourceName, printerPaperSize)).FirstOrDefault

            ' A result for exactly this printer, tray and size, such as the identity fallback, is
            ' returned unchanged. Any other match is copied onto the requested key and marked
            ' unconfirmed.
            If result.PrinterName = printerName And result.PaperSourceName = paperSourceName And result.PrinterPaperSize = printerPaperSize Then
                Return result
            Else
                Return result.CopyFor(printerName, paperSourceName, printerPaperSize).AsUnconfirmed
            End If
        End Function

        ''' <summary>
        ''' Replaces any calibration with the same key, then adds an undo version holding the
        ''' calibration set.
        ''' </summary>
        Private Sub ICalibrationService_SetCalibration(value As CalibrationMatrix) Implements ICalibrationService.SetCalibration
            SetCalibrationInternal(value)
            Me.undoItemCalibration.AddUndoItem(Me.calibrationSet)
        End Sub

        Public Function ContainsCalibration(calibration As CalibrationMatrix) As Boolean
            Return calibrationSet.Contains(calibration)
        End Function

        ''' <summary>
        ''' Stores a calibration and, where possible, writes it to disk without leaving an undo
        ''' step. Returns True only when that silent save succeeded.
        ''' </summary>
        Public Function SetCalibrationHiddenAndTrySaveSilently(value As CalibrationMatrix) As Boolean
            ' A silent save needs the calibration item to have no unsaved changes (it sits on its
            ' marked version) and the form to have a file path.
            Dim directSave As Boolean = Me.undoItemCalibration.IsMarkedVersion AndAlso Me.SavePath IsNot Nothing
            If directSave Then
                'Filter for fmp - Format
                Dim fI = New IO.FileInfo(Me.SavePath)
                Dim extension = fI.Extension
                ' Files with the fmp extension, or with no extension at all, are not written
                ' directly and fall back to an ordinary undoable change. Example: form.FMP gives
                ' .FMP, Substring(1).ToLower is fmp, so directSave becomes False.
                directSave = extension.Length > 0 AndAlso Not extension.Substring(1).ToLower = "fmp"
            End If
            If directSave Then
                SetCalibrationInternal(value)
                'Try save to disk?
                Try
                    ' Only the calibration part of the kept file data is refreshed, so other
                    ' unsaved edits to the form are not written by this save.
                    SaveInternal(Me.SavePath, Function(data) UpdateCalibrationConfiguration(data))
                    ' The new set replaces the last undo entry instead of adding one, and marking
                    ' the version means the calibration does not leave the document flagged as
                    ' modified.
                    Me.undoItemCalibration.ChangeLastUndoItem(Me.calibrationSet)
                    Me.undoItemCalibration.SetMarkedVersion()
                    Return True
                Catch ex As Exception
                    ' If writing fails, the change stays in memory and is recorded as an ordinary
                    ' undo step, so the next normal save writes it.
                    Me.undoItemCalibration.AddUndoItem(Me.calibrationSet)
                    Return False
                End Try
            Else
                ' Goes through the interface so that the change is recorded for undo.
                Calibrations.SetCalibration(value)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Keeps at most one matrix per printer, tray and size by removing the entry with the same
        ''' key before adding. When no entry matches, FirstOrDefault gives Nothing and Remove just
        ''' returns False.
        ''' </summary>
        Private Sub SetCalibrationInternal(value As CalibrationMatrix)
            'if exists - remove
            Dim removeTarget = calibrationSet.FirstOrDefault(Function(v) v.PrinterName = value.PrinterName And v.PaperSourceName = value.PaperSourceName And v.PrinterPaperSize = value.PrinterPaperSize)
            calibrationSet.Remove(removeTarget)

            'add to list
            calibrationSet.Add(value)
        End Sub

        ''' <summary>
        ''' Not ReadOnly because undo replay assigns an earlier set through undoItemCalibration.
        ''' </summary>
        Private calibrationSet As New HashSet(Of CalibrationMatrix)

        ''' Kann nicht Nothing sein
        Public Property Attributes As AttributeMgr
            Get
                Return _Attributes
            End Get
            Set(ByVal value As AttributeMgr)
                ' Starts as an EmptyAttributeMgr and can be replaced by the constructors; Nothing
                ' is rejected, so the forwarding methods that follow always have a manager to
                ' call.
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                _Attributes = value
            End Set
        End Property
        Private _Attributes As AttributeMgr = New EmptyAttributeMgr
        Public Function GetAttribute(key As String) As Object
            Return Attributes.GetAttribute(key)
        End Function

        Public Sub SetAttribute(key As String, value As Object)
            Attributes.SetAttribute(key, value)
        End Sub

        Public Function GetAttributeKeys() As IEnumerable(Of String)
            Return Attributes.GetAttributeKeys
        End Function

        Public Function HasAttribute(key As String) As Boolean
            Return Attributes.HasAttribute(key)
        End Function


        ''' <summary>
        ''' 88 is 64 + 16 + 8 in FormularProjectFlags, so new forms start with
        ''' UseFormularSpecificCalibrationOnly, NonSensePrintWithCompatible and
        ''' PrintWithoutCompatible set.
        ''' </summary>
        Private _Flags As Int64 = 88

        ''' <summary>
        ''' Bitmaske zur Abbildung von Einstellungen. Der Wert muss direkt mit <see cref="Attributes"/> synchronisiert werden
        ''' </summary>
        Public Property Flags As Long
            Get
                Return _Flags
            End Get
            Set(value As Long)
                ' Changes made through the Flags(flag) helper, PrintPagesInStageConfiguration and
                ' PageAlign also end up here, and each becomes an undo version of the whole mask.
                If value <> Me.Flags Then
                    _Flags = value

                    CheckForChanges(undoItemFlags, value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Bit values for Flags. The values up to 128 lie in the low byte saved as Flags1; 256 and
        ''' any higher bit are saved in Flags2.
        ''' </summary>
        Public Enum FormularProjectFlags As Long
            ''' <summary>
            ''' Seite bei druck teilen
            ''' </summary>
            PrintPagesIndividually = 1
            ''' <summary>
            ''' Schablone neben Ausdruck ausdrucken
            ''' </summary>
            PrintWithSchablone = 2
            ''' <summary>
            ''' <para>True => Ab hartem Rand drucken</para>
            ''' <para>False => Ab Schablonen-Rand drucken</para>
            ''' </summary>
            PrintFromHardMargin = 4
            PrintWithoutCompatible = 8
            NonSensePrintWithCompatible = 16
            ''' <summary>
            ''' <para>Gesetzt, wenn professionelle verfeinerte Testeditionswerkzeuge bzw. -Custom Variablen verwendet wurden</para>
            ''' </summary>
            UsedProfessionalTestEditionTools = 32
            ''' <summary>
            ''' Es wird eine optimierte, nur zu diesem Formular gehörende Kalibrierkurve kalibriert. Die allgemeine Kalibrierung wird nicht geändert, noch ist diese gespeichert.
            ''' </summary>
            UseFormularSpecificCalibrationOnly = 64
            ''' <summary>
            ''' True, falls die Seiten um 180° gedreht mit ausgegeben wird
            ''' </summary>
            PrintFlippedPage = 128
            ''' <summary>
            ''' Gibt an, ob beim Teilen der Seiten jeweils zwei Seiten pro Bestätigung gedruckt werden.
            ''' </summary>
            PrintPagesIndividuallyEveryTwoPagesOnly = 256
        End Enum

        'Hilfsfunktionen
        Public Property Flags(flag As FormularProjectFlags) As Boolean
            Get
                ' Reads or changes a single bit through the main Flags property. Example: Flags 88
                ' with PrintFlippedPage (128) set becomes 216, and clearing 8 from 216 gives 208.
                ' Passing a combined mask tests whether any of its bits is set.
                Return (Me.Flags And flag) <> 0
            End Get
            Set(value As Boolean)
                If value Then
                    Flags = Flags Or flag
                Else
                    Flags = Flags And Not flag
                End If
            End Set
        End Property

        ''' <summary>
        ''' Derived from two flags, not stored: with PrintPagesIndividually off it is NeverConfirm;
        ''' with it on and PrintPagesIndividuallyEveryTwoPagesOnly off it is ConfirmEveryPage; with
        ''' both on it is ConfirmEveryTwoPages.
        ''' </summary>
        Public Property PrintPagesInStageConfiguration As PrintPagesInStageMode
            Get
                If Not Me.Flags(FormularProjectFlags.PrintPagesIndividually) Then Return PrintPagesInStageMode.NeverConfirm
                If Not Me.Flags(FormularProjectFlags.PrintPagesIndividuallyEveryTwoPagesOnly) Then Return PrintPagesInStageMode.ConfirmEveryPage
                Return PrintPagesInStageMode.ConfirmEveryTwoPages
            End Get
            Set(value As PrintPagesInStageMode)
                ' Any value whose number is not zero turns individual page printing on, and only
                ' ConfirmEveryTwoPages turns on the second flag. Each of the two assignments
                ' passes through the Flags setter on its own.
                Me.Flags(FormularProjectFlags.PrintPagesIndividually) = value <> 0
                Me.Flags(FormularProjectFlags.PrintPagesIndividuallyEveryTwoPagesOnly) = (value = PrintPagesInStageMode.ConfirmEveryTwoPages)
            End Set
        End Property

        ''' <summary>
        ''' Alignment is not stored; it follows from the page format and PrintFlippedPage. A
        ''' vertical format prints as portrait unless flipped, and a horizontal one prints as
        ''' landscape unless flipped.
        ''' </summary>
        Public Property PageAlign As PageAlign
            Get
                Dim format = Me.Format
                Dim printFlippedPage As Boolean = Me.Flags(FormularProjectFlags.PrintFlippedPage)
                If (printFlippedPage And format.IsHorizontal) Or ((Not printFlippedPage) And format.IsVertical) Then
                    Return DataModel.PageAlign.Portait
                Else
                    Return DataModel.PageAlign.Landscape
                End If
            End Get
            Set(value As PageAlign)
                ' Only the flip flag changes, never the format. Example: a vertical format with
                ' Landscape requested sets the flag, after which the getter finds it flipped and
                ' not horizontal and returns Landscape.
                If value = Me.PageAlign Then Return

                Dim format = Me.Format
                Dim printFlippedPage As Boolean = (format.IsVertical And value = DataModel.PageAlign.Landscape) Or
                                                  (format.IsHorizontal And value = DataModel.PageAlign.Portait)
                Me.Flags(FormularProjectFlags.PrintFlippedPage) = printFlippedPage
            End Set
        End Property

        ''' <summary>
        ''' Each assigned font, like the default Arial 16 in world units, is passed through
        ''' ValidateFontToCompatible first, so the stored font is the validated result and not
        ''' necessarily the object assigned.
        ''' </summary>
        Public Property LastSettedFont As Font
            Get
                Return _LastSettedFont
            End Get
            Set(value As Font)
                'Validate font:
                _LastSettedFont = SelectableControlBase.ValidateFontToCompatible(value)
            End Set
        End Property
        Private _LastSettedFont As Font = SelectableControlBase.ValidateFontToCompatible(New Font("Arial", 16, GraphicsUnit.World))

        ''' <summary>
        ''' Taken from the program configuration when the project is created; the save methods here
        ''' do not write it.
        ''' </summary>
        Public Property LastSettedColor As Color = Context.Config.DefaultFontColor

        ''' <summary>
        ''' Like LastSettedColor, this is kept in memory only and is not part of the file written
        ''' here.
        ''' </summary>
        Public Property PrintCopyCount As Integer = 1

        ''' <summary>
        ''' A format change is one undo step covering the format and any background rotation. It
        ''' also resizes every page canvas to the new format.
        ''' </summary>
        Public Property Format As USize
            Get
                Return _Format
            End Get
            Set(value As USize)
                If value <> Me.Format Then
                    _Format = value

                    OpenUndoContainer()
                    Me.CheckForChanges(undoItemFormat, value)

                    'BackgroundImage rotieren, wenn Format sich ändert (Format kann im Querformat oder im Hochformat eingegeben werden)
                    'Hier wird die Seitenbreite auf das Format der Hintergrundbilder angepasst
                    For Each page In Me.Pages
                        ' Background images are left alone while an undo item is being replayed.
                        ' Otherwise a clone is rotated and assigned, so the page receives a new
                        ' image object rather than a changed original.
                        If Not undoHelper.URItemChanging AndAlso page.BackgroundImage IsNot Nothing Then
                            Dim newBackgroundImage As Image = CType(page.BackgroundImage.Clone, Image)
                            ' Querformat already reflects the new format here. A portrait format
                            ' with a wider image turns it by 90°, and a landscape format with a
                            ' taller image turns it by 270°; images that already match, and square
                            ' ones, stay as they are.
                            If Not Me.Querformat AndAlso newBackgroundImage.Width > newBackgroundImage.Height Then
                                newBackgroundImage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                            ElseIf Me.Querformat AndAlso newBackgroundImage.Width < newBackgroundImage.Height Then
                                newBackgroundImage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                            End If
                            page.BackgroundImage = newBackgroundImage
                        End If
                        ' Applied to every page, also during replay, so the canvases always match
                        ' the format.
                        page.CanvasSize = CType(value, Size)
                    Next

                    OnFormatChanged()
                    CloseUndoContainer()
                End If
            End Set
        End Property
        Private _Format As USize

        ''' <summary>
        ''' Landscape means Format.IsHorizontal. Setting it swaps to the horizontal or vertical form
        ''' of the same size through the Format setter, so rotation and undo apply as well.
        ''' </summary>
        Public Property Querformat As Boolean
            Get
                Return Me.Format.IsHorizontal
            End Get
            Set(value As Boolean)
                Me.Format = If(value, Me.Format.HorizontalLandscape, Me.Format.VerticalLandscape)
            End Set
        End Property

        ''' <summary>
        ''' Print offset together with its on/off switch, both read-only after construction and
        ''' compared by value, which lets the TranslateForm setter skip assignments of an equal
        ''' offset.
        ''' </summary>
        <Serializable>
        Public Class TranslateFormClass

            ''' Enthält True falls der Ausdruck verschoben wird, ansonsten False. Standard ist auf False gesetzt
            Public ReadOnly Property EnableTranslate As Boolean

            ''' Enthält die Werte, um die der Ausdruck verschoben wird.
            Public ReadOnly Property TranslateForm As UPointF

            ''' <summary>
            ''' Each offset coordinate must lie within ±70000. A value outside that range, or NaN or
            ''' infinity, makes the constructor fall back to an empty offset.
            ''' </summary>
            Public Const MaxValue As Integer = 70000
            Public Const MinValue As Integer = -MaxValue

            Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "Matrix")

            ''' Gibt die Werte an, um die der Ausdruck verschoben wird.
            ''' <param name="enableTranlate">TRUE, falls die Verschiebung aktiv ist</param>
            ''' <param name="translateForm">Gibt die Verschiebung getrennt nach X-Wert und Y-Wert an.</param>
            Public Sub New(enableTranlate As Boolean, translateForm As UPointF)
                ' Invalid input never leaves as an exception. The ArgumentException gets both
                ' coordinates added, formatted in German culture, is logged to the Matrix logger,
                ' and the offset becomes UPointF.Empty while the switch keeps its given value.
                ' Example: X = 80000 exceeds MaxValue, so the stored offset is Empty.
                _EnableTranslate = enableTranlate
                Try
                    If Single.IsInfinity(translateForm.X) OrElse Single.IsNaN(translateForm.X) OrElse Single.IsInfinity(translateForm.Y) OrElse Single.IsNaN(translateForm.Y) Then _
                    Throw New ArgumentException("Ungültige Werte in PointF", "TranslateForm")
                    If translateForm.X > MaxValue Or translateForm.X < MinValue Then _
                    Throw New ArgumentException("Ungültige Werte in PointF (X)", "TranslateForm")
                    If translateForm.Y > MaxValue Or translateForm.Y < MinValue Then _
                    Throw New ArgumentException("Ungültige Werte in PointF (X)", "TranslateForm")

                Catch ex As ArgumentException
                    Dim provider = System.Globalization.CultureInfo.GetCultureInfo("de-DE")
                    ex.Data.Add("TranslateForm X", translateForm.X.ToString(provider))
                    ex.Data.Add("TranslateForm Y", translateForm.Y.ToString(provider))
                    logger.Error("Ungültige TranslateForm. Wird auf Empty zurückgesetzt", ex)
                    translateForm = UPointF.Empty
                End Try
                _TranslateForm = translateForm
            End Sub

            ''' <summary>
            ''' Equal when it is the same object, or when both the switch and the offset match.
            ''' </summary>
            Public Overrides Function Equals(obj As Object) As Boolean
                Dim other = TryCast(obj, TranslateFormClass)
                Return MyBase.Equals(obj) OrElse (Not other Is Nothing AndAlso other.EnableTranslate = EnableTranslate AndAlso other.TranslateForm = TranslateForm)
            End Function

        End Class

        ''' <summary>
        ''' Used as the start value and whenever Nothing is assigned to TranslateForm; because its
        ''' properties are read-only, one shared instance serves every project.
        ''' </summary>
        Public Shared ReadOnly DefaultTranslateform As New TranslateFormClass(False, UPointF.Empty)

        Private _TranslateForm As TranslateFormClass = DefaultTranslateform
        Public Property TranslateForm As TranslateFormClass
            Get
                Return _TranslateForm
            End Get
            Set(value As TranslateFormClass)
                ' Nothing maps to the default, and Equals turns an equal offset into a no-op, so
                ' reloading an unchanged value records nothing.
                If value Is Nothing Then value = DefaultTranslateform
                If Not value.Equals(Me.TranslateForm) Then
                    _TranslateForm = value

                    CheckForChanges(undoItemTranslateForm, value)
                End If
            End Set
        End Property

        Public Event FormatChanged As EventHandler(Of EventArgs)

        Protected Sub OnFormatChanged()
            RaiseEvent FormatChanged(Me, New EventArgs)
        End Sub


#Region "LadeEvents"

        ''' <summary>
        ''' Count of new forms kept in the NewFormularFileCount element of the temporary file. Read
        ''' errors give 0 and write errors are swallowed, so naming never stops construction.
        ''' </summary>
        Private Shared Property NewFormularFileCount As Integer
            Get
                Try
                    Return CInt(Context.TmpFile.TmpFileContent.Element("NewFormularFileCount").Value)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
            Set(value As Integer)
                Try
                    Dim xml = Context.TmpFile.TmpFileContent
                    xml.Element("NewFormularFileCount").Value = CStr(value)
                    Context.TmpFile.TmpFileContent = xml
                Catch ex As Exception
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Filled by LoadFromFile(data) with license, unknown-element, font and data source
        ''' warnings; callers read it after loading instead of receiving exceptions for these cases.
        ''' </summary>
        Private ReadOnly loadWarnings As New List(Of Warning)
        Public Function GetLoadWarnings() As IEnumerable(Of Warning)
            Return loadWarnings
        End Function
#End Region

#Region "Import/Export"

        ''' <summary>
        ''' Skeleton used for a new project and when saving over legacy-culture data; it carries the
        ''' format name, format version 1.5 and the program name with a three-part version.
        ''' </summary>
        Private Shared Function CreateEmptyFile() As AppWorkspace.SerXMLFileFormat
            Return New AppWorkspace.SerXMLFileFormat("FormPrinter-File", "1.5", String.Concat(Context.AppName, "(", Context.AppVersion.ToString(3), ")"))
        End Function

        ''' <summary>
        ''' The last loaded or saved node tree. SaveInternal starts every save from a copy of it, so
        ''' nodes this class does not write survive a round trip.
        ''' </summary>
        Private fileData As AppWorkspace.SerXMLFileFormat = CreateEmptyFile()

        ''' <summary>
        ''' Turns every file-level failure into a FormularLoadException with a reason code, so a
        ''' caller can tell bad paths, access problems, missing files, wrong formats and version
        ''' conflicts apart. Catch order matters: DirectoryNotFoundException and
        ''' FileNotFoundException derive from IOException and must be caught before the general
        ''' IOException clause.
        ''' </summary>
        Private Sub LoadFromFile(path As String)
            Dim data As AppWorkspace.SerXMLFileFormat
            Try
                data = LoadFileData(path, True)
            Catch ex As ArgumentException
                Throw New FormularLoadException(LoadExceptionReason.InvalidPath, "Ungültiger Pfad.", ex)
            Catch ex As NotSupportedException
                Throw New FormularLoadException(LoadExceptionReason.InvalidPath, "Ungültiger Pfad.", ex)
            Catch ex As IO.DirectoryNotFoundException
                Throw New FormularLoadException(LoadExceptionReason.InvalidPath, "Ungültiger Pfad.", ex)
            Catch ex As Security.SecurityException
                Throw New FormularLoadException(LoadExceptionReason.UnauthorizedAccess, "Zugriff verweigert.", ex)
            Catch ex As IO.FileNotFoundException
                Throw New FormularLoadException(LoadExceptionReason.FileNotFound, "Datei nicht gefunden", ex)
            Catch ex As IO.InvalidDataException
                Throw New FormularLoadException(LoadExceptionReason.InvalidFileFormat, "Keine FMP oder FMPX Datei.", ex)
            Catch ex As UnauthorizedAccessException
                Throw New FormularLoadException(LoadExceptionReason.UnauthorizedAccess, ex.Message, ex)
            Catch ex As FmpKonverter.LoadFmpException
                ' Position 4 of the converter's error is reported as a version conflict and
                ' carries ex.Info as extra data; any other position counts as invalid content.
                If ex.Position = 4 Then
                    Throw New FormularLoadException(LoadExceptionReason.IncompatibleProgramVersion, ex.Message, ex, {ex.Info})
                Else
                    Throw New FormularLoadException(LoadExceptionReason.InvalidData, "Ungültige Inhalte in der Datei", ex)
                End If
            Catch ex As FmpKonverter.SaveFmpxException
                fmpxLogger.Error("Datei konnte nicht konvertiert werden", ex)
                Throw New FormularLoadException(LoadExceptionReason.UnknownError, "Datei konnte nicht konvertiert werden", ex)
            Catch ex As IO.IOException
                Throw New FormularLoadException(LoadExceptionReason.IOError, $"Auf die Datei konnte nicht zugegriffen werden. Pfad: {path}", ex)
            Catch ex As Exception
                ' Unexpected errors are logged with the path attached before being wrapped.
                ex.Data.Add("Path", path)
                fmpLogger.Error("Unbekannter Fehler beim Laden einer FMP", ex)
                Throw New FormularLoadException(LoadExceptionReason.UnknownError, "Unbekannter Fehler", ex)
            End Try
            ' Set before the data is read, because LoadDataConnect takes the data source directory
            ' from SavePath.
            Me.SavePath = path

            Context.LoadDialog.ProcessStatus = "Formular laden... (40%)"
            LoadFromFile(data)
            ' Monitoring starts only after a successful load, so a failed load leaves the watcher
            ' off.
            _fileWatcher.FilePath = path
            _fileWatcher.EnableMonitoring = True
        End Sub

        ''' <summary>
        ''' Opens the file for reading, retrying for up to 800 ms, and picks the reader by the
        ''' lower-cased extension without its dot. fmp is converted to nodes, fmpz and files with no
        ''' extension are read as fmpz, fmpx as fmpx, and anything else raises InvalidDataException,
        ''' which LoadFromFile maps to InvalidFileFormat. updateLoadInfo is False for the first-page
        ''' loader so the load dialog text stays untouched.
        ''' </summary>
        Private Shared Function LoadFileData(path As String, updateLoadInfo As Boolean) As AppWorkspace.SerXMLFileFormat
            Dim data As AppWorkspace.SerXMLFileFormat
            Dim fi = New IO.FileInfo(path)
            Dim extension = fi.Extension.ToLower.TrimStart("."c)
            Using fileStream = IoUtils.OpenFileStreamWithMultipleAttempts(path, IO.FileMode.Open, IO.FileAccess.Read, TimeSpan.FromMilliseconds(800))

                If updateLoadInfo Then Context.LoadDialog.ProcessStatus = "Formular laden... (20%)"
                Select Case extension
                    Case "fmp"
                        If updateLoadInfo Then Context.LoadDialog.ProcessStatus = "Formular laden... (30%) - Konvertierung"
                        Dim nodeList = New List(Of AppWorkspace.DataNode)(FmpKonverter.Convert_FMP_to_FMPX(fileStream))
                        data = New AppWorkspace.SerXMLFileFormat(nodeList)
                    Case "fmpz", ""
                        data = IoUtils.ReadFmpz(fileStream)
                    Case "fmpx"
                        data = IoUtils.ReadFmpx(fileStream)
                    Case Else
                        Throw New IO.InvalidDataException
                End Select
            End Using

            ' The fallback font loader replaces fonts that cannot be loaded and keeps the replaced
            ' families; LoadFromFile turns that list into a warning.
            data.FontLoader = New FallbackReplaceFontLoader
            Return data
        End Function

        ''' <summary>
        ''' Fills the project from a node tree and must run on an STA thread. Pages are marked as
        ''' loading, the undo helper is put in load mode and recording is off for the whole run;
        ''' Finally restores all three even after an error.
        ''' </summary>
        Private Sub LoadFromFile(data As AppWorkspace.SerXMLFileFormat)
            If Threading.Thread.CurrentThread.GetApartmentState <> Threading.ApartmentState.STA Then Throw New FormularLoadException(LoadExceptionReason.UnknownError, "Der Thread muss ein STA-Thread sein.")
            Try
                Pages.LoadingInitData = True
                undoHelper.Mode = URHelperMode.LoadMode
                UndoRedoManager.EnableUndoRedo = False

                Dim notLoadedFromLicenseFeatures As New HashSet(Of Feature)
                Dim unloadedElements As New HashSet(Of String)
                Dim fileMaxVersion As Version

                Dim loadedPages As New List(Of AppWorkspace.AppWorkspace.AppWorkspacePage)

                'OLD Format
                Conversion.ConvertFormularXML_10_To_15(data)

                'Daten sichern
                fileData = data

                ' The tree has already been converted from the 1.0 layout and kept as fileData. A
                ' missing MaxFileVersion counts as 0.0, which is older than 5.0.0 in
                ' MigrateDataAfterLoad.
                If data.ContainsElement("MaxFileVersion") Then fileMaxVersion = New Version(data.GetString("MaxFileVersion")) Else fileMaxVersion = New Version(0, 0)
                Dim generalInformationsNode As AppWorkspace.SerXMLFileFormat = fileData.GetSingleElement("GeneralInformations")

                'KompatibelAb > AktuelleVersion? => Error melden
                If generalInformationsNode.ContainsElement("KompatibelAb") Then
                    Dim versionKompatibelAb = New Version(generalInformationsNode.GetString("KompatibelAb"))
                    ' A file that requires a newer program is refused before anything else is
                    ' read; for example a file requiring 4.5.0 fails in any older program, with
                    ' 4.5.0 attached to the exception.
                    If versionKompatibelAb > Context.AppVersion Then Throw New FormularLoadException(LoadExceptionReason.IncompatibleProgramVersion, $"Das Formular benötigt mindestens Version {versionKompatibelAb.ToString(3)} des FormPrinters", {versionKompatibelAb.ToString(3)})
                End If

                'General Informations
                Me.LastSettedFont = generalInformationsNode.GetFont("LastSettedFont")
                ' Assigned through the setters; with recording off they fill the project without
                ' creating undo entries.
                Me.Format = New USize(generalInformationsNode.GetSize("Format"))
                If generalInformationsNode.ContainsElement("TranslateForm") Then
                    Me.TranslateForm = New TranslateFormClass(generalInformationsNode.GetBoolean("EnableTranlateForm"), New UPointF(generalInformationsNode.GetPointF("TranslateForm")))
                End If

                'Calibration samples
                Dim calibrationsNode As AppWorkspace.SerXMLFileFormat = generalInformationsNode.GetSingleElement("Calibrations")
                For Each calibrationNode In calibrationsNode.Elements("Calibration")
                    Dim calibration As CalibrationMatrix = CalibrationMatrix.LoadFromXml(calibrationNode)
                    ' Only matrices with realistic values that can be used for a transformation
                    ' are kept; the others are logged and dropped without a warning.
                    If calibration.HasRealisticValues And calibration.IsValidForTransformation Then
                        Me.calibrationSet.Add(calibration)
                    Else
                        matrixLogger.Error("Ungültige CalibrationMatrix: " + calibration.ToString)
                    End If
                Next

                Dim atts As AppWorkspace.SerXMLFileFormat = generalInformationsNode.GetSingleElement("Attribute")
                ' Flags are rebuilt from the low byte Flags1, OR-ed with Flags2 when present, so
                ' files without Flags2 keep only bits up to 128. Example: Flags1 88 and Flags2 256
                ' give 344.
                Me.Flags = atts.GetByte("Flags1")
                If atts.ContainsElement("Flags2") Then
                    Me.Flags = Me.Flags Or atts.GetLong("Flags2")
                End If

                ' A form marked as made with professional test tools cannot be opened without that
                ' license feature; loading fails instead of skipping parts.
                If Me.Flags(FormularProjectFlags.UsedProfessionalTestEditionTools) AndAlso Not licenseManager.HasPermission(Features.CreatedWithProfessionalFeature) Then _
                Throw FormularLoadException.CreateMissingFeatureLoadException(Features.CreatedWithProfessionalFeature)

                Me.Attributes.LoadFromXml(atts)


                Context.LoadDialog.ProcessStatus = "Formular laden... (50%)"


                'Seiten laden
                Dim pagesNode As AppWorkspace.SerXMLFileFormat = fileData.GetSingleElement("Pages")
                For Each pageNode In pagesNode.Elements("Page")
                    ' Without the MultiPages feature only the first page is loaded, and each
                    ' skipped page records that feature for the license warning.
                    If LoadFileAllowFeature(Features.MultiPages) OrElse loadedPages.Count = 0 Then
                        Dim page As New AppWorkspace.AppWorkspace.AppWorkspacePage
                        page.LoadFromXML(pageNode,
                                         Function(objectNode)
                                             ' Factory for page objects: only types registered as
                                             ' allowed are created, loaded from their node and
                                             ' stamped with the node's element version. Any other
                                             ' type name is collected and the object is skipped by
                                             ' returning Nothing.
                                             Dim controlType As Type = Context.SelControlTypeMapping.GetTypeByNameOrNull(objectNode.GetString("Type"))
                                             If Context.SelControlTypeMapping.AllowedSelControlTypes.Contains(controlType) Then
                                                 Dim newControl As AppWorkspace.AppWorkspace.ILoadSaveableItem = CType(Activator.CreateInstance(controlType), AppWorkspace.AppWorkspace.ILoadSaveableItem)
                                                 newControl.LoadFromXml(objectNode)
                                                 objectNode.SetElementVersion(newControl)
                                                 Return newControl
                                             Else
                                                 unloadedElements.Add(objectNode.GetString("Type"))
                                                 Return Nothing
                                             End If
                                         End Function)
                        pageNode.SetElementVersion(page)
                        loadedPages.Add(page)
                    Else
                        notLoadedFromLicenseFeatures.Add(Features.MultiPages)
                    End If
                Next

                Context.LoadDialog.ProcessStatus = "Formular laden... (80%)"
                ' All pages are added in one call once every page has been loaded.
                Pages.AddRange(loadedPages.ToArray)

                'DataConnect /DatabaseConnection
                If generalInformationsNode.ContainsElement("DataConnect") Then
                    ' A file holds either a DataConnect or a database connection, and DataConnect
                    ' is checked first.
                    If LoadFileAllowFeature(Features.DataConnect) Then
                        Context.LoadDialog.ProcessStatus = "DataConnect-Verbindung laden..."
                        Dim dataConnectEleNode As AppWorkspace.SerXMLFileFormat = generalInformationsNode.GetSingleElement("DataConnect")
                        ' Problems loading the data source arrive as warnings, so the form still
                        ' opens without it.
                        Dim dcLoadWarnings = LoadDataConnect(dataConnectEleNode)
                        loadWarnings.AddRange(dcLoadWarnings)

                        If Me.DataConnect IsNot Nothing Then
                            'DataConnect settings, which are not configured in the DataConnect already
                            Try
                                ' The print stage settings and the per-record merge marks are read
                                ' only when the data source itself loaded; any failure here is
                                ' swallowed and the values read so far, or the defaults, remain.
                                Me.SerialPrintPrintPagesInStageConfiguration = CType(dataConnectEleNode.GetInteger("SerialPrintPrintPagesInStageConfiguration"), PrintPagesInStageMode)
                                Me.SerialPrintPrintRecordsInStageConfiguration = CType(dataConnectEleNode.GetInteger("SerialPrintPrintRecordsInStageConfiguration"), PrintRecordsInStageMode)

                                Dim stage1Enumerator As IEnumerator(Of DataConnectManager.Datensatz) = Me.DataConnect.Datensätze.GetEnumerator
                                ' MergeSelItems holds one digit per record in record order, where
                                ' 1 marks a record for merge printing. Digits beyond the record
                                ' count are ignored, records without a digit keep their value, and
                                ' a non-digit character ends the loop through the catch.
                                For Each [cChar] As Char In dataConnectEleNode.GetString("MergeSelItems")
                                    If Not stage1Enumerator.MoveNext Then Exit For
                                    stage1Enumerator.Current.PrintByMergePrint = Convert.ToBoolean(CInt([cChar].ToString))
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                    Else
                        notLoadedFromLicenseFeatures.Add(Features.DataConnect)
                    End If

                ElseIf generalInformationsNode.ContainsElement("DatabaseConnection") Then
                    If LoadFileAllowFeature(Features.DatabaseConnection) Then
                        Context.LoadDialog.ProcessStatus = "Datenbank-Verbindung laden..."
                        Dim databaseConnectionEleNode As AppWorkspace.SerXMLFileFormat = generalInformationsNode.GetSingleElement("DatabaseConnection")
                        Me.DatabaseProperties = DatabaseProperties.LoadFromXml(databaseConnectionEleNode)
                        ' When the named connection string is unknown, an empty one is added and a
                        ' warning is reported.
                        If Me.DatabaseProperties.AddEmptyConnectionStringIfNotExists Then
                            loadWarnings.Add(New Warning(WarningReason.UnknownDatabaseConnectionName))
                        End If
                    Else
                        notLoadedFromLicenseFeatures.Add(Features.DatabaseConnection)
                    End If
                End If

                ' Unknown type names of the two license-bound controls are reclassified as missing
                ' features. If any feature was missing only the license warning is added; the
                ' unknown-elements warning appears only when nothing was skipped for license
                ' reasons.
                If unloadedElements.Count > 0 OrElse notLoadedFromLicenseFeatures.Any Then
                    If unloadedElements.Remove(GetType(SelDateTimePicker).Name) Then notLoadedFromLicenseFeatures.Add(Features.SelDateTimePicker)
                    If unloadedElements.Remove(GetType(SelPictureBox).Name) Then notLoadedFromLicenseFeatures.Add(Features.SelPictureBox)

                    If notLoadedFromLicenseFeatures.Any Then
                        loadWarnings.Add(New Warning(WarningReason.LicenseSkipElements, notLoadedFromLicenseFeatures.ToArray))
                    ElseIf unloadedElements.Count > 0 Then
                        loadWarnings.Add(New Warning(WarningReason.UnknownElements))
                    End If
                End If

                Dim fontLoader As FallbackReplaceFontLoader = TryCast(data.FontLoader, FallbackReplaceFontLoader)
                If fontLoader IsNot Nothing AndAlso fontLoader.ReplacedFontFamilies.Any Then
                    loadWarnings.Add(New Warning(WarningReason.ReplaceNotLoadableFonts, fontLoader.ReplacedFontFamilies.ToArray))
                End If

                ' Runs after everything else is loaded and still with recording off, so migrated
                ' values look like loaded ones.
                MigrateDataAfterLoad(fileMaxVersion)

            Catch ex As FormularLoadException
                ' A FormularLoadException passes through unchanged; any other exception is logged
                ' and replaced by an UnknownError load exception without an inner exception.
                Throw 'Reraise to outer error handler
            Catch ex As Exception
                fmpxLogger.Error("Unbekannter Fehler beim Laden der FMPX-Formular Datei", ex)
                Throw New FormularLoadException(LoadExceptionReason.UnknownError, "Unbekannter Fehler")
            Finally
                Pages.LoadingInitData = False
                undoHelper.Mode = URHelperMode.UsingUndo
                UndoRedoManager.EnableUndoRedo = True
            End Try
        End Sub

        ''' <summary>
        ''' Builds the data source manager from a shallow copy of the node, relative to the form's
        ''' directory. A start cell that cannot be parsed fails the whole load; every other error
        ''' becomes a CouldNotLoadDataConnect warning, with node and directory added to a
        ''' DataConnectException, and DataConnect stays Nothing.
        ''' </summary>
        Private Function LoadDataConnect(dataConnectNode As AppWorkspace.SerXMLFileFormat) As IEnumerable(Of Warning)
            'Copy Node to ensure, that it will not change after constructing the DC Manager
            Dim dataConnectNodeClone As AppWorkspace.SerXMLFileFormat = AppWorkspace.SerXMLFileFormat.CloneShallow(dataConnectNode)

            Dim directoryPath As String = New IO.FileInfo(Me.SavePath).Directory.FullName
            Try
                Me.DataConnect = DataConnectManager.FromXml(UndoRedoManager, dataConnectNodeClone, directoryPath)
            Catch ex As InvalidTableCellException
                dataConnectLogger.Error("DataConnect-Startzelle konnte nicht geparst werden", ex)
                Throw New FormularLoadException(LoadExceptionReason.InvalidData, "DataConnect-Startzelle konnte nicht korrekt geparst werden", ex)
            Catch ex As DataConnectException
                ex.Data("FormularProject.DataConnectXml") = dataConnectNodeClone
                ex.Data("FormularProject.dataFileDirectoryPath") = directoryPath
                Return New Warning() {New Warning(WarningReason.CouldNotLoadDataConnect, {ex})}
            Catch ex As Exception
                Return New Warning() {New Warning(WarningReason.CouldNotLoadDataConnect, {ex})}
            End Try
            Return New Warning() {}
        End Function
#End Region

#Region "Static Loader"
        ''' <summary>
        ''' Lädt die erste Seite eines FMPX / FMPZ / FMP Formulares ohne Benachrichtigungen im Hintergrund. Bei erfolgreichem Laden enthält das Ergebnis nur die erste Seite
        ''' </summary>
        ''' <param name="path">Pfad zum Formular. Kann eine FMP / FMPZ oder FMPX Datei sein.</param>
        ''' <exception cref="FormularLoadException">Wird bei einem Ladefehler geworfen. Dieser enthält detaillierte Informationen</exception>
        Public Shared Function LoadFirstPage(path As String) As AppWorkspace.AppWorkspace.AppWorkspacePage
            ' Works on its own freshly read tree and touches no project instance, so no license
            ' manager is needed; it applies no license or feature checks and sets no element
            ' versions.
            If path Is Nothing Then Throw New ArgumentNullException(NameOf(path))
            Dim data As AppWorkspace.SerXMLFileFormat = LoadFileData(path, False)

            Dim pagesNode As AppWorkspace.SerXMLFileFormat = data.GetSingleElement("Pages")
            ' Removes every page except the first by deleting index 1 repeatedly; with three pages
            ' the loop runs twice. Trimming before the 1.0 to 1.5 conversion means only one page
            ' is converted.
            For i = 1 To pagesNode.ElementCount("Page") - 1
                pagesNode.RemoveItem("Page", 1)
            Next
            Conversion.ConvertFormularXML_10_To_15(data)

            Dim pageNode As AppWorkspace.SerXMLFileFormat = pagesNode.GetSingleElement("Page")
            Dim page As New AppWorkspace.AppWorkspace.AppWorkspacePage()
            page.LoadFromXML(pageNode,
                             Function(objNode)
                                 ' Disallowed or unknown types are dropped without record, since
                                 ' no warning list exists here.
                                 If Context.SelControlTypeMapping.TypeIsAllowedByTypeName(objNode.GetString("Type")) Then
                                     Dim newControl As AppWorkspace.AppWorkspace.ILoadSaveableItem = Nothing

                                     newControl = CType(Activator.CreateInstance(Context.SelControlTypeMapping.GetTypeByNameOrNull(objNode.GetString("Type"))), AppWorkspace.AppWorkspace.ILoadSaveableItem)
                                     newControl.LoadFromXml(objNode)

                                     Return newControl
                                 Else
                                     Return Nothing
                                 End If
                             End Function)

            Return page

        End Function

#End Region

        Private Function LoadFileAllowFeature(feature As Feature) As Boolean
            Return Me.licenseManager.HasPermission(feature)
        End Function

        ''' <summary>
        ''' Files written before 5.0.0 with a horizontal format get PrintFlippedPage set, so
        ''' PageAlign reports portrait for them. Example: a horizontal form from 4.5.0 becomes
        ''' flipped and horizontal, which the PageAlign getter maps to Portait.
        ''' </summary>
        Private Sub MigrateDataAfterLoad(fileVersion As Version)
            If fileVersion < New Version(5, 0, 0) AndAlso Me.Format.IsHorizontal Then
                Me.Flags(FormularProjectFlags.PrintFlippedPage) = True
            End If
        End Sub

        ''' <summary>
        ''' Druckeinweisung des Seriendrucks bis Skriptversion 1.0 (Wert "MergeDruckeinweisung"); seit
        ''' 1.5 durch <see cref="PrintPagesInStageMode"/> und <see cref="PrintRecordsInStageMode"/>
        ''' ersetzt (Umrechnung in Conversion.ConvertFormularXML_10_To_15). Die Einstellungen merken
        ''' sich noch den zuletzt gewählten Wert.
        ''' </summary>
        Public Enum Druckeinweisungsmodie
            JedeSeiteUndJedenDatensatzBestätigen = 0
            JedenDatensatzBestätigen = 1
            NichtBestätigen = 2
            NichtBestätigenOhneNachfrage = 3
        End Enum

#Region "Save"

        ''' <summary>
        ''' Writes only the general section (format, offset, calibrations, required version, font,
        ''' flags, attributes) into a copy of the kept data; pages and data source nodes stay as
        ''' last loaded or saved, and the undo manager is not marked as saved.
        ''' </summary>
        Public Function SaveGeneralConfigOnly(path As String) As IEnumerable(Of Warning)
            Return SaveInternal(path, Function(data) UpdateGeneralConfiguration(data))
        End Function

        ''' <summary>
        ''' Full save of the general section, data source, database link and pages, followed by the
        ''' data source's own file where possible. The undo manager is marked only after
        ''' SaveInternal returns, so a failed write leaves the document modified.
        ''' </summary>
        Public Function Save(path As String) As IEnumerable(Of Warning)
            Dim warnings = SaveInternal(path, Function(data)
                                                  Dim saveWarnings As New List(Of Warning)
                                                  saveWarnings.AddRange(UpdateFileData(data, New IO.FileInfo(path).Directory.FullName))
                                                  SaveDataConnectIfPossible(saveWarnings)
                                                  Return saveWarnings
                                              End Function)
            Me.UndoRedoManager.SetMarkedVersion()
            Return warnings
        End Function

        ''' <summary>
        ''' Shared save routine for all strategies. The strategy edits one copy, a second copy is
        ''' converted back to the 1.0 layout for writing, and project state (fileData, SavePath,
        ''' watcher path, attribute commit) changes only after the write succeeded.
        ''' </summary>
        Private Function SaveInternal(path As String, saveStrategy As Func(Of AppWorkspace.SerXMLFileFormat, IEnumerable(Of Warning))) As IEnumerable(Of Warning)
            Dim warnings As New List(Of Warning)
            ' try to disable the underlying file access in order to prevent a second reload event
            ' caused by the xxx.ChangePath -> File.Move action
            _fileWatcher.EnableMonitoring = False

            ' Outside the demo license the professional test tools mark is cleared, so a saved
            ' file no longer requires that feature.
            If Not licenseManager.License.IsDemo Then Me.Flags(FormularProjectFlags.UsedProfessionalTestEditionTools) = False

            Try
                'Import Interface Update Elements to XML File
                Dim data As AppWorkspace.SerXMLFileFormat = AppWorkspace.SerXMLFileFormat.CloneShallow(fileData)
                ' Legacy-culture data is not reused; saving starts from an empty skeleton, so for
                ' such files any node not written by the strategy is dropped.
                If data.IsLegacyCulture Then
                    data = CreateEmptyFile()
                End If

                warnings.AddRange(saveStrategy.Invoke(data))

                'Write data+xml back to ser file
                Dim clonedData As AppWorkspace.SerXMLFileFormat = AppWorkspace.SerXMLFileFormat.CloneShallow(data)
                ' The kept data stays in the 1.5 layout; only the copy written to disk is
                ' converted.
                Conversion.ConvertFormularXML_15_To_10(clonedData)

                Dim targetFileFormat As Action(Of IReadOnlyCollection(Of AppWorkspace.DataNode), IO.Stream)
                ' Only .fmpz, in any letter case, uses the fmpz writer; every other extension,
                ' .fmp included, is written with the fmpx writer.
                If IO.Path.GetExtension(path).ToUpperInvariant = ".FMPZ" Then
                    targetFileFormat = AddressOf SecureSave.WriteFmpz
                Else
                    targetFileFormat = AddressOf SecureSave.WriteFmpx
                End If

                ' If this write throws, the assignments that follow are skipped, so fileData and
                ' SavePath keep their previous values and only the Finally block runs.
                SecureSave.WriteToFileWithBackup(clonedData.GetData, path, targetFileFormat)
                fileData = data
                SavePath = path
                _fileWatcher.FilePath = path
                Attributes.SaveCommitted()
            Finally
                ' Monitoring resumes only when a path is known, which is not the case after a
                ' failed first save of a new form.
                If _fileWatcher.HasFilePath Then  'enable the monitoring again
                    _fileWatcher.EnableMonitoring = True
                End If
            End Try
            Return warnings
        End Function

        ''' <summary>
        ''' Writes the data source back only when its XML part saved without a
        ''' CouldNotSaveDataConnect warning and the source is not read-only; a failure adds that
        ''' warning instead of stopping the save.
        ''' </summary>
        Private Sub SaveDataConnectIfPossible(saveWarnings As ICollection(Of Warning))
            Try
                If Not saveWarnings.Any(Function(v) v.Reason = WarningReason.CouldNotSaveDataConnect) AndAlso (DataConnect IsNot Nothing AndAlso Not DataConnect.IsReadOnly) Then DataConnect.SaveConnectionSource()
            Catch ex As Exception
                saveWarnings.Add(New Warning(WarningReason.CouldNotSaveDataConnect, {ex}))
            End Try
        End Sub

        Private Function UpdateFileData(data As AppWorkspace.SerXMLFileFormat, directorySavePath As String) As IEnumerable(Of Warning)
            Dim warnings As New List(Of Warning)

            '1. Save General Informations
            warnings.AddRange(UpdateGeneralConfiguration(data))

            Dim generalInformationsNode As AppWorkspace.SerXMLFileFormat = data.GetOrAddSingleElement("GeneralInformations")
            ' The version of the program that writes the file; LoadFromFile reads it back as
            ' MaxFileVersion for migrations.
            data.SetString("MaxFileVersion", Context.AppVersion.ToString)

            'DataConnect / DatabaseConnection
            If Me.HasDataConnect Then
                Dim dcConnectionEleNode As AppWorkspace.SerXMLFileFormat = generalInformationsNode.GetOrAddSingleElement("DataConnect")
                Try
                    DataConnect.SaveToXml(dcConnectionEleNode, directorySavePath)

                    Dim sBuilder As New Text.StringBuilder
                    For Each stage1 As DataConnectManager.Datensatz In DataConnect.Datensätze
                        ' One digit per record, read back by LoadFromFile into PrintByMergePrint.
                        ' Example: three records marked True, False, True give 101.
                        sBuilder.Append(Convert.ToInt32(stage1.PrintByMergePrint))
                    Next
                    dcConnectionEleNode.SetString("MergeSelItems", sBuilder.ToString())

                    dcConnectionEleNode.SetInteger("SerialPrintPrintPagesInStageConfiguration", Me.SerialPrintPrintPagesInStageConfiguration)
                    dcConnectionEleNode.SetInteger("SerialPrintPrintRecordsInStageConfiguration", Me.SerialPrintPrintRecordsInStageConfiguration)

                Catch ex As Exception
                    ex.Data("FormularProject.DataConnectXml") = dcConnectionEleNode
                    ex.Data("FormularProject.dataFileDirectoryPath") = directorySavePath

                    warnings.Add(New Warning(WarningReason.CouldNotSaveDataConnect, {ex}))

                    'Remove empty data connect node on failure
                    If Not dcConnectionEleNode.Attributes.Any Then
                        ' A node left without attributes by a failed write is removed, so no empty
                        ' DataConnect element is stored; a partly written node stays.
                        generalInformationsNode.RemoveItem("DataConnect")
                    End If
                End Try
            ElseIf licenseManager.HasPermission(Features.DataConnect) Then
                ' Without a data source the node is removed only when the license allows
                ' DataConnect; otherwise a node kept from the loaded file stays, so the connection
                ' survives editing under a smaller license.
                generalInformationsNode.RemoveItem("DataConnect")
            End If

            ' The database node is written when a connection exists and removed otherwise, with no
            ' license check, unlike the DataConnect branch.
            If DatabaseProperties.HasDatabaseConnection Then
                Dim dbConnectionEleNode As AppWorkspace.SerXMLFileFormat = generalInformationsNode.GetOrAddSingleElement("DatabaseConnection")
                DatabaseProperties.SaveToXml(dbConnectionEleNode)
            Else
                generalInformationsNode.RemoveItem("DatabaseConnection")
            End If

            '2. Save Pages
            'Ensure Version of Pages
            Dim pagesNode As AppWorkspace.SerXMLFileFormat = data.GetOrAddSingleElement("Pages")
            ' Pages and their objects are written between UpdateElementVersionStep1 and Step2, and
            ' each pair is closed in Finally so Step2 runs even if a page fails to save.
            pagesNode.UpdateElementVersionStep1("Page", Me.Pages)
            Try
                For pageNr As Integer = 0 To Me.Pages.Count - 1
                    Dim framePage As AppWorkspace.AppWorkspace.AppWorkspacePage = Me.Pages(pageNr)
                    ' Page nodes are reused by position: page i writes into the i-th Page node.
                    Dim pageEleNode As AppWorkspace.SerXMLFileFormat = pagesNode.GetOrAddElementAt("Page", pageNr)

                    Dim pageObjectsNode As AppWorkspace.SerXMLFileFormat = pageEleNode.GetOrAddSingleElement("Objects")
                    pageObjectsNode.UpdateElementVersionStep1("Object", framePage.Objects)
                    Try
                        framePage.SaveToXml(pageEleNode)
                    Finally
                        pageObjectsNode.UpdateElementVersionStep2("Object")
                    End Try
                Next
            Finally
                pagesNode.UpdateElementVersionStep2("Page")
            End Try

            Return warnings
        End Function

        ''' <summary>
        ''' Writes the general section and marks the format, offset, calibration and flag undo items
        ''' as saved, so those items report no pending change afterwards.
        ''' </summary>
        Private Function UpdateGeneralConfiguration(data As AppWorkspace.SerXMLFileFormat) As IEnumerable(Of Warning)
            Dim warnings As New List(Of Warning)
            Dim generalInformationsNode As AppWorkspace.SerXMLFileFormat = data.GetOrAddSingleElement("GeneralInformations")
            generalInformationsNode.SetSize("Format", CType(Me.Format, Size))

            generalInformationsNode.SetBoolean("EnableTranlateForm", Me.TranslateForm.EnableTranslate)
            generalInformationsNode.SetPointF("TranslateForm", CType(Me.TranslateForm.TranslateForm, PointF))

            undoItemFormat.SetMarkedVersion()
            undoItemTranslateForm.SetMarkedVersion()

            warnings.AddRange(UpdateCalibrationConfiguration(data))

            'Update Version Requirement
            If Not generalInformationsNode.ContainsElement("KompatibelAb") OrElse New Version(generalInformationsNode.GetString("KompatibelAb")) <= Context.AppVersion Then
                ' The required version is recomputed only when it is missing or not newer than the
                ' running program; a higher requirement written by a newer program is kept.
                Dim versionKompatibelAb As String
                ' The strongest requirement wins: professional test tools need 4.5.0, any page
                ' whose background is not saved compressed needs 4.3.0, an enabled non-zero offset
                ' needs 3.6.0, and otherwise the entry is removed. Example: an offset enabled at
                ' (0, 0) with all backgrounds compressed removes KompatibelAb.
                If Me.Flags(FormularProjectFlags.UsedProfessionalTestEditionTools) Then
                    versionKompatibelAb = "4.5.0"
                Else
                    If Me.Pages.Any(Function(page) Not page.SaveBGCompressed) Then
                        versionKompatibelAb = "4.3.0"
                    ElseIf Me.TranslateForm.EnableTranslate AndAlso CType(Me.TranslateForm.TranslateForm, PointF) <> PointF.Empty Then
                        versionKompatibelAb = "3.6.0"
                    Else
                        versionKompatibelAb = Nothing
                        generalInformationsNode.RemoveItem("KompatibelAb")
                    End If
                End If
                If versionKompatibelAb IsNot Nothing Then
                    generalInformationsNode.SetString("KompatibelAb", versionKompatibelAb)
                End If
            End If

            generalInformationsNode.SetFont("LastSettedFont", Me.LastSettedFont)

            'Misc Flags 
            Dim attributeNode As AppWorkspace.SerXMLFileFormat = generalInformationsNode.GetOrAddSingleElement("Attribute")
            ' The mask is split for storage: the low byte goes to Flags1 and the remaining bits,
            ' without the sign bit, to Flags2. Example: 344 gives Flags1 88 and Flags2 256, which
            ' loading ORs back to 344.
            attributeNode.SetByte("Flags1", CByte(Me.Flags And 255L))
            attributeNode.SetLong("Flags2", Me.Flags And &H7FFFFFFFFFFFFF00L)
            Me.Attributes.SaveToXml(attributeNode)

            undoItemFlags.SetMarkedVersion()
            Return warnings
        End Function

        ''' <summary>
        ''' Rewrites the Calibrations node from scratch: existing entries are removed, then each
        ''' matrix of the set is written at the next index in the set's enumeration order.
        ''' </summary>
        Private Function UpdateCalibrationConfiguration(data As AppWorkspace.SerXMLFileFormat) As IEnumerable(Of Warning)
            Dim generalInformationsNode As AppWorkspace.SerXMLFileFormat = data.GetOrAddSingleElement("GeneralInformations")

            'Calibrations
            Dim calibrationsNode As AppWorkspace.SerXMLFileFormat = generalInformationsNode.GetOrAddSingleElement("Calibrations")
            calibrationsNode.RemoveAllEntriesOfItem("Calibration")
            Dim nr = 0
            For Each calibration As CalibrationMatrix In calibrationSet
                Dim calibrationNode As AppWorkspace.SerXMLFileFormat = calibrationsNode.GetOrAddElementAt("Calibration", nr)
                calibration.WriteToXml(calibrationNode)
                nr += 1
            Next
            undoItemCalibration.SetMarkedVersion()
            Return New Warning() {}
        End Function

#End Region

#Region "File Watcher"
        ''' <summary>
        ''' Both ask the watcher that LoadFromFile and SaveInternal point at the saved file;
        ''' SaveInternal switches monitoring off while it writes, so its own writes are not reported
        ''' here.
        ''' </summary>
        Public Function PeekFileSourceChanged() As Boolean
            Return _fileWatcher.PeekFileSourceChanged
        End Function

        Public Function PopFileSourceChanged() As Boolean
            Return _fileWatcher.PopFileSourceChanged
        End Function

        Private ReadOnly _fileWatcher As New IOTools.FileChangeWatcher
#End Region


#Region "UndoRedo"
        ''' <summary>
        ''' Interface zum Zugriff auf die UndoRedo-Funktionalität.
        ''' </summary>
        Public ReadOnly Property UndoRedoManager As UndoRedoManager
            <DebuggerStepThrough>
            Get
                Return _UndoRedoManager
            End Get
        End Property
        ''' <summary>
        ''' Gibt an oder legt fest, ob UndoRedo über die UndoRedo-Interface freigeschaltet ist.
        ''' </summary>
        Public Property EnableUndoRedo As Boolean
            Get
                Return UndoRedoManager.EnableUndoRedo
            End Get
            Set(value As Boolean)
                UndoRedoManager.EnableUndoRedo = value
            End Set
        End Property

        ''' <summary>
        ''' Replaced in InitializeUndoRedo by a helper bound to this project's undo manager; this
        ''' first instance only serves until then.
        ''' </summary>
        Private undoHelper As UndoRedoClientHelper = UndoRedoClientHelper.CreateInstance()

        ''' <summary>
        ''' Manager der Undo / Redo Funktionalität
        ''' </summary>
        Private ReadOnly _UndoRedoManager As New UndoRedoManager

        ''' <summary>
        ''' Creates one undo item per tracked property, starting from its current value, with a
        ''' callback that writes a replayed value back through the normal setter.
        ''' </summary>
        Private Sub InitializeUndoRedo()
            undoHelper = UndoRedoClientHelper.CreateInstance(Me.UndoRedoManager)
            ' Record selection is applied after an undo or redo finishes, not while it runs. The
            ' record item only stores the index in _undoItemDcdIndex, this handler applies it once
            ' through undoHelper.WrapUndoFunc, and -2 means nothing is pending.
            AddHandler UndoRedoManager.FinishUndoRedo, Sub()
                                                           If _undoItemDcdIndex <> -2 Then
                                                               If Me.DataConnect IsNot Nothing Then undoHelper.WrapUndoFunc(Sub() Me.DataConnect.Datensätze.SelectedDatensatzIndex = _undoItemDcdIndex)
                                                               _undoItemDcdIndex = -2
                                                           End If
                                                       End Sub

            With undoHelper

                ' The data source item calls Handle_UndoItem_DataConnect, which wakes and
                ' hibernates connections around the switch.
                undoItemDataConnect = .CreateURProperty(Me.DataConnect, "DataConnect-Quelle", AddressOf Handle_UndoItem_DataConnect, New String() {Context.UndoCategory_BackendChange}, False, True, False)
                undoItemDataBase = .CreateURProperty(Me.DatabaseProperties, "Datenbank-Verbindung", Sub(newVal) Me.DatabaseProperties = newVal, New String() {Context.UndoCategory_BackendChange}, False, True, False)
                ' Record selection belongs to the front-end category, and its callback only
                ' remembers the index for the FinishUndoRedo handler.
                undoItemDataConnectSelDatensatz = .CreateURProperty(New UndoRecordDatensatz(Nothing, -1), "Datensatz", Sub(newVal) _undoItemDcdIndex = newVal.Index, New String() {Context.UndoCategory_FontendChange}, True, False, True)
                undoItemFlags = .CreateURProperty(Me.Flags, "Druckoptionen", Sub(newVal) Me.Flags = newVal, New String() {Context.UndoCategory_BackendChange, Context.UndoCategory_PrintConfigration}, False, False, True)
                undoItemFormat = .CreateURProperty(Me.Format, "Seitenformat", Sub(newVal) Me.Format = newVal, New String() {Context.UndoCategory_BackendChange}, False, False, True)
                undoItemTranslateForm = .CreateURProperty(Me.TranslateForm, "Verschiebung bei Drucken", Sub(newVal) Me.TranslateForm = newVal, New String() {Context.UndoCategory_BackendChange, Context.UndoCategory_PrintConfigration}, False, False, True)

                ' Replay assigns the stored set straight to the field, bypassing
                ' SetCalibrationInternal.
                undoItemCalibration = .CreateURProperty(Me.calibrationSet, "Optimierung der Druckgenauigkeit", Sub(newVal) Me.calibrationSet = newVal, New String() {Context.UndoCategory_BackendChange, Context.UndoCategory_PrintConfigration}, False, False, True)

                undoItemSerialPrintPrintPagesInStageConfiguration = .CreateURProperty(Me.SerialPrintPrintPagesInStageConfiguration, "Druckoptionen", Sub(newVal) Me.SerialPrintPrintPagesInStageConfiguration = newVal, New String() {Context.UndoCategory_BackendChange, Context.UndoCategory_PrintConfigration}, False, False, True)
                undoItemSerialPrintPrintRecordsInStageConfiguration = .CreateURProperty(Me.SerialPrintPrintRecordsInStageConfiguration, "Druckoptionen", Sub(newVal) Me.SerialPrintPrintRecordsInStageConfiguration = newVal, New String() {Context.UndoCategory_BackendChange, Context.UndoCategory_PrintConfigration}, False, False, True)
            End With
        End Sub

#Region "UndoRedo - Add Versions to Undo Buffer"
        ''' <typeparam name="T">Der Typ der enthaltenen Formulardaten-Eigenschaft</typeparam>
        ''' <param name="undoItem">Aktuelles Undo-Item</param>
        ''' <param name="value">Neuer Eigenschafts-Wert.</param>
        ''' <returns>Gibt an, ob eine neue Version erzeugt worden ist.</returns>
        Private Function CheckForChanges(Of T)(undoItem As IUndoItem(Of T), value As T, Optional alternateTitle As String = Nothing) As Boolean
            ' Single route for recording a property change: the helper compares value with the
            ' item's current version, using alternateTitle as the step title when given.
            Return undoHelper.CheckForChanges(Of T)(undoItem, value, alternateTitle)
        End Function

#End Region

#Region "UndoRedo - IUndoItem"
        Private undoItemDataConnect As IUndoItem(Of DataConnectManager)
        Private undoItemDataBase As IUndoItem(Of DatabaseProperties)
        Private undoItemDataConnectSelDatensatz As IUndoItem(Of UndoRecordDatensatz)
        Private undoItemFlags As IUndoItem(Of Long)
        Private undoItemFormat As IUndoItem(Of USize)
        Private undoItemTranslateForm As IUndoItem(Of TranslateFormClass)
        Private undoItemCalibration As IUndoItem(Of HashSet(Of CalibrationMatrix))


        Private undoItemSerialPrintPrintPagesInStageConfiguration As IUndoItem(Of PrintPagesInStageMode)
        Private undoItemSerialPrintPrintRecordsInStageConfiguration As IUndoItem(Of PrintRecordsInStageMode)
#End Region

#Region "UndoRedo - DataConnect"
        Private _lastDcdAddRemoved As Boolean = False
        ''' <summary>
        ''' -2 means no pending index; -1 is a valid stored value, meaning no record selected.
        ''' </summary>
        Private _undoItemDcdIndex As Integer = -2

        ''' <summary>
        ''' Undo value for a record selection. Equality needs the same record object and the same
        ''' index, so choosing the same record at the same position again is not a change.
        ''' </summary>
        Private Structure UndoRecordDatensatz

            Public ReadOnly Property Datensatz As DataConnectManager.Datensatz
            Public ReadOnly Property Index As Integer

            Public Sub New(datensatz As DataConnectManager.Datensatz, index As Integer)
                Me.Datensatz = datensatz
                Me.Index = index
            End Sub

            Public Overrides Function Equals(obj As Object) As Boolean
                If TypeOf obj Is UndoRecordDatensatz Then
                    Dim other As UndoRecordDatensatz = CType(obj, UndoRecordDatensatz)
                    Return (Me.Datensatz Is other.Datensatz AndAlso Me.Index = other.Index)
                End If
                Return False
            End Function
        End Structure


        Private Const undoRedoNameDataConnectStartzelle As String = "Startzelle"

        ''' <summary>
        ''' Undo or redo of the data source. The new manager's connection is woken before assignment
        ''' and the old one is hibernated afterwards, ignoring errors while hibernating. If waking
        ''' or assigning fails, the new one is hibernated again and a message box is shown; the
        ''' property keeps whatever value it had reached.
        ''' </summary>
        Private Sub Handle_UndoItem_DataConnect(ByVal sender As Object, ByVal e As UndoRedoItemChangedEventArgs(Of DataConnectManager))
            If Not Me.IgnoreUndoDataConnectChanged Then
                Try
                    If e.NewItemVersion IsNot Nothing Then e.NewItemVersion.AwakeConnection()
                    Me.DataConnect = e.NewItemVersion
                    Try
                        If e.OldItemVersion IsNot Nothing Then e.OldItemVersion.HibernateConnection()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    Try
                        e.NewItemVersion.HibernateConnection()
                    Catch ex2 As Exception
                    End Try
                    MsgBox("Die DataConnect-Verbindung konnte nicht neu erzeugt werden. Stellen Sie sicher, dass die Tabelle noch zugreifbar ist.")
                End Try
            End If
        End Sub
#End Region


#End Region

#Region "UndoRedo - Für Datensatzeigenschaften"
        ''' <summary>
        ''' Passes the cut request to the record-selection item and to the lost-focus sync item of
        ''' every control.
        ''' </summary>
        Public Sub SelDatensatz_CutAutoSyncValue()
            undoItemDataConnectSelDatensatz.CutAutoSyncValue()
            For Each selControl In Me.SelControls
                selControl.CutLostFocusAutoSyncUndoItem()
            Next
        End Sub

        Protected Sub OpenUndoContainer(Optional undoString As String = Nothing)
            undoHelper.OpenUndoContainer(undoString)
        End Sub

        Protected Sub CloseUndoContainer()
            undoHelper.CloseUndoContainer()
        End Sub
#End Region

#Region "Linq statements for SelControls"
        Public ReadOnly Property SelControls() As IEnumerable(Of SelectableControlBase)
            Get
                Return SelControlIterator()
            End Get
        End Property

        ''' <summary>
        ''' Lazy walk over every object on every page; it runs again on each enumeration, so it
        ''' always reflects the current pages. DirectCast requires each page object to be a
        ''' SelectableControlBase and throws InvalidCastException otherwise.
        ''' </summary>
        Public Iterator Function SelControlIterator() As IEnumerable(Of SelectableControlBase)
            For Each page In Me.Pages
                For Each selObject As AppWorkspace.AppWorkspace.ISelectableObject In page.Objects
                    Yield DirectCast(selObject, SelectableControlBase)
                Next
            Next
        End Function

#End Region

        ''' <summary>
        ''' Sort order for the candidate calibrations in GetCalibrationForPrinter, whose first
        ''' element after sorting is used.
        ''' </summary>
        Private Class CalibrationMatrixOrder
            Implements IComparer(Of CalibrationMatrix)

            Private ReadOnly wantedPrinterName As String
            Private ReadOnly wantedPaperSourceName As String
            Private ReadOnly wantedPaperSize As USize

            Public Sub New(wantedPrinterName As String, wantedPaperSourceName As String, wantedPaperSize As USize)
                Me.wantedPrinterName = wantedPrinterName
                Me.wantedPaperSize = wantedPaperSize
                Me.wantedPaperSourceName = wantedPaperSourceName
            End Sub

            ''' <summary>
            ''' Criteria apply in priority order, each one only breaking ties left by the one
            ''' before.
            ''' </summary>
            Public Function Compare(first As CalibrationMatrix, seccond As CalibrationMatrix) As Integer Implements IComparer(Of CalibrationMatrix).Compare
                Dim result As Integer = CompareByPrinterAndPaperSource(first, seccond)
                If result = 0 Then result = CompareByConfirmed(first, seccond)
                If result = 0 Then result = CompareByPaperSize(first, seccond)
                Return result
            End Function

            ''' <summary>
            ''' When both candidates match the wanted printer and tray, or neither does, the result
            ''' is 0.
            ''' </summary>
            Private Function CompareByPrinterAndPaperSource(first As CalibrationMatrix, seccond As CalibrationMatrix) As Integer
                Dim firstIsTargetSoruceAndPrinter As Boolean = first.PrinterName = wantedPrinterName And first.PaperSourceName = wantedPaperSourceName
                Dim secondIsTargetSourceAndPrinter As Boolean = seccond.PrinterName = wantedPrinterName And seccond.PaperSourceName = wantedPaperSourceName
                If firstIsTargetSoruceAndPrinter And Not secondIsTargetSourceAndPrinter Then
                    Return -1
                ElseIf secondIsTargetSourceAndPrinter And Not firstIsTargetSoruceAndPrinter Then
                    Return 1
                Else
                    Return 0
                End If
            End Function

            Private Shared Function CompareByConfirmed(first As CalibrationMatrix, seccond As CalibrationMatrix) As Integer
                If first.IsConfirmed And Not seccond.IsConfirmed Then
                    Return -1
                ElseIf seccond.IsConfirmed And Not first.IsConfirmed Then
                    Return 1
                Else
                    Return 0
                End If
            End Function

            ''' <summary>
            ''' The candidate with the smaller distance to the wanted size sorts first.
            ''' </summary>
            Private Function CompareByPaperSize(first As CalibrationMatrix, seccond As CalibrationMatrix) As Integer
                Dim sizeDeltaFirst As Single = CalculatePaperSizeDelta(first.PrinterPaperSize, wantedPaperSize)
                Dim sizeDeltaSeccond As Single = CalculatePaperSizeDelta(seccond.PrinterPaperSize, wantedPaperSize)
                If sizeDeltaFirst < sizeDeltaSeccond Then
                    Return -1
                ElseIf sizeDeltaFirst > sizeDeltaSeccond Then
                    Return 1
                Else
                    Return 0
                End If
            End Function

            ''' <summary>
            ''' Euclidean distance of the size difference. Example: wanted 210 x 297 against 200 x
            ''' 290 gives a delta of 10 x 7 and sqrt(100 + 49), about 12.21.
            ''' </summary>
            Private Shared Function CalculatePaperSizeDelta(paperSizeToScore As USize, reference As USize) As Single
                Dim delta As USize = reference - paperSizeToScore
                Return CSng(Math.Sqrt(Math.Pow(delta.Width, 2) + Math.Pow(delta.Height, 2)))
            End Function
        End Class


    End Class
End Namespace
