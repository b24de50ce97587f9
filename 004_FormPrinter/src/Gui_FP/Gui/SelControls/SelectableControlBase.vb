' Base class for controls placed on a workspace page, which work either in layout editing (Edit
' mode, where they are selected, moved and resized) or in value entry (where they take keyboard
' focus). The mode bit set in Modus decides which of these applies, how the mouse is handled and
' which background color GetBackColor picks. Focus is coordinated through the page's shared memory
' board and object messages: a control that gains focus broadcasts "Focused" so the others drop
' theirs, and the old and new focus objects stored on the board are reported together through the
' shared FocusChanged event. A control can be bound to a record column; record changes reach
' DataConnectContentChanged under a guard that blocks writing back into the record. Property
' setters feed the undo items created in InitializeUndoRedoInternal, and the file also covers
' keyboard navigation, deferred tab-order sorting during drags, edge snapping and XML load and
' save.
Imports System.Math
Imports FormPrinter.App.Core

Namespace Gui_FP.Gui.SelControls
	''' <summary>
	''' Repräsentiert ein Steuerelement auf einer AppWorkspacePage
	''' </summary>
	''' <remarks></remarks>
	<System.Diagnostics.DebuggerDisplay("SelectableControl Rect={Rect} Text={Text}")>
	Public MustInherit Class SelectableControlBase
		Inherits AppWorkspace.Objects.SelRectangle


#Region "Grundlage"
		''' <summary>
		''' Gibt die DrawPriority an, die in der Abgeleiteten Klasse für das eigene Zeichnen verwendet werden soll.
		''' </summary>
		''' <remarks></remarks>
		Protected Const DrawLevelInternal As AppWorkspace.AppWorkspace.DrawPriority = 4
		''' <summary>
		''' Gibt den Schlüssel für einen HostMessage an den Fokus eines Objektes auf der gleichen AppWorkspacePage verliert
		''' </summary>
		''' <remarks></remarks>
		Protected Const ObjectMessageOtherObjFocused As String = "Focused"
		''' <summary>
		''' Board key holding the left edge of the last control focused by a horizontal move; up and
		''' down navigation prefers candidates whose Left is closest to it.
		''' </summary>
		Protected Const SharedMemoryItemLastFocusControlLeft As String = "LastFocusControlLeft"
		''' <summary>
		''' Message key broadcast when this control opens its data-connect combo box, so every other
		''' control that receives it closes its own.
		''' </summary>
		Protected Const ObjectMessageEditDataConectRelationItemChanged As String = "EditDataConectRelationItemChanged"

		Protected Sub New()
			MyBase.New(False)
		End Sub

		Protected Overrides Sub InitializeComponents(ByVal owner As AppWorkspace.AppWorkspace.AppWorkspacePage, ByVal coreData As AppWorkspace.Objects.SelectableObject.CoreBase, ByVal drawLevel As AppWorkspace.AppWorkspace.DrawPriority)
			MyBase.InitializeComponents(owner, coreData, drawLevel)
			AddHandler DirectCast(Me.CoreData, AppWorkspace.Objects.SelectableObject.CoreBase).LocationChanged, AddressOf SortTabIndex
			AddHandler DirectCast(Me.CoreData, AppWorkspace.Objects.SelectableObject.CoreBase).SizeChanged, AddressOf SortTabIndex
			BorderColor = Nothing
			AllowRotation = False
			UpdateBackColor()
		End Sub

		''' <summary>
		''' The setter only passes False on to the base, so rotation can be switched off here but a
		''' request to switch it on is ignored.
		''' </summary>
		<System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> <ComponentModel.Browsable(False)> Public Overrides Property AllowRotation As Boolean
			Get
				Return MyBase.AllowRotation
			End Get
			Set(ByVal value As Boolean)
				'Us werden EINE Möglichkeit bieten: nämlich 90 Grad Schritte - aber die müssen für das Derzeitige Control entschieden werden
				If Not value Then
					MyBase.AllowRotation = value
				Else
					'Markierung für Common-Designs
				End If
			End Set
		End Property
#End Region

#Region "Modie"
		''' <summary>
		''' Color.Transparent means no custom color; GetBackColor compares ARGB values against
		''' Transparent to decide whether the custom color applies.
		''' </summary>
		Private _CustomBackColor As Color = Color.Transparent
		Private _EditValue As Boolean = False
		Private _EditDataConectRelation As Boolean = False

		''' <summary>
		''' Overrides the computed background in the live view only, never in thumbnails. The new
		''' color shows up in BackColor only when UpdateBackColor runs next. The thumbnail is
		''' redrawn only when the color is reset to Transparent.
		''' </summary>
		Public Property CustomNoThumbnailBackColor As Color
			Get
				Return _CustomBackColor
			End Get
			Set(ByVal value As Color)
				If value <> _CustomBackColor Then
					_CustomBackColor = value
					RedrawIfNecessary(value = Color.Transparent)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads and writes the Edit bit of Modus. Because the setter goes through Modus, all of
		''' its side effects run; for example Modus = Zoom (2) with Edit set to True becomes 3.
		''' </summary>
		Public Property Edit As Boolean
			Get
				Return (Modus And Modie.Edit) <> 0
			End Get
			Set(value As Boolean)
				Modus = CByte(IIf(value, Modus Or Modie.Edit, Modus And Not Modie.Edit))
			End Set
		End Property

		'Kann nur true sein, wenn Edit = True
		Public Overridable Property EditValue As Boolean
			Get
				Return _EditValue
			End Get
			Set(value As Boolean)
				' Masking with Edit keeps EditValue False outside Edit mode. The early exit makes
				' the shared event fire only on a real change.
				Dim newVal = value AndAlso Edit
				If newVal = EditValue Then Exit Property
				_EditValue = newVal
				UpdateBackColor()
				OnEditValueChanged()
			End Set
		End Property

		''' <summary>
		''' Shared, so one handler receives the event for every instance; the sender argument
		''' identifies the control.
		''' </summary>
		Public Shared Event EditValueChanged(sender As Object, e As EventArgs)

		Protected Sub OnEditValueChanged()
			RaiseEvent EditValueChanged(Me, New EventArgs)
		End Sub


		''' <summary>
		''' Turning this on first broadcasts a message so other controls close their combo boxes. It
		''' then moves the single global combo box over this control's scaled combo rectangle,
		''' stores this control in Tag and opens the list. Turning it off hides the combo box and
		''' clears Tag.
		''' </summary>
		Public Property EditDataConectRelation As Boolean
			Get
				Return _EditDataConectRelation
			End Get
			Set(value As Boolean)
				If value = EditDataConectRelation Then Return
				_EditDataConectRelation = value
				If value Then
					SendMessageToObjects(ObjectMessageEditDataConectRelationItemChanged, Nothing, False)
					With [Global].ControlDataConnectComboBox
						' Combo items are shifted by one against column indexes, so column -1 (no
						' binding) maps to item 0 and column 0 to item 1.
						.SelectedIndex = DataConnectColumnIndex + 1
						' The combo rectangle is in scaled canvas coordinates and must be
						' converted to the hosting control's client coordinates before it can
						' position a WinForms control.
						.Location = Owner.CanvasClientPointToControlPoint(New Point(CInt(GetScaledComboBoxRectDataConnect.X), CInt(GetScaledComboBoxRectDataConnect.Y)))
						.Width = CInt(GetScaledComboBoxRectDataConnect.Width)
						.Tag = Me
						.Visible = True
						.DroppedDown = True
						.Focus()
					End With
				Else
					With [Global].ControlDataConnectComboBox
						.Visible = False
						.Tag = Nothing
					End With
				End If
			End Set
		End Property

		''' <summary>
		''' Starts with no flags set; while a control sits on a page, Owner and
		''' Object_AppWorkspaceChanged overwrite it with Context.Modus.
		''' </summary>
		Private _Modus As Modie = Modie.Default
		''' <summary>
		''' The setter resets EditValue before switching modes, then recomputes the background.
		''' Entering Edit without Zoom clears focus; the Focused setter would mask it to False
		''' anyway, but setting it explicitly runs the lost-focus path (record flush, undo hook,
		''' auto-sync cut, FocusChanged).
		''' </summary>
		Public Overridable Property Modus As Modie
			Get
				Return _Modus
			End Get
			Set(ByVal value As Modie)
				If value = _Modus Then Exit Property
				EditValue = False
				_Modus = value
				UpdateBackColor()
				If Edit AndAlso Not Me(Modie.Zoom) Then Focused = False
				Redraw(True)
			End Set
		End Property

		''' <summary>
		''' Default indexer, so Me(Modie.Zoom) tests a flag and Me(Modie.Zoom) = True sets it.
		''' Several flags combined with Or count as set when any one of them is set.
		''' </summary>
		Default Public Property Item(ByVal flag As Modie) As Boolean
			Get
				Return (Modus And flag) <> 0
			End Get
			Set(ByVal value As Boolean)
				If value Then
					Modus = Modus Or flag
				Else
					' Clears the bits by masking with 255 minus the flag; for example Modus 5
					' (Edit plus ConfigDataConnectRelation) with flag 4 gives 5 And 251 = 1.
					Modus = CType(CByte(Modus And (255 - flag)), Modie)
				End If
			End Set
		End Property

		''' <summary>
		''' On attaching to a page the control takes over the context mode. The tab order is
		''' re-sorted only when the page actually changed. Detaching (Nothing) triggers neither.
		''' </summary>
		Public Overrides Property Owner As AppWorkspace.AppWorkspace.AppWorkspacePage
			Get
				Return MyBase.Owner
			End Get
			Set(ByVal value As AppWorkspace.AppWorkspace.AppWorkspacePage)
				Dim oldOwner = Owner
				MyBase.Owner = value
				If Owner IsNot Nothing Then
					Modus = Context.Modus
					If Owner IsNot oldOwner Then SortTabIndex()
				End If
			End Set
		End Property

		''' <summary>
		''' Returns Nothing while the control is not on a page, so callers check before use.
		''' </summary>
		Protected ReadOnly Property OwnerWorkspace As AppWorkspace.AppWorkspace
			Get
				If Owner IsNot Nothing Then Return Owner.AppWorkspace
				Return Nothing
			End Get
		End Property
