' Binds one database record, held as a DataRow, to the bound controls of a form project, and runs
' the search, add, delete and save commands on it. SetConnection picks the table and creates the
' owned provider, and SetFormular ties the selected record's ID into the form's undo/redo history.
' The CurrentRow setter is the single place where a selection change records undo state, pushes
' row values into the controls and raises RecordChanged. Save goes the other way: control values
' go into the row, then to the provider, and the undo manager's marked version is reset.
' AskWhenNotSavedChanges compares against that marked version to detect unsaved edits. SetFormular
' has to come before any non-empty row is assigned, because the setter uses _formular and
' _undoHelper.
Imports System.Globalization
Imports FormPrinter.App.Common
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.Database
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports log4net
Imports UndoRedo

Namespace Gui_FP.Gui.FPWindows
Public Class DatabaseViewModel
	Implements IDisposable
	Private Shared ReadOnly Logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "DataBaseViewModel")

	Public Sub New()
		_newRowMaybeAlreadySaved = False
	End Sub

	''' <summary>
	''' Owned by this view model. Assigning through the DatabaseProvider property, or disposing this
	''' object, disposes the previous instance.
	''' </summary>
	Private _databaseProvider As IDatabaseProvider
	Private _databaseProperties As DatabaseProperties
	Private _formular As FormularProject
	Private _currentRow As DataRow
	''' <summary>
	''' Assigning the same reference does nothing: no undo entry, no control sync and no event.
	''' </summary>
	Private Property CurrentRow As DataRow
		Get
			Return _currentRow
		End Get
		Set(value As DataRow)
			If value Is CurrentRow Then
				Return
			End If
			_currentRow = value
			Logger.Info($"CurrentRow geändert{If(_undoHelper.URItemChanging, " (durch UndoRedo)", "")}")
			' The undo container groups the selection change and any changes made while the
			' controls are synced into one undo step. Finally closes it even when syncing throws.
			Try
				_formular.UndoRedoManager.OpenUndoContainer("Datensatz")
				' Every real selection change clears the flag. TrypSetCurrentRowById sets it again
				' after this setter returns, so that order matters.
				_newRowMaybeAlreadySaved = False
				' GetCurrentRowId already sees the new _currentRow here, so the undo item stores
				' the ID of the record just selected.
				_undoHelper.CheckForChanges(_undoItemSelectedRecord, GetCurrentRowId(), Nothing)
				' When undo/redo drives the change, the controls are not overwritten from the row.
				If _undoHelper.URItemChanging = False Then
					SyncRowValuesToControls()
				End If
				RaiseRecordChangedEvent()
			Finally
				_formular.UndoRedoManager.CloseUndoContainer(True)
			End Try
		End Set
	End Property
	Private ReadOnly Property HasSelectedRecord As Boolean
		Get
			Return CurrentRow IsNot Nothing
		End Get
	End Property
	''' <summary>
	''' The title comes from the configured title column only for rows already stored. Unsaved rows
	''' (RowState Added) and an empty selection get fixed labels instead.
	''' </summary>
	Public ReadOnly Property RecordTitle As String
		Get
			If HasSelectedRecord = False Then
				Return "(Kein Datensatz ausgewählt)"
			ElseIf _currentRow.RowState = DataRowState.Added Then
				Return "<Neuer Datensatz>"
			Else
				Return GetAsString(CurrentRow(_databaseProperties.TitleColumnName))
			End If
		End Get
	End Property
	''' <summary>
	''' The identity check stops the setter from disposing the provider it is about to keep. Nothing
	''' is allowed and only disposes the old one.
	''' </summary>
	Private Property DatabaseProvider As IDatabaseProvider
		Get
			Return _databaseProvider
		End Get
		Set(value As IDatabaseProvider)
			If DatabaseProvider Is value Then
				Return
			End If
			If DatabaseProvider IsNot Nothing Then
				_databaseProvider.Dispose()
			End If
			_databaseProvider = value
		End Set
	End Property

	''' <summary>
	''' These two negative IDs mark the two states without a database ID in the undo history: no
	''' record selected, and an unsaved new row.
	''' </summary>
	Private Const NoRecordId As Integer = -1
	Private Const NewRecordId As Integer = -2
	Private Function GetCurrentRowId() As Object
		If HasSelectedRecord = False Then
			Return NoRecordId
		ElseIf CurrentRow.RowState = DataRowState.Added Then
			Return NewRecordId
		Else
			Return CurrentRow("ID")
		End If
	End Function
	''' <summary>
	''' Undo/redo callback for the record-ID property. The id is compared against the sentinels
	''' first; any other value is fetched from the provider. On any failure the error is logged and
	''' the selection is cleared.
	''' </summary>
	Private Sub TrypSetCurrentRowById(id As Object)
		Try
			Logger.Info("Beginne setze Row by ID (Undo/Redo)")
			If id = NoRecordId Then
				CurrentRow = Nothing
			ElseIf id = NewRecordId Then
				' An unsaved new row cannot be reloaded, so a fresh row with default values is
				' created. The flag then warns Save that this new row may already have been stored
				' once.
				CurrentRow = CreateNewEmptyRow()
				_newRowMaybeAlreadySaved = True
			Else
				CurrentRow = _databaseProvider.GetById(_databaseProperties.TableName, id)
			End If
			Logger.Info("Ende setze Row by ID (Undo/Redo)")
		Catch ex As Exception
			Logger.Error("Fehler beim Setzen der Row über ID (Undo/Redo)", ex)
			CurrentRow = Nothing
		End Try
	End Sub


	Public Sub Search()
		Try
			If AskWhenNotSavedChanges() = False Then
				Return
			End If
			' The dialog searches through this view model's provider and table. Cancelling returns
			' before the cursor has been changed.
			Using databaseSearchDialog = New DatabaseSearchDialog()
				databaseSearchDialog.DatabaseProvider = _databaseProvider
				databaseSearchDialog.TableName = _databaseProperties.TableName
				If databaseSearchDialog.ShowDialog(Context.MainForm) <> DialogResult.OK Then
					Return
				End If
				Context.MainForm.Cursor = Cursors.WaitCursor
				Logger.Info("Beginne Setzen einer bestehenden Row")

				CurrentRow = databaseSearchDialog.SelectedRow
				' Marking the version right after loading makes the freshly selected record count
				' as unchanged for the next AskWhenNotSavedChanges.
				Context.Formular.UndoRedoManager.SetMarkedVersion({Context.UndoCategory_FontendChange})

				Logger.Info("Row gesetzt")
				Context.MainForm.Cursor = Cursors.Default
			End Using
		Catch ex As Exception
			Context.MainForm.Cursor = Cursors.Default
			Context.Interactions.InformUser($"Beim Auswählen eines Datensatzes ist der folgende Fehler aufgetreten: {vbCrLf}{vbCrLf}{ex.Message}", App.Common.Interactions.NotificationLevel.Error)
			Logger.Error("Fehler beim Auswählen eines Datensatzes", ex)
		End Try
	End Sub

	''' <summary>
	''' Unlike Search, this does not reset the marked version after the new row is selected.
	''' </summary>
	Public Sub Add()
		Try
			If AskWhenNotSavedChanges() = False Then
				Return
			End If
			Context.MainForm.Cursor = Cursors.WaitCursor
			Logger.Info("Beginne Setzen einer neuen Row")

			CurrentRow = CreateNewEmptyRow()

			Logger.Info("Neue Row gesetzt")
			Context.MainForm.Cursor = Cursors.Default
		Catch ex As Exception
			Context.MainForm.Cursor = Cursors.Default
			Context.Interactions.InformUser($"Beim Hinzufügen des Datensatzes ist der folgende Fehler aufgetreten: {vbCrLf}{vbCrLf}{ex.Message}", App.Common.Interactions.NotificationLevel.Error)
			Logger.Error("Fehler beim Hinzufügen eines Datensatzes", ex)
		End Try
	End Sub

	''' <returns>False wenn der Benutzer abgebrochen hat</returns>
	Public Function AskWhenNotSavedChanges() As Boolean
		' Asks only when a formular exists, there are unmarked front-end changes and a record is
		' selected. Returns False when the user aborts or the chosen save does not succeed. "No"
		' continues without saving.
		If Context.Formular IsNot Nothing AndAlso
		   Not Context.Formular.UndoRedoManager.IsMarkedVersion({Context.UndoCategory_FontendChange}, Nothing) And
		   HasSelectedRecord Then
			' AskUserWithAbort gives Yes/No as a Boolean and signals abort through AbortException.
			Dim doSave As Boolean
			Try
				If CurrentRow.RowState = DataRowState.Added Then
					doSave = Context.Interactions.AskUserWithAbort("Möchten Sie den neuen Datensatz speichern?", App.Common.Interactions.NotificationLevel.Warning)
				Else
					doSave = Context.Interactions.AskUserWithAbort("Möchten Sie die vorgenommenen Änderungen im aktuellen Datensatz speichern?", App.Common.Interactions.NotificationLevel.Warning)
				End If
			Catch e As Utils.AbortException
				Return False
			End Try
			If doSave Then
				Return Save()
			End If

		End If
		Return True
	End Function
	''' <summary>
	''' Only for a new row that no form control binds to the title column. The user must then type a
	''' title, and empty input (which also covers cancelling the InputBox) stops the save. The value
	''' is written straight into the row, and no bound control will overwrite it during
	''' SyncControlsValueToRows. This needs a non-null CurrentRow, which Save makes sure of first.
	''' </summary>
	Private Function AskForRecordTitleIfNecessary() As Boolean
		Dim hasSelectableTitleControl = _formular.SelControls.Any(Function(x) x.DataColumnName = _databaseProperties.TitleColumnName)
		If CurrentRow.RowState = DataRowState.Added AndAlso hasSelectableTitleControl = False Then
			Dim titleControl As String
			titleControl = InputBox("Name des Datensatzes:",
									Title:=Context.MsgBoxÜberschrift,
									DefaultResponse:="")
			If titleControl.Length = 0 Then
				Return False
			End If
			CurrentRow(_databaseProperties.TitleColumnName) = titleControl

		End If
		Return True
	End Function

	''' <summary>
	''' The provider supplies an empty table with the target table's schema. Rows.Add() gives the
	''' row the state Added, which is how the rest of the class recognises an unsaved record. Every
	''' column is filled through GetDefault.
	''' </summary>
	Private Function CreateNewEmptyRow() As DataRow
		Dim datatable = DatabaseProvider.GetEmptyDataTable(_databaseProperties.TableName)
		Dim emptyRow = datatable.Rows.Add()
		For Each column As DataColumn In emptyRow.Table.Columns
			emptyRow(column) = GetDefault(column.DataType)
		Next
		Return emptyRow
	End Function

	''' <summary>
	''' Numbers and dates are formatted with the current culture; dates use the short pattern "d".
	''' For example, 1234.5D becomes "1234,5" under a German culture. DBNull and Nothing both give
	''' "".
	''' </summary>
	Private Shared Function GetAsString(value As Object) As String
		If TypeOf value Is DBNull Or value Is Nothing Then
			Return ""
		ElseIf TypeOf value Is Integer Then
			Return DirectCast(value, Integer).ToString(CultureInfo.CurrentCulture)
		ElseIf TypeOf value Is Short Then
			Return DirectCast(value, Short).ToString(CultureInfo.CurrentCulture)
		ElseIf TypeOf value Is Decimal Then
			Return DirectCast(value, Decimal).ToString(CultureInfo.CurrentCulture)
		ElseIf TypeOf value Is Date Then
			Return DirectCast(value, Date).ToString("d", CultureInfo.CurrentCulture)
		Else
			Return value.ToString()
		End If
	End Function

	''' <summary>
	''' Date is checked before IsValueType, so a new date column gets the current time instead of
	''' Date.MinValue. Other value types get their zero value (0, False, 0D); reference types other
	''' than String get Nothing.
	''' </summary>
	Private Shared Function GetDefault(targetType As Type) As Object
		If targetType Is GetType(String) Then
			Return ""
		ElseIf targetType Is GetType(Date) Then
			Return DateTime.Now
		ElseIf targetType.IsValueType Then
			Return Activator.CreateInstance(targetType)
		End If
		Return Nothing
	End Function

	Public Sub Delete()
		' Only a stored record can be deleted; an unsaved new row has nothing in the database to
		' remove.
		If HasSelectedRecord = False OrElse CurrentRow.RowState = DataRowState.Added Then
			Context.Interactions.InformUser("Es ist kein Datensatz ausgewählt oder der aktuelle Datensatz ist neu", App.Common.Interactions.NotificationLevel.Error)
			Return
		End If
		Try
			If Context.Interactions.InformUserWithAbort($"Wollen Sie den Datensatz ""{RecordTitle}"" wirklich löschen? Die Aktion kann nicht rückgängig gemacht werden.", App.Common.Interactions.NotificationLevel.Warning) = False Then
				Return
			End If
			Context.MainForm.Cursor = Cursors.WaitCursor
			Logger.Info("Beginne Löschen der Row")

			DatabaseProvider.Delete(_databaseProperties.TableName, CurrentRow)
			' Clearing the selection records NoRecordId in the undo history and skips the control
			' sync, because the row is Nothing.
			CurrentRow = Nothing
			Logger.Info("Row gelöscht")
			Context.MainForm.Cursor = Cursors.Default
		Catch ex As Exception
			Context.MainForm.Cursor = Cursors.Default
			Context.Interactions.InformUser($"Beim Löschen des Datensatzes ist der folgende Fehler aufgetreten: {vbCrLf}{vbCrLf}{ex.Message}", App.Common.Interactions.NotificationLevel.Error)
			Logger.Error("Fehler beim Löschen eines Datensatzes", ex)
		End Try
	End Sub

	''' <summary>
	''' The three checks chain with AndAlso, so a later prompt is never shown once an earlier check
	''' has refused.
	''' </summary>
	Public Function Save() As Boolean

		Try
			Dim allowSaving = EnsureCurrentRecordNotNullForSave()
			allowSaving = allowSaving AndAlso EnsureNoUnwantedNewRow()
			allowSaving = allowSaving AndAlso AskForRecordTitleIfNecessary()
			If allowSaving Then
				Context.MainForm.Cursor = Cursors.WaitCursor
				Logger.Info("Beginne Speichern der Row")

				' Control values have to be in the row before it goes to the provider.
				SyncControlsValueToRows()
				' The provider's returned row replaces the current one. It goes through the
				' setter, which records the new ID in the undo history, resyncs the controls and
				' raises RecordChanged.
				CurrentRow = DatabaseProvider.AddOrUpdate(_databaseProperties.TableName, CurrentRow)
				Context.Formular.UndoRedoManager.SetMarkedVersion({Context.UndoCategory_FontendChange})

				Logger.Info("Row gespeichert")
				Context.MainForm.Cursor = Cursors.Default
				Return True
			Else
				Context.Interactions.InformUser($"Speichervorgang abgebrochen.", App.Common.Interactions.NotificationLevel.Information)
				Return False
			End If
		Catch ex As Exception
			Context.MainForm.Cursor = Cursors.Default
			Context.Interactions.InformUser($"Beim Speichern ist der folgende Fehler aufgetreten: {vbCrLf}{vbCrLf}{ex.Message}", App.Common.Interactions.NotificationLevel.Error)
			' A FormatException from SyncControlsValueToRows describes invalid user input. It is
			' shown to the user but not logged as an error.
			If TypeOf ex IsNot FormatException Then
				Logger.Error("Fehler beim Speichern", ex)
			End If
			Return False
			' Standartfehlerbehandlung, Logging, Fehlermeldung...
		End Try

	End Function

	''' <summary>
	''' Set only by TrypSetCurrentRowById when undo/redo recreates a new row; checked by
	''' EnsureNoUnwantedNewRow.
	''' </summary>
	Private _newRowMaybeAlreadySaved As Boolean = False 'erkennt die selten auftretende Situation, dass ein Neuer Record gespeichert wird, dieser jedoch nicht mehr selektiert ist => Doppeltes Speichern verhindern
	
	Private Function EnsureNoUnwantedNewRow() As Boolean
		If _newRowMaybeAlreadySaved AndAlso HasSelectedRecord AndAlso _currentRow.RowState = DataRowState.Added Then
			Return Context.Interactions.InformUserWithAbort("Der neue Datensatz wurde möglicherweise schon gespeichert. Jetzt tatsächlich einen neuen Datensatz speichern?", App.Common.Interactions.NotificationLevel.Warning)
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' The field is assigned directly rather than through CurrentRow. Going through the setter
	''' would overwrite the controls with the empty row's defaults and lose the form contents that
	''' are about to be saved. It also keeps the undo history unchanged.
	''' </summary>
	Private Function EnsureCurrentRecordNotNullForSave() As Boolean
		If _currentRow Is Nothing Then
			If Context.Interactions.AskUser("Aktuell ist kein Datensatz ausgewählt. Soll der Inhalt als neuer Datensatz gespeichert werden?", App.Common.Interactions.NotificationLevel.Information) = False Then
				Return False
			End If
			Logger.Info("Erzeuge leere Row (beim Speichern)")
			_currentRow = CreateNewEmptyRow()
		End If
		Return True
	End Function

	Private _undoHelper As UndoRedoClientHelper
	Private _undoItemSelectedRecord As IUndoItem(Of Object)
	''' <summary>
	''' The undo property starts from the current record ID and calls TrypSetCurrentRowById when
	''' undo/redo changes it. SetMarkedVersion makes the initial state count as saved. Passing the
	''' same formular again does nothing, and Nothing drops the helper and the undo item.
	''' </summary>
	Public Sub SetFormular(formular As FormularProject)
		If _formular Is formular Then
			Return
		End If
		_formular = formular
		If formular Is Nothing Then
			_undoHelper = Nothing
			_undoItemSelectedRecord = Nothing
		Else
			_undoHelper = UndoRedoClientHelper.CreateInstance(formular.UndoRedoManager)
			_undoItemSelectedRecord = _undoHelper.CreateURProperty(
				GetCurrentRowId(),
				"Datensatz-ID",
				Sub(newVal) TrypSetCurrentRowById(newVal),
				{Context.UndoCategory_FontendChange},
				False,
				False,
				True)
			formular.UndoRedoManager.SetMarkedVersion()
		End If
	End Sub

	''' <summary>
	''' Without a connection the provider becomes Nothing. In both cases the old provider is
	''' disposed and the selection is cleared, so no row from the previous table stays current.
	''' </summary>
	Public Sub SetConnection(databaseProperties As App.Core.DataModel.DatabaseProperties)
		_databaseProperties = databaseProperties
		DatabaseProvider = If(databaseProperties.HasDatabaseConnection, databaseProperties.CreateProvider(), Nothing)
		CurrentRow = Nothing
	End Sub

	Private Sub SyncRowValuesToControls()
		If CurrentRow Is Nothing Then
			Return
		End If
		' Only controls whose DataColumnName exists in the row's table are synced; the HashSet
		' keeps that lookup cheap.
		Dim allColumnNames = New HashSet(Of String)(CurrentRow.Table.Columns.OfType(Of DataColumn)().[Select](Function(x) x.ColumnName))
		For Each selectableControl In _formular.SelControls.Where(Function(x) allColumnNames.Contains(x.DataColumnName))
			Dim value = CurrentRow(selectableControl.DataColumnName)
			' This is true when the value is DBNull, String or Decimal, so those are shown as
			' text; DBNull shows as "".
			If Not (TypeOf value Is DBNull = False AndAlso TypeOf value Is String = False) OrElse TypeOf (value) Is Decimal = True Then
				selectableControl.Text = GetAsString(value)
			ElseIf TypeOf value Is Integer = True AndAlso TypeOf (selectableControl) Is SelCheckBox Then
				CType(selectableControl, SelCheckBox).Checked = DirectCast(value, Integer) <> 0
			ElseIf TypeOf value Is Integer = True AndAlso TypeOf (selectableControl) IsNot SelCheckBox Then
				selectableControl.Text = GetAsString(value)
			ElseIf TypeOf value Is Short = True AndAlso TypeOf (selectableControl) Is SelCheckBox Then
				CType(selectableControl, SelCheckBox).Checked = DirectCast(value, Short) <> 0
			ElseIf TypeOf value Is Short = True AndAlso TypeOf (selectableControl) IsNot SelCheckBox Then
				selectableControl.Text = GetAsString(value)
			ElseIf TypeOf value Is Decimal = True Then
				selectableControl.Text = GetAsString(value)
			ElseIf TypeOf value Is Date = True AndAlso TypeOf (selectableControl) Is SelDateTimePicker Then
				CType(selectableControl, SelDateTimePicker).Value = DirectCast(value, Date)
			ElseIf TypeOf value Is Date = True AndAlso TypeOf (selectableControl) IsNot SelDateTimePicker Then
				selectableControl.Text = GetAsString(value)
			Else
				' Any other type, Boolean and Double included, lands here and shows a message
				' instead of the value.
				selectableControl.Text = $"(Der Datentyp {value.GetType()} wird nicht unterstützt)"
			End If
		Next
	End Sub

	''' <summary>
	''' Values are converted according to the column's DataType, not the control's type.
	''' </summary>
	Private Sub SyncControlsValueToRows()
		If CurrentRow Is Nothing Then
			Return
		End If
		Dim allColumnNames = New HashSet(Of String)(CurrentRow.Table.Columns.OfType(Of DataColumn)().[Select](Function(x) x.ColumnName))
		For Each selectableControl In _formular.SelControls.Where(Function(x) allColumnNames.Contains(x.DataColumnName))
			Dim columnDataType = CurrentRow.Table.Columns(selectableControl.DataColumnName).DataType
			Dim value As Object
			Try
				If columnDataType Is GetType(String) Then
					value = selectableControl.Text
				ElseIf columnDataType Is GetType(Integer) AndAlso TypeOf (selectableControl) Is SelCheckBox = True Then
					' A checkbox in an Integer column is stored as 1 or 0.
					value = If(CType(selectableControl, SelCheckBox).Checked, 1, 0)
				ElseIf columnDataType Is GetType(Integer) AndAlso TypeOf (selectableControl) IsNot SelCheckBox = True Then
					value = ConvertStringValueToType(selectableControl.Text, CType(columnDataType, Type))
				ElseIf columnDataType Is GetType(Short) AndAlso TypeOf (selectableControl) Is SelCheckBox = True Then

					value = CType(selectableControl, SelCheckBox).Checked
				ElseIf columnDataType Is GetType(Short) AndAlso TypeOf (selectableControl) IsNot SelCheckBox = True Then
					value = ConvertStringValueToType(selectableControl.Text, CType(columnDataType, Type))
				ElseIf columnDataType Is GetType(Boolean) AndAlso TypeOf (selectableControl) Is SelCheckBox = True Then
					value = CType(selectableControl, SelCheckBox).Checked
				ElseIf columnDataType Is GetType(Boolean) AndAlso TypeOf (selectableControl) IsNot SelCheckBox = True Then
					value = ConvertStringValueToType(selectableControl.Text, CType(columnDataType, Type))
				ElseIf columnDataType Is GetType(Decimal) Then
					value = ConvertStringValueToType(selectableControl.Text, CType(columnDataType, Type))
				ElseIf columnDataType Is GetType(DateTime) AndAlso TypeOf (selectableControl) Is SelDateTimePicker = True Then
					value = CType(selectableControl, SelDateTimePicker).Value
				ElseIf columnDataType Is GetType(DateTime) AndAlso TypeOf (selectableControl) IsNot SelDateTimePicker = True Then
					value = ConvertStringValueToType(selectableControl.Text, CType(columnDataType, Type))
				Else
					value = $"(Der Datentyp {columnDataType.ToString()} wird nicht unterstützt)"
				End If
			Catch ex As Exception
				Throw New FormatException($"Der Text ""{selectableControl.Text}"" kann nicht für die Spalte ""{selectableControl.DataColumnName}"" verwendet werden. {vbCrLf}" &
										  $"Erwartet wurde ein Wert vom Typ ""{columnDataType.ToString()}""", ex)
			End Try
			CurrentRow(selectableControl.DataColumnName) = value
		Next
	End Sub

	''' <summary>
	''' Parsing uses the current culture, so under a German culture "12,5" parses to the Decimal
	''' 12.5. The exception filter means only empty text falls back to GetDefault: an empty Integer
	''' field gives 0 and an empty date gives the current time. Text such as "abc" for an Integer
	''' still throws to the caller. Types without a branch come back as the text itself.
	''' </summary>
	Private Function ConvertStringValueToType(value As String, datatype As Type) As Object
		Try
			If datatype Is GetType(Integer) Then
				Return Integer.Parse(value, CultureInfo.CurrentCulture)
			ElseIf datatype Is GetType(Short) Then
				Return Short.Parse(value, CultureInfo.CurrentCulture)
			ElseIf datatype Is GetType(Decimal) Then
				Return Decimal.Parse(value, CultureInfo.CurrentCulture)
			ElseIf datatype Is GetType(DateTime) Then
				Return DateTime.Parse(value, CultureInfo.CurrentCulture)
			Else
				Return value.ToString()
			End If
		Catch ex As Exception When value = ""
			Return GetDefault(datatype)
		End Try
	End Function

	''' <summary>
	''' Raised by the CurrentRow setter after each actual selection change, while the undo container
	''' is still open.
	''' </summary>
	Public Event RecordChanged As EventHandler

	Private Sub RaiseRecordChangedEvent()
		RaiseEvent RecordChanged(Me, New EventArgs)
	End Sub

	''' <summary>
	''' Disposing goes through the property setter, which disposes the owned provider and leaves the
	''' field Nothing.
	''' </summary>
	Protected Overridable Sub Dispose(disposing As Boolean)
		DatabaseProvider = Nothing
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
End Class
End Namespace