#End Region

#Region "Selectable"
		''' <summary>
		''' Selection exists only in Edit mode, because any other request is masked to False. Losing
		''' selection with an active binding flushes the record.
		''' </summary>
		Public Overrides Property Selected As Boolean
			Get
				Return MyBase.Selected
			End Get
			Set(ByVal value As Boolean)
				Dim newValue = value AndAlso Edit
				If newValue = Selected Then Return
				MyBase.Selected = newValue
				If Not newValue And HasDataConnectRecordRelation Then Record.Flush()
			End Set
		End Property

#End Region

#Region "Focusable"
		Private _Focused As Boolean = False
		'Kann nur true sein, wenn nicht Edit
		Public Overridable Property Focused As Boolean
			Get
				Return _Focused
			End Get
			Set(ByVal value As Boolean)
				' Focus exists only outside Edit mode; the mirror image of the Selected rule.
				value = value AndAlso Not Edit
				If value = _Focused Then Return
				' Stores this control as the new or the old focus object before notifying others,
				' so that OnFocusChanged can later report both ends of the change.
				If SharedMemoryBoard IsNot Nothing Then
					SharedMemoryBoard(If(value, SharedMemoryItemNewFocusObject, SharedMemoryItemOldFocusObject)) = Me
				End If
				' Broadcasts to the page so every other control that receives it sets its own
				' Focused to False.
				If value Then SendMessageToObjects(ObjectMessageOtherObjFocused, Nothing, False)
				If value AndAlso Owner IsNot Nothing Then Owner.SelectPage(False)
				' Pending record changes are flushed while _Focused still holds the old value.
				If Not value And HasDataConnectRecordRelation Then Record.Flush()
				_Focused = value
				' Hook for derived classes; empty here.
				If Not value Then CheckLostFocusUndoAction()
				UpdateBackColor()
				If Focused Then
					' Remembers the column for later up and down moves. Vertical navigation sets
					' LockLastFocusControlLeft while it selects, so moving through a column does
					' not overwrite the remembered value.
					If Focused AndAlso Not [Global].LockLastFocusControlLeft AndAlso Not LastFocusControlLeft = Left Then
						LastFocusControlLeft = CInt(Left)
					End If
					ScrollIntoView()
					' Focuses the workspace so that following key presses reach
					' CheckNavigateByKey.
					If OwnerWorkspace IsNot Nothing Then OwnerWorkspace.Focus()
				Else
					CutAutoSyncLostSelection()
				End If
				' Gaining focus always raises the event. Losing focus raises it only when no new
				' focus object is pending, so a plain loss is reported once. A hand-over is left
				' to the control that gains focus, which raises it with both objects after its
				' broadcast.
				If value OrElse SharedMemoryBoard IsNot Nothing AndAlso SharedMemoryBoard(SharedMemoryItemNewFocusObject) Is Nothing Then
					OnFocusChanged()
				End If
			End Set
		End Property

		''' <summary>
		''' Bei "Shared" FocusableControls diente die LastFocusControlLeft als zweite Sortierkriterium nach Top
		''' Im Normalfall soll das Control mit dem selben Left wie die LastFocusControlLeft "tatsächlich" nach 
		''' oben rechts oder unten links navigieren, bei "Shared" Controls ist es aber sinnvoller, dass das zuletzt
		''' der Fokus bekommene Control immer genommen wird (für selben Left/Top)
		'''  ---> Die LastFocusControlLeft bleibt zwar unverändert, daür wird LockLastFocusControlLeft = True
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Protected Property LastFocusControlLeft As Integer
			Get
				' Kept on the shared board, so all controls using that board read one common
				' value; without an owner or board the result is 0.
				If Owner IsNot Nothing AndAlso SharedMemoryBoard IsNot Nothing Then
					Return CInt(SharedMemoryBoard(SharedMemoryItemLastFocusControlLeft))
				End If
				Return 0
			End Get
			Set(ByVal value As Integer)
				If SharedMemoryBoard IsNot Nothing Then
					SharedMemoryBoard(SharedMemoryItemLastFocusControlLeft) = value
				End If
			End Set
		End Property

		''' <summary>
		''' Shared palette for all instances; changing one of these does not recolor existing
		''' controls until they call UpdateBackColor.
		''' </summary>
		Private Shared _defaultBackColor As Color = Color.Yellow
		Private Shared _focusBackColor As Color = Color.LawnGreen
		Private Shared _needContentBackColor As Color = Color.Red
		Private Shared _needContentFocusBackColor As Color = Color.OrangeRed

		Public Shared Property DefaultBackColor As Color
			Get
				Return _defaultBackColor
			End Get
			Set(ByVal value As Color)
				If value <> DefaultBackColor Then _defaultBackColor = value
			End Set
		End Property

		Public Shared Property FocusBackColor As Color
			Get
				Return _focusBackColor
			End Get
			Set(ByVal value As Color)
				If value <> FocusBackColor Then _focusBackColor = value
			End Set
		End Property

		Public Shared Property NeedContentBackColor As Color
			Get
				Return _needContentBackColor
			End Get
			Set(ByVal value As Color)
				If value <> NeedContentBackColor Then _needContentBackColor = value
			End Set
		End Property

		Public Shared Property NeedContentFocusBackColor As Color
			Get
				Return _needContentFocusBackColor
			End Get
			Set(ByVal value As Color)
				If value <> NeedContentFocusBackColor Then _needContentFocusBackColor = value
			End Set
		End Property


#End Region
		Protected Enum Direction
			Up
			Down
		End Enum


#Region "GetImageRect"
		Public MustOverride ReadOnly Property HasDrawableContent As Boolean

#End Region

#Region "Core-Element"
		''' <summary>
		''' Shadows the base property with the narrower type. The cast throws if
		''' InitializeComponents received core data that is not a CoreSelectableControl.
		''' </summary>
		Public Shadows ReadOnly Property CoreData As CoreSelectableControl
			Get
				Return DirectCast(MyBase.CoreData, CoreSelectableControl)
			End Get
		End Property


#End Region

#Region "RenderObject"
		''' <summary>
		''' Called first by RenderObject; the data-connect combo overlay is drawn on top of what it
		''' renders.
		''' </summary>
		Public MustOverride Sub RenderObjectInternal(e As AppWorkspace.AppWorkspace.RenderEventArgs)

		Public MustOverride Sub RenderContent(ByVal context As OutputTasks.IRenderable, Optional ByVal content As DataConnect.IRecordContent = Nothing)

		Protected MustOverride ReadOnly Property UndoRedoItemOfDataConnectProperty As UndoRedo.IUndoRedoable

#End Region

#Region "Font"

		Private _ForeColor As Color = Color.Black
		Private _BackColor As Color = Color.White
		Private _Text As String = ""
		Private _skipForPrintAndExport As Boolean = False
		''' <summary>
		''' In the shown code this is only assigned by UpdateBackColor. Unlike ForeColor, it is not
		''' recorded for undo; a change only redraws.
		''' </summary>
		Protected Overridable Property BackColor As Color
			Get
				Return _BackColor
			End Get
			Set(value As Color)
				If value = BackColor Then Return
				_BackColor = value
				RedrawIfNecessary()
			End Set
		End Property

		''' <summary>
		''' Equal values return early, so neither an undo entry nor a redraw happens.
		''' </summary>
		Public Overridable Property ForeColor As Color
			Get
				Return _ForeColor
			End Get
			Set(ByVal value As Color)
				If _ForeColor = value Then Exit Property
				_ForeColor = value
				CheckForChanges(URItemForeColor, value)
				RedrawIfNecessary()
			End Set
		End Property

		''' <summary>
		''' Same pattern as ForeColor: unchanged text is ignored, and a change is recorded in the
		''' text undo item before redrawing.
		''' </summary>
		Public Overridable Property Text As String
			Get
				Return _Text
			End Get
			Set(ByVal value As String)
				If _Text = value Then Exit Property
				_Text = value
				CheckForChanges(URItemText, value)
				RedrawIfNecessary()
			End Set
		End Property

		''' <summary>
		''' Recorded for undo but not redrawn, because it does not affect the on-screen appearance.
		''' </summary>
		Public Property SkipForPrintAndExport As Boolean
			Get
				Return _skipForPrintAndExport
			End Get
			Set(ByVal value As Boolean)
				If _skipForPrintAndExport = value Then Return
				_skipForPrintAndExport = value
				CheckForChanges(URItemSkipForPrintOrExport, value)
			End Set
		End Property

		''' <summary>
		''' Returns its argument unchanged, but the Font setter still routes every new font through
		''' it.
		''' </summary>
		Public Shared Function ValidateFontToCompatible(ByVal source As Font) As Font
			Return source
		End Function

		''' <summary>
		''' Clipboard capabilities default to False here; derived controls that support content
		''' editing override these together with the matching operations below.
		''' </summary>
		Public Overridable ReadOnly Property CanCutContent As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overridable ReadOnly Property CanCopyContent As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overridable ReadOnly Property CanPasteContent As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overridable ReadOnly Property CanSelectAllContent As Boolean
			Get
				Return False
			End Get
		End Property

		''' <summary>
		''' No-op by default, like CopyContent, PasteContent and SelectAllContent.
		''' </summary>
		Public Overridable Sub CutContent()

		End Sub

		Public Overridable Sub CopyContent()

		End Sub

		Public Overridable Sub PasteContent()

		End Sub

		Public Overridable Sub SelectAllContent()

		End Sub


#End Region

#Region "DataConnect"
		Private _Record As DataConnect.IRecordContent
		''' <summary>
		''' The getter never returns Nothing: an unbound control gets FakeRecord.InstanceOf().
		''' HasDataConnectRecordRelation checks the field instead, so the fake record never counts
		''' as a binding. The setter moves the change subscription, records undo, and refreshes
		''' content unless an undo or redo replay is running.
		''' </summary>
		Public Property Record As DataConnect.IRecordContent
			Get
				If _Record Is Nothing Then Return DataConnect.FakeRecord.InstanceOf()
				Return _Record
			End Get
			Set(ByVal value As DataConnect.IRecordContent)
				' Unsubscribing from the previous record first stops its value changes from still
				' reaching this control.
				If _Record IsNot Nothing Then RemoveHandler _Record.RecordValueChanged, AddressOf Handle_DataConnectRecordChanged
				_Record = value
				CheckForChanges(URItemRecordContent, value)
				If _Record IsNot Nothing Then AddHandler _Record.RecordValueChanged, AddressOf Handle_DataConnectRecordChanged
				If HasDataConnectRecordRelation AndAlso Not URHelper.URItemChanging Then ExecuteDataConnectContentChanged()
			End Set
		End Property

		''' <summary>
		''' -1 means no column is bound; HasDataConnectRecordRelation requires a value of 0 or more.
		''' </summary>
		Private _DataConnectColumnIndex As Integer = -1
		''' <summary>
		''' The content refresh is skipped during undo replay (URItemChanging), and the auto-sync
		''' cut happens only after the undo items exist. This matters because LoadFromXMLInternal
		''' can set this value before InitializeUndoRedoInternal runs.
		''' </summary>
		Public Property DataConnectColumnIndex As Integer
			Get
				Return _DataConnectColumnIndex
			End Get
			Set(ByVal value As Integer)
				If DataConnectColumnIndex = value Then Exit Property
				_DataConnectColumnIndex = value
				CheckForChanges(URItemDataConnectMapping, value)
				If Not URHelper.URItemChanging Then ExecuteDataConnectContentChanged()
				If URItemText IsNot Nothing Then CutLostFocusAutoSyncUndoItem()
			End Set
		End Property

		''' <summary>
		''' Needs both a column and a real record; either one alone means unbound.
		''' </summary>
		Protected ReadOnly Property HasDataConnectRecordRelation As Boolean
			Get
				Return DataConnectColumnIndex > -1 AndAlso _Record IsNot Nothing
			End Get
		End Property

		Private _dataColumnName As String = ""
		''' <summary>
		''' There is no equality check, so every assignment reaches CheckForChanges, including ones
		''' with an unchanged value.
		''' </summary>
		Public Property DataColumnName As String
			Get
				Return _dataColumnName
			End Get
			Set(ByVal value As String)
				_dataColumnName = value
				CheckForChanges(URItemDataColumnName, value)
			End Set
		End Property

		''' <summary>
		''' Reads "" when unbound. Writes are dropped when unbound, and also while
		''' ExecuteDataConnectContentChanged is running, so a derived DataConnectContentChanged that
		''' updates its display through this property does not write the value back into the record.
		''' </summary>
		Protected Property DataConnectContent As String
			Get
				If HasDataConnectRecordRelation Then Return Record(DataConnectColumnIndex)
				Return ""
			End Get
			Set(ByVal value As String)
				If Not blockSetDataConnectContent AndAlso HasDataConnectRecordRelation Then Record(DataConnectColumnIndex) = value
			End Set
		End Property

		Private Sub Handle_DataConnectRecordChanged(ByVal sender As Object, ByVal e As DataConnect.RecordValueChangedEventArgs)
			' Ignores changes in other columns of the same record.
			If e.ColumnIndex = DataConnectColumnIndex Then ExecuteDataConnectContentChanged()
		End Sub

		Private blockSetDataConnectContent As Boolean = False
		''' <summary>
		''' Sets the guard read by the DataConnectContent setter around the hook call.
		''' </summary>
		Private Sub ExecuteDataConnectContentChanged()
			blockSetDataConnectContent = True
			DataConnectContentChanged()
			blockSetDataConnectContent = False
		End Sub
		''' <summary>
		''' Hook for derived classes to pull the bound value into their display; empty here.
		''' </summary>
		Protected Overridable Sub DataConnectContentChanged()

		End Sub

#End Region

#Region "Events"
		''' <summary>
		''' Moves the FontChanged subscription from the old workspace to the new one. If the font
		''' was following the workspace, it takes the new workspace font; the control also adopts
		''' the context mode. The follow flag is then recomputed against the new workspace.
		''' </summary>
		Protected Overrides Sub Object_AppWorkspaceChanged(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.AppWorkspacePage.AppWorkspaceChangedEventArgs)
			If e.OldAppWorkspace IsNot Nothing Then RemoveHandler e.OldAppWorkspace.FontChanged, AddressOf HandleAppWorkspaceFontChanged
			If e.NewAppWorkspace IsNot Nothing Then
				If fontByOwnerWorkspace Then Font = e.NewAppWorkspace.Font
				Modus = Context.Modus
				AddHandler e.NewAppWorkspace.FontChanged, AddressOf HandleAppWorkspaceFontChanged
			End If
			UpdateFontByOwnerWorkspace()
			MyBase.Object_AppWorkspaceChanged(sender, e)
		End Sub

		''' <summary>
		''' Each move or resize fires LocationChanged and SizeChanged, which would re-sort the tab
		''' order on every mouse step. Sorting is suspended until mouse up and then done once.
		''' </summary>
		Protected Overrides Sub InitializeMouseMove(ByVal e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
			SuspendSortTabIndex()
			MyBase.InitializeMouseMove(e)
		End Sub

		''' <summary>
		''' In ConfigDataConnectRelation mode, a click inside the combo rectangle opens the combo
		''' and consumes the event, and the base handler is not called. Otherwise, outside Edit
		''' mode, a click over the control focuses it and a click elsewhere clears its focus.
		''' </summary>
		Protected Overrides Sub Object_MouseDown(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
			If Me(Modie.ConfigDataConnectRelation) Then
				If MouseOverObj(e) And Not e.Handled Then
					EditDataConectRelation = True
					e.Handled = True
				End If
			Else
				If Not Edit Then Focused = MouseOverObj(e)
				MyBase.Object_MouseDown(sender, e)
			End If
		End Sub

		''' <summary>
		''' Redraws only the combo area, because RenderObject draws the overlay opaque (alpha 255)
		''' while hovered and translucent (185) otherwise.
		''' </summary>
		Protected Overrides Sub Object_MouseEnter(ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventArgs)
			If Me(Modie.ConfigDataConnectRelation) Then Redraw(New AppWorkspace.AppWorkspace.RedrawRect(GetComboBoxRect_DataConnect()), True)
			MyBase.Object_MouseEnter(e)
		End Sub

		''' <summary>
		''' Same partial redraw as on mouse enter, to restore the translucent overlay.
		''' </summary>
		Protected Overrides Sub Object_MouseLeave(ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventArgs)
			If Me(Modie.ConfigDataConnectRelation) Then Redraw(New AppWorkspace.AppWorkspace.RedrawRect(GetComboBoxRect_DataConnect()), True)
			MyBase.Object_MouseLeave(e)
		End Sub

		''' <summary>
		''' The base handles the drop first; then the tab-order sort deferred since
		''' InitializeMouseMove runs if one was requested.
		''' </summary>
		Protected Overrides Sub Object_MouseUp(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
			MyBase.Object_MouseUp(sender, e)
			ResumeSortTabIndex(True)
		End Sub

		''' <summary>
		''' When focused, arrow keys navigate, and global flags are raised around each move so the
		''' receiving control can tell which key caused it. Tab (focused or selected) and Return
		''' (focused only) move forward. Only Shift+Tab moves back; Modifiers must equal Shift
		''' exactly, so Ctrl+Shift+Tab and Shift+Return both move forward.
		''' </summary>
		Protected Overrides Sub CheckNavigateByKey(ByVal e As KeyEventArgs)
			If Not e.Handled AndAlso (Focused OrElse Selected) Then
				If Focused Then
					e.Handled = True
					Select Case e.KeyCode
						Case Keys.Up
							NavigateToObjUpMe()
						Case Keys.Down
							NavigateToObjDownMe()
						Case Keys.Left
							[Global].FlagSelectedByNavigateLeftKey = True
							NavigateObjBeforeMe()
							[Global].FlagSelectedByNavigateLeftKey = False
						Case Keys.Right
							[Global].FlagSelectedByNavigateRightKey = True
							NavigateObjAfterMe()
							[Global].FlagSelectedByNavigateRightKey = False
						Case Else
							e.Handled = False
					End Select
				End If
				If e.KeyCode = Keys.Tab OrElse Focused AndAlso e.KeyCode = Keys.Return Then
					[Global].FlagSelectedByTabKey = True
					If e.Modifiers = Keys.Shift AndAlso Not e.KeyCode = Keys.Return Then
						NavigateObjBeforeMe()
					Else
						NavigateObjAfterMe()
					End If
					[Global].FlagSelectedByTabKey = False
					e.Handled = True
				End If
			End If
		End Sub

		''' <summary>
		''' Only messages from other objects are handled, so this control's own broadcast does not
		''' undo its new focus or combo state.
		''' </summary>
		Protected Overrides Sub Object_Message(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.ObjMessageArgs)
			If e.Sender IsNot Me Then
				Select Case e.MsgKey
					Case ObjectMessageOtherObjFocused
						Focused = False
					Case ObjectMessageEditDataConectRelationItemChanged
						EditDataConectRelation = False
				End Select
			End If
			MyBase.Object_Message(sender, e)
		End Sub
#End Region

#Region "SharedMemoryBoard"
		''' <summary>
		''' Gibt den Schlüssel für das Objekt im SharedMemory an, welche vorher den Fokus hatte 
		''' </summary>
		''' <remarks></remarks>
		Protected Const SharedMemoryItemOldFocusObject As String = "OldFocusObject"
		''' <summary>
		''' Gibt den Schlüssel für das Objekt im SharedMemory an, welche vorher den Fokus erhalten soll 
		''' </summary>
		''' <remarks></remarks>
		Protected Const SharedMemoryItemNewFocusObject As String = "NewFocusObject"

		''' <summary>
		''' Shared, so one handler sees focus changes of all controls; the arguments carry both ends
		''' of the change.
		''' </summary>
		Public Shared Event FocusChanged(ByVal sender As Object, ByVal e As FocusChangedEventArgs)
		Public Class FocusChangedEventArgs
			Inherits EventArgs

			Public ReadOnly Property OldFocusObj As SelectableControlBase
			Public ReadOnly Property NewFocusObj As SelectableControlBase
			Public Sub New(Optional ByVal oldFocusObj As SelectableControlBase = Nothing, Optional ByVal newFocusObj As SelectableControlBase = Nothing)
				Me.OldFocusObj = oldFocusObj
				Me.NewFocusObj = newFocusObj
			End Sub
		End Class

		''' <summary>
		''' Reads both board slots, raises the event, and clears the slots so the next focus change
		''' starts from an empty state.
		''' </summary>
		Protected Overloads Sub OnFocusChanged()
			OnFocusChanged(CType(SharedMemoryBoard(SharedMemoryItemOldFocusObject), SelectableControlBase), CType(SharedMemoryBoard(SharedMemoryItemNewFocusObject), SelectableControlBase))
			SharedMemoryBoard(SharedMemoryItemOldFocusObject) = Nothing
			SharedMemoryBoard(SharedMemoryItemNewFocusObject) = Nothing
		End Sub

		Protected Overloads Sub OnFocusChanged(ByVal oldFocusObject As SelectableControlBase, ByVal newFocusObj As SelectableControlBase)
			RaiseEvent FocusChanged(Me, New FocusChangedEventArgs(oldFocusObject, newFocusObj))
		End Sub

#End Region

#Region "Font"

		''' <summary>
		''' One shared default instance for all controls; the getter falls back to
		''' Control.DefaultFont only if _Font is Nothing, which the setter never allows.
		''' </summary>
		Private Shared ReadOnly defaultFont As New Font("Arial", 10)
		Private _Font As Font = defaultFont
		''' <summary>
		''' True while the control's font equals its workspace font; only then do workspace font
		''' changes propagate to this control.
		''' </summary>
		Private fontByOwnerWorkspace As Boolean = False

		''' <summary>
		''' Rejects Nothing with an exception. A font that is the same object or Equals the current
		''' one counts as unchanged. The field update, undo record and HandleFontChanged run between
		''' OpenUndoContainer and CloseUndoContainer, so they are grouped in one undo container.
		''' </summary>
		Public Overridable Property Font As Font
			Get
				If _Font IsNot Nothing Then Return _Font
				Return Control.DefaultFont
			End Get
			Set(ByVal value As Font)
				If value Is Nothing Then Throw New ArgumentException("Die Font darf nicht Nothing sein. Direkte Erbung der Font wird nicht (mehr) unterstützt.")
				value = ValidateFontToCompatible(value)
				If value IsNot Font AndAlso Not value.Equals(Font) Then
					Dim oldFont = Font
					OpenUndoContainer(Nothing)
					_Font = value
					UpdateFontByOwnerWorkspace()
					CheckForChanges(URItemFont, value)
					HandleFontChanged(oldFont, Font)
					CloseUndoContainer()
				End If
			End Set
		End Property

		''' <summary>
		''' Creates a new Font on every access, so the caller owns the result.
		''' </summary>
		Protected ReadOnly Property ScaledFont(ByVal scaleFactorForFont As Single) As Font
			Get
				Return GetScaledFont(Font, scaleFactorForFont)
			End Get
		End Property

		''' <summary>
		''' For example, an Arial 10 control on a workspace whose font is Arial 10 follows later
		''' workspace font changes; after the user picks Arial 12 it stops following until the fonts
		''' match again.
		''' </summary>
		Private Sub UpdateFontByOwnerWorkspace()
			'Die "fontByOwnerWorkspace" merkt es sich nur beim Setzen der Font
			fontByOwnerWorkspace = _Font Is Nothing OrElse (OwnerWorkspace IsNot Nothing AndAlso Font.Equals(OwnerWorkspace.Font))
		End Sub

		Protected Overridable Sub HandleFontChanged(ByVal oldFont As Font, ByVal newFont As Font)
			RedrawIfNecessary()
		End Sub

		Private Sub HandleAppWorkspaceFontChanged(ByVal sender As Object, ByVal e As EventArgs)
			' Reassigning Font runs the full setter, including undo recording and
			' HandleFontChanged.
			If OwnerWorkspace IsNot Nothing AndAlso fontByOwnerWorkspace Then Font = OwnerWorkspace.Font
			UpdateFontByOwnerWorkspace()
		End Sub

		Public Overrides Sub LoadFromXML(ByVal source As AppWorkspace.SerXMLFileFormat)
			' Only script version "1.5" is accepted; other files must be converted first or this
			' throws a FileLoadException.
			If source.ScriptVersion <> "1.5" Then Throw New IO.FileLoadException("Die Scriptversion ist ungültig - bitte vorher mit ConvertFileToDefault aktualisieren")
			MyBase.LoadFromXML(source)
		End Sub

		Public Overrides Sub LoadFromXMLInternal(ByVal xmlHelperSource As AppWorkspace.SerXMLFileFormat)
			With xmlHelperSource
				' Optional elements are read only when present. Font and ForeColor are read
				' without a check, so those elements must exist.
				If .ContainsElement("CustomBackColor") Then Me.CustomNoThumbnailBackColor = .GetColor("CustomBackColor")
				' Files store the column index minus one, so a stored 2 loads as index 3;
				' SaveToXmlInternal writes the reverse.
				If .ContainsElement("DataConnectRelation") Then Me.DataConnectColumnIndex = .GetInteger("DataConnectRelation") + 1
				Me.Font = .GetFont("Font")
				Me.ForeColor = .GetColor("ForeColor")
				If .ContainsElement("DataColumnName") Then Me.DataColumnName = .GetString("DataColumnName")
				If .ContainsElement("SkipForPrintAndExport") Then Me.SkipForPrintAndExport = .GetBoolean("SkipForPrintAndExport")
			End With

			MyBase.LoadFromXMLInternal(xmlHelperSource)

			' Text is applied after the base load, and the move-back snapshot is taken afterwards,
			' so CanMoveBack is False right after loading.
			Me.Text = xmlHelperSource.GetString("Text")
			MoveBackableContent_Save()
		End Sub

		Public Overrides Sub SaveToXmlInternal(ByVal xmlHelperTarget As AppWorkspace.SerXMLFileFormat)
			' Same version check as on load, so only version "1.5" is ever written.
			If xmlHelperTarget.ScriptVersion <> "1.5" Then Throw New IO.FileLoadException("Die Scriptversion ist ungültig - bitte vorher mit ConvertFileToDefault aktualisieren")

			MyBase.SaveToXmlInternal(xmlHelperTarget)
			With xmlHelperTarget
				.SetColor("CustomBackColor", Me.CustomNoThumbnailBackColor)
				' An unbound column (-1) is not written at all, so loading leaves the default of
				' -1.
				If DataConnectColumnIndex > -1 Then .SetInteger("DataConnectRelation", DataConnectColumnIndex - 1)
				.SetFont("Font", Font)
				.SetColor("ForeColor", ForeColor)
				.SetString("Text", Text)
				If DataColumnName.Length > 0 Then .SetString("DataColumnName", DataColumnName)
				.SetBoolean("SkipForPrintAndExport", Me.SkipForPrintAndExport)
			End With
			' The text at save time becomes the point MoveBackableContent_MoveBack returns to.
			MoveBackableContent_Save()
		End Sub

		Protected _moveBackableContentText As String = ""

		''' <summary>
		''' True while the text differs from the last snapshot taken on load, on save or by an
		''' explicit MoveBackableContent_Save.
		''' </summary>
		Public Overridable ReadOnly Property CanMoveBack As Boolean
			Get
				Return _moveBackableContentText <> Text
			End Get
		End Property

		Public Overridable Sub MoveBackableContent_Save()
			_moveBackableContentText = Text
		End Sub
		''' <summary>
		''' Restores through the Text setter, so the move back is itself recorded for undo and
		''' redrawn.
		''' </summary>
		Public Overridable Sub MoveBackableContent_MoveBack()
			Text = _moveBackableContentText
		End Sub

		''' <summary>
		''' Always redraws here; derived controls can override it to skip unneeded redraws.
		''' </summary>
		Protected Overridable Sub RedrawIfNecessary(Optional ByVal redrawThumbnail As Boolean = True)
			Redraw(redrawThumbnail)
		End Sub


#End Region

#Region "RenderRectangle"
		Public Overrides Sub RenderSurroundingGrabStrip(e As AppWorkspace.AppWorkspace.RenderEventArgs)
			' Only selected controls show the dotted frame, and selection exists only in Edit
			' mode.
			If Not Selected Then Return
			RenderSurroundingGrapStripInternal(e, ScaledRect)
		End Sub

		Protected Const SelectionAlpha As Byte = 110
#End Region

		''' <summary>
		''' Draws the derived content first. In ConfigDataConnectRelation mode, and never on
		''' thumbnails, it then paints an imitation combo box along the control's top edge, with the
		''' caption of the currently mapped column.
		''' </summary>
		Public Overrides Sub RenderObject(ByVal e As AppWorkspace.AppWorkspace.RenderEventArgs)
			RenderObjectInternal(e)

			If Not Me(Modie.ConfigDataConnectRelation) OrElse e.IsThumbnail Then Return

			Dim alpha As Byte = If(FlagMouseOverObj, 255, 185)
			Dim oRect As RectangleF = GetScaledComboBoxRectDataConnect()
			' Three nested rectangles: the outer rectangle, one inset by 1 pixel, and one inset by
			' 2 pixels; for a 120 by 21 rectangle the inner one is 116 by 17.
			Dim innerRec As New RectangleF(oRect.Left + 2, oRect.Top + 2, oRect.Width - 4, oRect.Height - 4), border1 = [Global].RoundedRectanglePath(oRect, 2, False), border2 = [Global].RoundedRectanglePath(New RectangleF(oRect.Left + 1, oRect.Top + 1, oRect.Width - 2, oRect.Height - 2), 2, False)
			Dim innerPath = [Global].RoundedRectanglePath(innerRec, 2, False)
			' Two lines at 1 pixel above the vertical center, from 12 to 5 pixels left of the
			' right edge and down to a point 3.5 pixels further in; filled, they form the
			' drop-down arrow.
			Dim buttonArrow = New Drawing2D.GraphicsPath : buttonArrow.AddLine(oRect.Right - 12, oRect.Top + oRect.Height / 2 - 1, oRect.Right - 5, oRect.Top + oRect.Height / 2 - 1) : buttonArrow.AddLine(oRect.Right - 5, oRect.Top + oRect.Height / 2 - 1, oRect.Right - 8.5F, oRect.Top + oRect.Height / 2 + 3)
			' With the default alternate fill mode, filling two nested outlines paints only the
			' ring between them: border1 becomes the dark outer ring and border2 the light inner
			' ring, and the arrow is cut out of the gradient body.
			border1.AddPath(border2, False)
			border2.AddPath(innerPath, False)
			innerPath.AddPath(buttonArrow, False)

			Dim ColorBlend As New Drawing2D.ColorBlend, buttonBlend As New Drawing2D.Blend, buttonBrush = New Drawing2D.LinearGradientBrush(innerRec, Color.White, Color.Black, 90)
			buttonBlend.Factors = New Single() {0.0F, 0.33F, 0.66F, 1.0F}
			' Positions 0, 0.45, 0.45, 1 put a hard step at 45%: the first two colors blend over
			' the upper part and the last two over the rest, for a split-button look.
			buttonBlend.Positions = New Single() {0.0F, 0.45F, 0.45F, 1.0F}
			ColorBlend.Colors = {Color.FromArgb(alpha, 242, 242, 242), Color.FromArgb(alpha, 235, 235, 235), Color.FromArgb(alpha, 221, 221, 221), Color.FromArgb(alpha, 207, 207, 207)}
			ColorBlend.Positions = buttonBlend.Positions
			buttonBrush.InterpolationColors = ColorBlend

			' The combo rectangle is already computed in scaled coordinates.
			e.AutoScale = False
			e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
			Using fillBrush As New SolidBrush(Color.FromArgb(alpha, 112, 112, 112))
				e.Graphics.FillPath(fillBrush, border1)
			End Using
			e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
			Using fillBrush As New SolidBrush(Color.FromArgb(alpha, 252, 252, 252))
				e.Graphics.FillPath(fillBrush, border2)
			End Using
			e.Graphics.FillPath(buttonBrush, innerPath)
			Using fillBrush As New SolidBrush(Color.FromArgb(alpha, Color.Black))
				e.Graphics.FillPath(fillBrush, buttonArrow)
			End Using
			border1.Dispose() : border2.Dispose() : innerPath.Dispose() : buttonArrow.Dispose() : buttonBrush.Dispose()

			e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
			Dim itemText As String
			' Item index is the column index plus one. If the list is shorter, the caption falls
			' back to the first item, or to "" when the list is empty.
			If [Global].ControlDataConnectComboBox.Items.Count > DataConnectColumnIndex + 1 Then itemText = [Global].ControlDataConnectComboBox.Items(DataConnectColumnIndex + 1).ToString Else itemText = If([Global].ControlDataConnectComboBox.Items.Count > 0, [Global].ControlDataConnectComboBox.Items(0).ToString, "")

			' The transform's offset is added to the rectangle explicitly. The width leaves 22
			' pixels free for the arrow area.
			TextRenderer.DrawText(e.Graphics, itemText, [Global].ControlDataConnectComboBox.Font, New Rectangle(CInt(oRect.Left + 1 + e.Graphics.Transform.OffsetX), CInt(oRect.Top + 4 + e.Graphics.Transform.OffsetY), CInt(oRect.Width - 22), CInt(oRect.Height - 4)), [Global].ControlDataConnectComboBox.ForeColor, TextFormatFlags.Default)
			e.AutoRotate = True
		End Sub

		Protected Sub RenderSurroundingGrapStripInternal(ByVal e As AppWorkspace.AppWorkspace.RenderEventArgs, ByVal refRect As RectangleF)
			' The frame is pushed outward by GrabSize minus half of GrabRecSize on every side, so
			' it surrounds the grab handles.
			Dim grabEasing As Single = CSng(GrabSize - GrabRecSize / 2), borderPen = New Pen(Brushes.Black) With {.DashStyle = Drawing.Drawing2D.DashStyle.Dot}
			e.AutoScale = False
			e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.None
			e.Graphics.DrawRectangle(borderPen, refRect.Left - grabEasing, refRect.Top - grabEasing, refRect.Width + grabEasing * 2, refRect.Height + grabEasing * 2)
		End Sub

#Region "Navigation"
		''' <summary>
		''' Searches this page first for figures above this one. If there are none, it searches the
		''' pages via EachPage_FindBestObj. The remembered column is locked while the target is
		''' selected, so a series of up moves stays near the same Left. Returns True when a
		''' selectable target was found.
		''' </summary>
		Public Overridable Function NavigateToObjUpMe() As Boolean
			If Owner Is Nothing Then Return False
			Dim bestObj = GetBestObj(Owner.Objects.ToArray(), AddressOf TechnicalSuitability_SelectObj_TopOfMe, AddressOf IsBetter_MostBottomFocusControlLeft_ByPos, 1)
			If bestObj Is Nothing Then bestObj = EachPage_FindBestObj(AddressOf TechnicalSuitability_SelectObj, AddressOf IsBetter_MostBottomFocusControlLeft_ByPos, AddressOf NoLoopDecrement, AddressOf NoLoopDecrement, 1)
			If bestObj IsNot Nothing AndAlso TypeOf bestObj Is AppWorkspace.Objects.SelectableObject Then
				[Global].LockLastFocusControlLeft = True
				DirectCast(bestObj, AppWorkspace.Objects.SelectableObject).SelectMe()
				[Global].LockLastFocusControlLeft = False
				Return True
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Mirror image of NavigateToObjUpMe: candidates below, and among them the topmost one
		''' nearest the remembered column.
		''' </summary>
		Public Overridable Function NavigateToObjDownMe() As Boolean
			If Owner Is Nothing Then Return False
			Dim bestObj = GetBestObj(Owner.Objects.ToArray(), AddressOf TechnicalSuitability_SelectObj_BottomOfMe, AddressOf IsBetter_MostTopSelectControlLeft_ByPos, 1)
			If bestObj Is Nothing Then bestObj = EachPage_FindBestObj(AddressOf TechnicalSuitability_SelectObj, AddressOf IsBetter_MostTopSelectControlLeft_ByPos, AddressOf NoLoopIncrement, AddressOf NoLoopIncrement, 1)
			If bestObj IsNot Nothing AndAlso TypeOf bestObj Is AppWorkspace.Objects.SelectableObject Then
				[Global].LockLastFocusControlLeft = True
				DirectCast(bestObj, AppWorkspace.Objects.SelectableObject).SelectMe()
				[Global].LockLastFocusControlLeft = False
				Return True
			Else
				Return False
			End If
		End Function

		Protected Overrides Function TechnicalSuitability_SelectMe() As Boolean
			' Besides the base rule, an already focused control does not qualify. While any
			' control on the context shows missing content, only such controls qualify, so
			' navigation jumps between the fields still needing input.
			Return MyBase.TechnicalSuitability_SelectMe() AndAlso Not Focused AndAlso (Not Context.AnyControlShowNeedContent() OrElse TypeOf Me Is INeedContent AndAlso DirectCast(Me, INeedContent).NeedContent AndAlso DirectCast(Me, INeedContent).ShowNeedContent)
		End Function

		Protected Function TechnicalSuitability_SelectObj_TopOfMe(ByVal objToCheck As AppWorkspace.AppWorkspace.ISelectableObject) As Boolean
			Dim figure = TryCast(objToCheck, AppWorkspace.Objects.SelectableFigure)
			' A figure qualifies when ToleranzRel with tolerance 5 rates its Top as -1 against
			' this control's Top; the other direction uses 1.
			Return figure IsNot Nothing AndAlso TechnicalSuitability_SelectObj(objToCheck) AndAlso ToleranzRel(figure.Top, Top, 5) = -1
		End Function

		Protected Function TechnicalSuitability_SelectObj_BottomOfMe(ByVal objToCheck As AppWorkspace.AppWorkspace.ISelectableObject) As Boolean
			Dim figure = TryCast(objToCheck, AppWorkspace.Objects.SelectableFigure)
			Return figure IsNot Nothing AndAlso TechnicalSuitability_SelectObj(objToCheck) AndAlso ToleranzRel(figure.Top, Top, 5) = 1
		End Function

		Protected Function IsBetter_MostTopSelectControlLeft_ByPos(ByVal level As Byte, ByVal objToCheck As AppWorkspace.AppWorkspace.ISelectableObject, ByVal actualBestObj As AppWorkspace.AppWorkspace.ISelectableObject) As Boolean
			Dim checkObj As AppWorkspace.Objects.SelectableFigure = TryCast(objToCheck, SelectableControlBase)
			Dim bestObj As AppWorkspace.Objects.SelectableFigure = TryCast(actualBestObj, SelectableControlBase)
			Select Case level
				Case 1
					' Level 1 only. A candidate wins if there is no best object yet, if its Top
					' rates -1 against the best one, or if it is in the same row within the
					' tolerance and closer to the remembered column. With LastFocusControlLeft
					' 100, same-row candidates at Left 90 and 130 give 10 against 30, so 90 wins.
					Return bestObj Is Nothing OrElse ToleranzRel(checkObj.Top, bestObj.Top, 5) = -1 OrElse ToleranzRel(checkObj.Top, bestObj.Top, 5) = 0 AndAlso Abs(checkObj.Left - LastFocusControlLeft) < Abs(bestObj.Left - LastFocusControlLeft)
			End Select
			Return False
		End Function

		Protected Function IsBetter_MostBottomFocusControlLeft_ByPos(ByVal level As Byte, ByVal objToCheck As AppWorkspace.AppWorkspace.ISelectableObject, ByVal actualBestObj As AppWorkspace.AppWorkspace.ISelectableObject) As Boolean
			Dim checkObj As AppWorkspace.Objects.SelectableFigure = TryCast(objToCheck, SelectableControlBase)
			Dim bestObj As AppWorkspace.Objects.SelectableFigure = TryCast(actualBestObj, SelectableControlBase)
			Select Case level
				Case 1
					' The same rule with the vertical order reversed (1 instead of -1), so when
					' moving up the nearest row above wins.
					Return bestObj Is Nothing OrElse ToleranzRel(checkObj.Top, bestObj.Top, 5) = 1 OrElse ToleranzRel(checkObj.Top, bestObj.Top, 5) = 0 AndAlso Abs(checkObj.Left - LastFocusControlLeft) < Abs(bestObj.Left - LastFocusControlLeft)
			End Select
			Return False
		End Function

		''' <summary>
		''' Shared, so a drag on any control suspends tab sorting for all instances; requests made
		''' during the suspension are collapsed into one flag.
		''' </summary>
		Private Shared _flagSortTabIndexSuspended As Boolean = False
		Private Shared _flagSortTabIndexAfterResume As Boolean = False

		Private Shared Sub SuspendSortTabIndex()
			_flagSortTabIndexSuspended = True
		End Sub

		''' <summary>
		''' Sorts once, and only if a request was recorded. Passing False drops the recorded
		''' request, and the pending flag is cleared either way.
		''' </summary>
		Private Sub ResumeSortTabIndex(Optional ByVal sortIfNecessary As Boolean = True)
			If _flagSortTabIndexSuspended Then
				_flagSortTabIndexSuspended = False
				If _flagSortTabIndexAfterResume AndAlso sortIfNecessary Then SortTabIndex()
				_flagSortTabIndexAfterResume = False
			End If
		End Sub

		''' <summary>
		''' While suspended it only records the request; otherwise it re-sorts across every page of
		''' the workspace.
		''' </summary>
		Private Sub SortTabIndex()
			If _flagSortTabIndexSuspended Then
				_flagSortTabIndexAfterResume = True
			ElseIf OwnerWorkspace IsNot Nothing Then
				[Global].SortTabIndex(OwnerWorkspace.Pages)
			End If
		End Sub

		Public Overrides Sub SelectMe()
			' In Edit mode selection means layout selection; otherwise it means taking focus.
			If Edit Then
				MyBase.SelectMe()
			Else
				Focused = True
			End If
		End Sub
#End Region

		'See AppWorkspacePage.GetAction(), Übergibt Action-Prioritäten und Sondercursor je Rotationswinkel
		Public Overrides Function GetAction(ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventArgs) As AppWorkspace.AppWorkspace.SelObjAction
			' In config mode the control offers no action, with a default cursor at high priority
			' and a hit only over the combo area. In Edit mode the base decides. Otherwise it
			' reports no action at the lowest cursor priority.
			If Me(Modie.ConfigDataConnectRelation) Then
				Return New AppWorkspace.AppWorkspace.SelObjAction(Me, AppWorkspace.AppWorkspace.Action.None, Cursors.Default, AppWorkspace.AppWorkspace.CursorPriority.High, MouseOverObj(e), False)
			ElseIf Edit Then
				Return MyBase.GetAction(e)
			Else 'Nur Text-Edit
				Return New AppWorkspace.AppWorkspace.SelObjAction(Me, AppWorkspace.AppWorkspace.Action.None, Cursors.Default, AppWorkspace.AppWorkspace.CursorPriority.Lowest, True, True)
			End If
		End Function

		Protected Overrides Function MouseOverObj(ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventBase) As Boolean
			' In config mode the hit area is the combo rectangle, which is at least 100 units wide
			' and can therefore reach beyond a narrow control.
			If Me(Modie.ConfigDataConnectRelation) Then
				Return GetScaledComboBoxRectDataConnect().Contains(e.RotatedScaledLocation.X, e.RotatedScaledLocation.Y)
			Else
				Return MyBase.MouseOverObj(e)
			End If
		End Function

		''' <summary>
		''' Splits text into the lines a borderless multiline edit box of the given font and size
		''' would show. It fills one hidden shared TextBoxEx with each source line and reads the
		''' inserted soft breaks back. The text must not be Nothing, since Replace is called on it.
		''' </summary>
		Public Shared Function GetRichTbLines(ByVal text As String, ByVal font As Font, ByVal richTbSize As Size) As String()
			Dim result As New ArrayList

			' Created once and then reused for every call; only the font and size are updated each
			' time.
			If _getLineHelperTb Is Nothing Then _getLineHelperTb = New TextBoxEx With {.Multiline = True, .BorderStyle = System.Windows.Forms.BorderStyle.None, .AcceptsTab = True}
			_getLineHelperTb.Font = font
			_getLineHelperTb.Size = richTbSize

Main:		result.Clear()
			Dim posInString = 0
			text = text.Replace(vbCr, "")
			For Each line In text.Split(CChar(vbLf))
				_getLineHelperTb.Text = line
				' Sends EmFmtlines (Win32 EM_FMTLINES) with wParam 1. The edit
				' box inserts soft line breaks where it wraps, and this reads them back as
				' separate lines.
				NativeMethods.SendMessage(_getLineHelperTb.Handle, EmFmtlines, 1, 0)
				' Carriage returns are removed, so both hard and soft breaks split on line feed
				' alone.
				Dim lineSplit = _getLineHelperTb.Text.Replace(vbCr, "").Split(CChar(vbLf))
				For lineIndex = 0 To lineSplit.Length - 1
					' A wrapped continuation that starts with whitespace means the box kept spaces
					' at the break. Those spaces are deleted from the source text and the whole
					' split restarts. For example, a continuation " cd" of length 3 trims to "cd",
					' so one character is removed at posInString. Each restart shortens the text,
					' so the loop ends.
					If lineIndex > 0 Then
						Dim trimedLine = lineSplit(lineIndex).TrimStart
						If trimedLine.Length <> lineSplit(lineIndex).Length Then
							text = text.Substring(0, posInString) & text.Substring(posInString + (lineSplit(lineIndex).Length - trimedLine.Length))
							GoTo Main
						End If
					End If
					' Counts source characters already consumed, so a removal cuts at the right
					' place.
					posInString += lineSplit(lineIndex).Length
				Next
				result.AddRange(lineSplit)
				' Accounts for the line feed that Split removed between source lines.
				posInString += 1
			Next

			Return DirectCast(result.ToArray(GetType(String)), String())
		End Function
		''' <summary>
		''' Returns a font whose GDI+ measured width matches the GDI width of gdiFont. A fixed
		''' sample sentence is measured both ways and the size scaled by the ratio; for example, GDI
		''' 600 and GDI+ 650 at size 10 give about 9.23.
		''' </summary>
		Protected Shared Function GetNearestGdiPlusFont(ByVal gdiPlusMeasureStringFunc As Func(Of String, Font, SizeF), ByVal gdiFont As Font) As Font
			'Finde heraus wie breit die Zeile mit GDIPlus gerendert wird in AppWorkspace
			Dim width = TextRenderer.MeasureText("Zwölf Boxkämpfer jagen Viktor quer über den großen Sylter Deich. Welch fieser Katzentyp quält da süße Vögel bloß zum Jux? Mein Text.", gdiFont).Width
			Dim fontWidth = gdiPlusMeasureStringFunc.Invoke("Zwölf Boxkämpfer jagen Viktor quer über den großen Sylter Deich. Welch fieser Katzentyp quält da süße Vögel bloß zum Jux? Mein Text.", gdiFont).Width

			Dim internalFont As New Font(gdiFont.FontFamily, gdiFont.Size * CType(width / fontWidth, Single), gdiFont.Style, gdiFont.Unit, gdiFont.GdiCharSet, gdiFont.GdiVerticalFont)
			Return internalFont
		End Function

		''' <summary>
		''' Position and width are scaled by ScaleFactor, but the height is the combo box's actual
		''' pixel height, so the overlay always matches the real control.
		''' </summary>
		Protected Function GetScaledComboBoxRectDataConnect() As RectangleF
			Dim oRec As Rectangle = GetComboBoxRect_DataConnect()
			Return New RectangleF(oRec.Left * ScaleFactor, oRec.Top * ScaleFactor, oRec.Width * ScaleFactor, [Global].ControlDataConnectComboBox.Height)
		End Function

		Protected Function GetComboBoxRect_DataConnect() As Rectangle
			' Height is the combo height divided by ScaleFactor, so scaling it back gives about
			' the combo height. With ScaleFactor 2 and height 21, CInt(10.5) rounds to even and
			' gives 10.
			Dim oRec As New Rectangle(CInt(Rect.Left), CInt(Rect.Top), CInt(Math.Max(Rect.Width, 100)), CInt([Global].ControlDataConnectComboBox.Height / ScaleFactor))
			Return oRec
		End Function

		Protected Overrides Sub InitializeSharedMemoryBoard()
			' Keys are added only when absent, because the board is shared and another control may
			' already have created them.
			If Not SharedMemoryBoard.Contains(SharedMemoryItemLastFocusControlLeft) Then SharedMemoryBoard.Add(SharedMemoryItemLastFocusControlLeft, 0)
			If Not SharedMemoryBoard.Contains(SharedMemoryItemOldFocusObject) Then SharedMemoryBoard.Add(SharedMemoryItemOldFocusObject, Nothing)
			If Not SharedMemoryBoard.Contains(SharedMemoryItemNewFocusObject) Then SharedMemoryBoard.Add(SharedMemoryItemNewFocusObject, Nothing)
			MyBase.InitializeSharedMemoryBoard()
		End Sub

#Region "UndoRedo"
		''' <summary>
		''' Undo items for the properties below; each setter reports changes through CheckForChanges
		''' with its matching item.
		''' </summary>
		Protected URItemDataConnectMapping As UndoRedo.IUndoItem(Of Integer)
		Protected URItemDataColumnName As UndoRedo.IUndoItem(Of String)
		Protected URItemRecordContent As UndoRedo.IUndoItem(Of DataConnect.IRecordContent)
		Protected URItemFont As UndoRedo.IUndoItem(Of Font)
		Protected URItemForeColor As UndoRedo.IUndoItem(Of Color)
		Protected URItemText As UndoRedo.IUndoItem(Of String)
		Protected URItemSkipForPrintOrExport As UndoRedo.IUndoItem(Of Boolean)

		Protected Overrides Sub InitializeUndoRedoInternal()
			With URHelper
				' Each item gets the current value as start, a title, a setter the undo system
				' calls to apply a value, and a category. Record and Text belong to the frontend
				' category and the rest to the backend category.
				URItemDataConnectMapping = .CreateURProperty(DataConnectColumnIndex, "DataConnect Verknüpfung", Sub(newVal) DataConnectColumnIndex = newVal, {Context.UndoCategory_BackendChange}, False, False, True)
				URItemDataColumnName = .CreateURProperty(DataColumnName, "Datenbank Verknüpfung", Sub(newVal) DataColumnName = newVal, {Context.UndoCategory_BackendChange}, False, False, True)

				' The replay setter skips assignment when the record instance is unchanged, which
				' avoids re-subscribing and refreshing for nothing.
				URItemRecordContent = .CreateURProperty(Record, "Datensatz", Sub(newVal) If newVal IsNot Record Then Record = newVal, {Context.UndoCategory_FontendChange}, True, False, False)
				URItemFont = .CreateURProperty(Font, "Schrift", Sub(newVal) Font = newVal, {Context.UndoCategory_BackendChange}, False, False, True)
				URItemForeColor = .CreateURProperty(ForeColor, "Textfarbe", Sub(newVal) ForeColor = newVal, {Context.UndoCategory_BackendChange}, False, False, True)
				URItemText = .CreateURProperty(Text, "Text", Sub(newVal) Text = newVal, {Context.UndoCategory_FontendChange}, True, False, True)
				URItemSkipForPrintOrExport = .CreateURProperty(SkipForPrintAndExport, "Überspringen beim Druck/Export", Sub(newVal) SkipForPrintAndExport = newVal, {Context.UndoCategory_BackendChange}, False, False, True)
			End With
			MyBase.InitializeUndoRedoInternal()
		End Sub

		Protected Overrides Function CheckForChanges(Of T)(ByVal item As UndoRedo.IUndoItem(Of T), ByVal value As T, Optional ByVal alternateTitle As String = Nothing) As Boolean
			' Minimum and maximum size changes are never recorded for these controls; False is
			' returned for them.
			If item Is URItemMinimumSize OrElse item Is URItemMaximumSize Then Return False
			Return MyBase.CheckForChanges(item, value, alternateTitle)
		End Function

		''' <summary>
		''' Hook called by the Focused setter on focus loss; empty here.
		''' </summary>
		Public Overridable Sub CheckLostFocusUndoAction()

		End Sub

		Public Sub CutLostFocusAutoSyncUndoItem()
			CutAutoSyncLostSelection()
		End Sub

		Protected Overrides Sub CutAutoSyncLostSelection()
			MyBase.CutAutoSyncLostSelection()
			' Besides the base cut, the record-content item is cut too, so later record changes
			' start a new undo entry.
			URItemRecordContent.CutAutoSyncValue()
		End Sub

		Protected ReadOnly Property SnapingActivated As Boolean
			Get
				' Holding Shift switches snapping off.
				Return (Control.ModifierKeys And Keys.Shift) = 0
			End Get
		End Property

		Public Shared Property ContentOverflowBackColor As Color = Color.OrangeRed

		''' <summary>
		''' ByRef lets the evaluating lambda zero an offset in place.
		''' </summary>
		Private Delegate Sub EvaluationMethod(ByRef val As Single)

		Protected Overrides Function GetSnaping(ByVal idea As AppWorkspace.Objects.SelectableObject.CoreBase, ByVal rotatedAction As AppWorkspace.AppWorkspace.Action, Optional actionRaisedByKey As Boolean = False) As AppWorkspace.Objects.SelectableObject.CoreBase
			' Snap distance is 5 screen pixels expressed in document units; at ScaleFactor 2 that
			' is 2.5.
			Dim bor As Single = 5 / ScaleFactor
			idea = MyBase.GetSnaping(idea, rotatedAction, actionRaisedByKey)
			' Applies only to mouse-driven changes with Shift not held, and only when there is no
			' mouse-down state or the rotate point has moved since mouse down.
			If Not actionRaisedByKey AndAlso SnapingActivated AndAlso (Me.MouseDownCoreData Is Nothing OrElse idea.RotatePoint <> MouseDownCoreData.RotatePoint) Then
				' Each "All" resize also moves an adjacent edge: TopAll moves left and top,
				' RightAll top and right, BottomAll right and bottom, LeftAll bottom and left.
				Dim moveLeft = rotatedAction = AppWorkspace.AppWorkspace.Action.MoveAll OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeLeftAll OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeLeftLine OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeTopAll
				Dim moveTop = rotatedAction = AppWorkspace.AppWorkspace.Action.MoveAll OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeTopAll OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeTopLine OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeRightAll
				Dim moveRight = rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeRightAll OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeRightLine OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeBottomAll
				Dim moveBottom = rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeBottomAll OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeBottomLine OrElse rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeLeftAll
				If moveLeft OrElse moveTop OrElse moveRight OrElse moveBottom Then
					' Starting one unit beyond the threshold means an edge without a close match
					' is later discarded.
					Dim optMoveLeft As Single = bor + 1 : Dim optMoveTop As Single = optMoveLeft : Dim optMoveRight As Single = optMoveLeft : Dim optMoveBottom As Single = optMoveLeft

					Dim actRect = GetSnapingRec(DirectCast(idea, AppWorkspace.Objects.SelectableFigure.CoreFigure).Rect)
					Dim returnRect = DirectCast(idea, AppWorkspace.Objects.SelectableFigure.CoreFigure).Rect
					For Each obj As AppWorkspace.AppWorkspace.ISelectableObject In Owner.Objects
						' Each unselected other figure is compared edge against edge of the same
						' kind (left with left and so on), keeping the smallest absolute offset
						' per edge.
						If TypeOf obj Is AppWorkspace.Objects.SelectableFigure AndAlso obj IsNot Me AndAlso Not obj.Selected Then
							Dim rec = DirectCast(obj, AppWorkspace.Objects.SelectableFigure).SnapingRect

							If moveLeft Then optMoveLeft = MinDiff(optMoveLeft, rec.Left - actRect.Left)
							If moveTop Then optMoveTop = MinDiff(optMoveTop, rec.Top - actRect.Top)
							If moveRight Then optMoveRight = MinDiff(optMoveRight, rec.Right - actRect.Right)
							If moveBottom Then optMoveBottom = MinDiff(optMoveBottom, rec.Bottom - actRect.Bottom)
						End If
					Next

					' A move may not change the size, so the nearer of the left or right match
					' drives the horizontal shift, and the same holds vertically.
					If rotatedAction = AppWorkspace.AppWorkspace.Action.MoveAll Then
						optMoveLeft = MinDiff(optMoveLeft, optMoveRight)
						optMoveTop = MinDiff(optMoveTop, optMoveBottom)
						optMoveRight = 0 : optMoveBottom = 0
					End If
					' Offsets beyond the snap distance are discarded, leaving only real snaps.
					Dim evaluate As EvaluationMethod = Sub(ByRef val As Single) If Abs(val) > bor Then val = 0
					evaluate.Invoke(optMoveLeft)
					evaluate.Invoke(optMoveTop)
					evaluate.Invoke(optMoveRight)
					evaluate.Invoke(optMoveBottom)
					' Converts edge shifts into size changes: if the left edge snaps by +2 and the
					' right by -1, Left grows by 2 and the width by -3, so the right edge ends 1
					' unit further left.
					If rotatedAction <> AppWorkspace.AppWorkspace.Action.MoveAll Then
						'Ränder ==> Größe
						optMoveRight -= optMoveLeft : optMoveBottom -= optMoveTop
					End If
					' Offsets measured on the snapping rectangle are applied to the unsnapped
					' rectangle.
					DirectCast(idea, AppWorkspace.Objects.SelectableFigure.CoreFigure).Rect = New RectangleF(returnRect.Left + optMoveLeft, returnRect.Top + optMoveTop, returnRect.Width + optMoveRight, returnRect.Height + optMoveBottom)
				End If
			End If

			Return idea
		End Function

		Private Shared Function MinDiff(ByVal a As Single, ByVal b As Single) As Single
			' Returns whichever value has the smaller magnitude, preferring a on ties; for
			' example, MinDiff(3, -2) gives -2.
			Return IIf(Abs(a) <= Abs(b), a, b)
		End Function


		Public Overrides Sub ScrollIntoView()
			' Outside Edit mode the owner page scrolls to the control's rectangle, passing 20.
			If Edit Then MyBase.ScrollIntoView() Else Owner.ScrollIntoView(New AppWorkspace.AppWorkspace.RedrawRect(Rect), 20)
		End Sub

#End Region

		Protected Sub UpdateBackColor()
			BackColor = GetBackColor(False)
		End Sub

		''' <summary>
		''' Priority order: a custom color (live view only), then missing content (with a focused
		''' variant), then overflow, then focus or default. A focused control that needs content
		''' gets NeedContentFocusBackColor. Thumbnails never use the focused variants.
		''' </summary>
		Protected Overridable Function GetBackColor(ByVal forThumbnail As Boolean) As Color
			Dim needContent As Boolean = TypeOf Me Is INeedContent AndAlso DirectCast(Me, INeedContent).NeedContent AndAlso DirectCast(Me, INeedContent).ShowNeedContent
			Dim contentOverflow As Boolean = TypeOf Me Is ICanCheckOverflow AndAlso DirectCast(Me, ICanCheckOverflow).DisplayAndCheckOverflow AndAlso DirectCast(Me, ICanCheckOverflow).IsOverflow()
			Dim isSelected = (Focused OrElse EditValue) AndAlso Not forThumbnail

			If Not forThumbnail AndAlso Not CustomNoThumbnailBackColor.ToArgb = Color.Transparent.ToArgb Then Return CustomNoThumbnailBackColor
			If needContent Then Return If(isSelected, NeedContentFocusBackColor, NeedContentBackColor)
			If contentOverflow Then Return ContentOverflowBackColor
			Return If(isSelected, FocusBackColor, DefaultBackColor)
		End Function

		Protected Shared Function GetScaledFont(ByVal originalFont As Font, ByVal scaleFactor As Single) As Font
			' Creates a new Font, so the caller owns the result.
			Return New Font(originalFont.FontFamily, originalFont.Size * scaleFactor, originalFont.Style, originalFont.Unit, originalFont.GdiCharSet, originalFont.GdiVerticalFont)
		End Function

		''' <summary>
		''' TextBox used only by GetRichTbLines; it re-applies zero left and right margins after
		''' each message routed to WmSetFont, so measured breaks are computed without inner margins.
		''' </summary>
		Private Class TextBoxEx
			Inherits TextBox

			Private Const MarginLeft As Integer = 0
			Private Const MaringRight As Integer = 0


			Private Const EcLeftmargin As Integer = &H1
			Private Const EcRightmargin As Integer = &H2
			Private Const EmGetmargins As Integer = &HD4
			Private Const EmSetmargins As Integer = &HD3

			Public Sub New()

			End Sub

			Protected Overrides Sub WndProc(ByRef m As Message)
				Select Case m.Msg
					Case &H30
						WmSetFont(m)
					Case Else
						MyBase.WndProc(m)
				End Select
			End Sub

			Private Sub WmSetFont(ByRef m As Message)
				' The base handles the message first, and the margins are set afterwards.
				MyBase.WndProc(m)
				Me.SendMessage(EmSetmargins, EcLeftmargin Or EcRightmargin, Me.MakeDWord(CShort(MarginLeft), CShort(MaringRight)))
			End Sub

			Public Function MakeDWord(ByRef wHi As Short, ByRef wLo As Short) As Integer
				' Packs wHi into the high word and wLo into the low word. When wHi has its top bit
				' set, the sign bit is added separately, avoiding an overflow of wHi times
				' &H10000. Both zero gives 0.
				If ((wHi And &H8000) = &H8000) Then Return CInt((((CShort(wHi And &H7FFF)) * CInt(&H10000)) Or (wLo And &HFFFF)) Or &H80000000) Else Return (wHi * &H10000 + wLo)
			End Function

			Friend Function SendMessage(ByVal msg As Integer, ByVal wparam As Integer, ByVal lparam As Integer) As IntPtr
				' HandleRef keeps this box reachable for the duration of the native call.
				Return NativeMethods.SendMessage(New System.Runtime.InteropServices.HandleRef(Me, Me.Handle), CUInt(msg), CType(wparam, IntPtr), CType(lparam, IntPtr))
			End Function
		End Class
		Private Shared _getLineHelperTb As TextBoxEx
		Private Const EmFmtlines As Integer = &HC8

		''' <summary>
		''' Repräsentiert ein Objekt für SelectableControlBase Child-Elemente
		''' </summary>
		''' <remarks></remarks>
		Public Class CoreSelectableControl
			Inherits AppWorkspace.Objects.SelRectangle.CoreRectangle
			''' <summary>
			''' Defaults to False, so any real angle change throws; when True, only multiples of 90
			''' are accepted.
			''' </summary>
			Public Property CanHandle90DgreesAngle As Boolean = False
			Public Overrides Property Angle As Single
				Get
					Return MyBase.Angle
				End Get
				Set(ByVal value As Single)
					' Assigning the current angle returns before the checks, so that case never
					' throws.
					If value = Angle Then Exit Property
					If Not CanHandle90DgreesAngle Then Throw New ArgumentException("Der Angle kann für ein SelectableControl nicht verändert werden")
					' Not binds more loosely than =, so this tests that value Mod 90 differs from
					' 0; 180 and -90 pass, 45 throws.
					If Not value Mod 90 = 0 Then Throw New ArgumentException("Es sind nur Winkle in 90 Grad Schritten erlaubt")
					MyBase.Angle = value
				End Set
			End Property

			''' <summary>
			''' Optional transform applied to every Rect assignment after construction.
			''' </summary>
			Protected ValidateRect As Func(Of RectangleF, RectangleF)
			Public Sub New()
				Me.New(Nothing, Nothing)
			End Sub
			Public Sub New(ByVal rect As RectangleF)
				Me.New(rect, Nothing)
			End Sub
			Public Sub New(ByVal rect As RectangleF, validateRect As Func(Of RectangleF, RectangleF))
				' CanHandle90DgreesAngle is still False here, so this succeeds only because it
				' assigns the value the base already holds.
				Angle = 0
				' An empty RectangleF is skipped and the base default kept; validateRect is stored
				' afterwards, so the initial rect is not passed through it.
				If rect <> Nothing Then Me.Rect = rect
				Me.ValidateRect = validateRect
			End Sub

			Public Overloads Overrides Property Rect As RectangleF
				Get
					Return MyBase.Rect
				End Get
				Set(ByVal value As RectangleF)
					If ValidateRect IsNot Nothing Then value = ValidateRect(value)
					MyBase.Rect = value
				End Set
			End Property

			Protected Overrides Sub CloneValuesInternal(ByVal Other As AppWorkspace.Objects.SelectableObject.CoreBase)
				' Copied before the base copies the remaining values.
				CanHandle90DgreesAngle = DirectCast(Other, CoreSelectableControl).CanHandle90DgreesAngle
				MyBase.CloneValuesInternal(Other)
			End Sub
		End Class

		''' <summary>
		''' Bit flags kept in one byte and combined with Or; the indexer clears them with a 255
		''' mask.
		''' </summary>
		Public Enum Modie As Byte
			[Default] = 0
			Edit = 1
			Zoom = 2
			ConfigDataConnectRelation = 4
			SplitTb = 8
		End Enum

	End Class

End Namespace
