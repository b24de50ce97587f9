' A selectable checkbox control for workspace pages: it holds a Boolean checked state, toggles it
' from the keyboard, the mouse, a double-click or the context menu, and keeps it matched to a
' data-connect text value. Setting Checked opens an undo container, writes a matching positive or
' negative word to the data connection, and redraws. Incoming data-connect text maps back through
' the lower-case positive word list. Rendering caches nested rectangle paths keyed on the checkbox
' rectangle, and RenderContent draws the cross either from Checked or from a record column. A
' saved snapshot of Checked lets the control move back.
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Common.Draw

Namespace Gui_FP.Gui.SelControls.Controls
	<DebuggerDisplay("SelCheckbox Rect={Rect} Checked={Checked}")>
	Public Class SelCheckBox
		Inherits SelectableControlBase
	
#Region "Constructors"

		''' <summary>
		''' Passing Nothing for the rectangle gives a default RectangleF, so the control starts at
		''' the origin; its size comes from GetPreferedSize.
		''' </summary>
		Public Sub New()
			Me.New(Nothing, Nothing, True)
		End Sub
		Public Sub New(rect As RectangleF)
			Me.New(Nothing, rect, True)
		End Sub

		''' <summary>
		''' The resize function always replaces the requested size with GetPreferedSize, so the
		''' control stays 19x19 whatever size it is given. MoveBackableContent_Save then snapshots
		''' the initial state. When initializeComponents is False, none of this runs here.
		''' </summary>
		Protected Sub New(owner As AppWorkspace.AppWorkspace.AppWorkspacePage, rect As RectangleF, Optional initializeComponents As Boolean = True)
			MyBase.New()
			If initializeComponents Then
				Me.InitializeComponents(owner, New CoreSelectableControl(New RectangleF(rect.Location, GetPreferedSize()),
																	  Function(rectToCheck) _
																	  New RectangleF(rectToCheck.Location, GetPreferedSize())), AppWorkspace.AppWorkspace.DrawPriority.Level3)
				MoveBackableContent_Save()
			End If
		End Sub
		Protected Overrides Sub InitializeComponents(owner As AppWorkspace.AppWorkspace.AppWorkspacePage, coreData As AppWorkspace.Objects.SelectableObject.CoreBase, drawLevel As AppWorkspace.AppWorkspace.DrawPriority)
			MyBase.InitializeComponents(owner, coreData, drawLevel)
		End Sub

		''' <summary>
		''' Frees the cached brushes and the paths before the base class disposes.
		''' </summary>
		Protected Overrides Sub Dispose(disposing As Boolean)
			myBrushes.Dispose()
			lastUsedCheckBoxPaths.Dispose()
			MyBase.Dispose(disposing)
		End Sub

#End Region

#Region "Properties: DataRelated"

		Private _Checked As Boolean = False

		''' <summary>
		''' The equality check turns a repeated set of the same value into a no-op, so it creates no
		''' undo entry and no redraw.
		''' </summary>
		Public Property Checked As Boolean
			Get
				Return _Checked
			End Get
			Set(value As Boolean)
				If value <> Checked Then

					_Checked = value
					OpenUndoContainer(NameChecked)
					Me.CheckForChanges(URItemChecked, value)

					If HasDataConnectRecordRelation Then
						' Looks for the current text in both word lists so the new value keeps the
						' same vocabulary. Each lower-case word appears in only one list, so
						' Math.Max picks whichever index was found. Example: "Nein" gives index 2,
						' so checking writes "Ja". Empty text gives index 5, so checking writes
						' "X". Unknown text gives -1, which falls back to index 0
						' ("WAHR"/"FALSCH").
						Dim indexOfDcContent = Math.Max(System.Array.IndexOf(SelCheckBox.DcValPositiveLower, Me.DataConnectContent.ToLower()),
														System.Array.IndexOf(SelCheckBox.DcValNegativeLower, Me.DataConnectContent.ToLower()))
						If indexOfDcContent = -1 Then indexOfDcContent = 0
						If value Then
							DataConnectContent = DcValPositive(indexOfDcContent)
						Else
							DataConnectContent = DcValNegative(indexOfDcContent)
						End If
					End If

					CloseUndoContainer()

					Redraw()
				End If
			End Set
		End Property

		<System.Diagnostics.DebuggerNonUserCode>
		Public ReadOnly Property CheckBoxRect As RectangleF
			Get
				' Insets the box by 3 on every side; for the 19x19 control this gives a 13x13 box.
				Return New RectangleF(Left + 3, Top + 3, Width - 6, Height - 6)
			End Get
		End Property
		Protected ReadOnly Property Crosssize As Size
			Get
				' For a 13x13 box the cross spans 6 wide and 8 tall.
				Return New Size(CInt(CheckBoxRect.Width - 7), CInt(CheckBoxRect.Height - 5))
			End Get
		End Property

		''' <summary>
		''' Writes to EditValue are ignored; reads come from the base class.
		''' </summary>
		Public Overrides Property EditValue As Boolean
			Get
				Return MyBase.EditValue
			End Get
			Set(value As Boolean)
				' Do Nothing
			End Set
		End Property

		Public Overrides Property Focused As Boolean
			Get
				Return MyBase.Focused
			End Get
			Set(value As Boolean)
				' Only on a change from focused to unfocused does it call CutAutoSyncValue on the
				' checked undo item, before the base class updates focus.
				If (value = False) AndAlso (Me.Focused = True) Then Me.URItemChecked.CutAutoSyncValue()
				MyBase.Focused = value
			End Set
		End Property

		''' <summary>
		''' An unchecked box draws no cross, so only the checked state counts as drawable content.
		''' </summary>
		Public Overrides ReadOnly Property HasDrawableContent As Boolean
			Get
				Return Me.Checked
			End Get
		End Property
#End Region

#Region "ContextMenu"

		''' <summary>
		''' Builds a new item on every access so that its check mark shows the current state.
		''' </summary>
		Protected ReadOnly Property ContextMenuItemCheckCheckBox As ToolStripMenuItem
			Get
				Dim x = New ToolStripMenuItem("angehakt")
				x.Checked = Me.Checked
				Return x
			End Get
		End Property

		''' <summary>
		''' Adds the object-specific group only while the control is selected. Its click handler
		''' toggles the state, and the group is moved to position 0.
		''' </summary>
		Protected Overrides Sub GenerateContextMenu(sender As Object, e As AppWorkspace.AppWorkspace.CooperatedContextMenuEventArgs)
			MyBase.GenerateContextMenu(sender, e)

			If Me.Selected Then
				Dim objSpecificMenuItems() As AppWorkspace.AppWorkspace.MenuData.MenuDataItem = New AppWorkspace.AppWorkspace.MenuData.MenuDataItem() {}

				objSpecificMenuItems = New AppWorkspace.AppWorkspace.MenuData.MenuDataItem() _
				{
				New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("Check Checkbox", Me.ContextMenuItemCheckCheckBox, _
					Sub(obj) AddHandler obj.Click, Sub() Me.HandleChangeCheckedState())
				}


				e.ContextMenuData.ConfirmItems("ObjectSpecific", objSpecificMenuItems)
				e.ContextMenuData.MoveMenuItem("ObjectSpecific", 0)
			End If
		End Sub

		Protected Sub HandleChangeCheckedState()
			Me.Checked = Not Me.Checked
		End Sub
#End Region

#Region "Value-Handling with DataConnect"

		''' <summary>
		''' Any text that is not a positive word, unknown words included, leaves the box unchecked.
		''' </summary>
		Protected Overrides Sub DataConnectContentChanged()
			MyBase.DataConnectContentChanged()
			Me.Checked = GetDatensatzContent(Me.DataConnectContent)
		End Sub
		''' <summary>
		''' Any exception, such as Nothing text failing at ToLower, yields False.
		''' </summary>
		Private Shared Function GetDatensatzContent(datensatzContent As String) As Boolean
			Try
				Return DcValPositiveLower.Contains(datensatzContent.ToLower())
			Catch ex As Exception
				Return False
			End Try
		End Function

#End Region

#Region "Benutzereingabe"

		''' <summary>
		''' Space toggles the box only while it is selected or focused; the base handler runs either
		''' way.
		''' </summary>
		Protected Overrides Sub Object_KeyDown(sender As Object, e As KeyEventArgs)
			If Me.Selected OrElse Me.Focused Then
				If e.KeyCode = Keys.Space Then
					Me.Checked = Not Me.Checked
				End If
			End If
			MyBase.Object_KeyDown(sender, e)
		End Sub
		''' <summary>
		''' The toggle is checked after base processing and needs both focus and the left button.
		''' </summary>
		Protected Overrides Sub Object_MouseDown(sender As Object, e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
			MyBase.Object_MouseDown(sender, e)

			If Me.Focused AndAlso e.Button = MouseButtons.Left Then
				Me.Checked = Not Me.Checked
			End If
		End Sub
		Protected Overrides Sub Object_DoubleClick(sender As Object, e As AppWorkspace.AppWorkspace.ObjMouseEventArgs)
			' All returns True for an empty selection, and also when every selected object is a
			' checkbox.
			Dim checkBoxSelected = (Me.Owner.SelectedObjects.All(
				Function(selectableObj) TypeOf selectableObj Is SelCheckBox))

			'a shiftClick on a checkbox-control leads to a doubleClick-Event
			'because of this, me.checked must also be inverted
			If Me.Selected AndAlso Me.Edit AndAlso (checkBoxSelected OrElse MyBase.MouseOverObj(e)) Then
				Me.Checked = Not Me.Checked
			End If

			MyBase.Object_DoubleClick(sender, e)
		End Sub


#End Region

#Region "Serialization"

		''' <summary>
		''' After Checked is read, the location moves by +1 in each direction.
		''' </summary>
		Public Overrides Sub LoadFromXMLInternal(xmlHelperSource As AppWorkspace.SerXMLFileFormat)
			MyBase.LoadFromXMLInternal(xmlHelperSource)

			With xmlHelperSource
				Me.Checked = .GetBoolean("Checked")
				Me.Location = New PointF(Me.Left + 1, Me.Top + 1)
			End With
		End Sub

		''' <summary>
		''' Reads back the size the base class just wrote and stores it again, 2 larger in each
		''' direction.
		''' </summary>
		Public Overrides Sub SaveToXmlInternal(xmlHelperTarget As AppWorkspace.SerXMLFileFormat)
			MyBase.SaveToXmlInternal(xmlHelperTarget)

			With xmlHelperTarget
				.SetBoolean("Checked", Me.Checked)
				.SetSizeF("Size", New SizeF(.GetSizeF("Size").Width + 2, .GetSizeF("Size").Height + 2))
			End With
		End Sub

#End Region

#Region "MoveBackable"

		''' <summary>
		''' Snapshot of Checked taken by MoveBackableContent_Save and restored by
		''' MoveBackableContent_MoveBack.
		''' </summary>
		Protected _moveBackableContentChecked As Boolean = False

		''' <summary>
		''' Moving back is possible if the base class can, or if Checked differs from the snapshot.
		''' </summary>
		Public Overrides ReadOnly Property CanMoveBack As Boolean
			Get
				Return MyBase.CanMoveBack OrElse Not (_moveBackableContentChecked = Checked)
			End Get
		End Property

		Public Overrides Sub MoveBackableContent_Save()
			_moveBackableContentChecked = Me.Checked
			MyBase.MoveBackableContent_Save()
		End Sub

		Public Overrides Sub MoveBackableContent_MoveBack()
			' Restores through the Checked setter, so the restore goes through undo and updates
			' the data connection.
			Me.Checked = _moveBackableContentChecked
			MyBase.MoveBackableContent_MoveBack()
		End Sub

#End Region

#Region "lastUsedCheckBoxPaths"

		''' <summary>
		''' Holds the paths built for one checkbox rectangle; the renderer disposes it and rebuilds
		''' it whenever that rectangle changes.
		''' </summary>
		Private Class CheckboxRectPaths
			Implements IDisposable

			Public ReadOnly CheckboxRect As RectangleF
			Public ReadOnly RectPath As New GraphicsPath()

			Public ReadOnly CheckBoxRectPath As New GraphicsPath()
			Public ReadOnly CheckBoxInner1Path As New GraphicsPath()
			Public ReadOnly CheckBoxInner2Path As New GraphicsPath()
			Public ReadOnly CheckBoxInner3Path As New GraphicsPath()

			Public Sub New(checkboxRect As RectangleF)
				Me.CheckboxRect = checkboxRect
			End Sub

#Region "IDisposable Support"
			''' <summary>
			''' Set after the first Dispose call, so a second call frees nothing again.
			''' </summary>
			Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe

			' IDisposable
			Private Sub Dispose(disposing As Boolean)
				If Not Me.disposedValue Then
					If disposing Then
						Me.RectPath.Dispose()
						Me.CheckBoxRectPath.Dispose()
						Me.CheckBoxInner1Path.Dispose()
						Me.CheckBoxInner2Path.Dispose()
						Me.CheckBoxInner3Path.Dispose()
					End If
				End If
				Me.disposedValue = True
			End Sub

			Public Sub Dispose() Implements IDisposable.Dispose
				' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
				Dispose(True)
				GC.SuppressFinalize(Me)
			End Sub


#End Region
		End Class

#End Region

#Region "Zeichnungen"

		Private ReadOnly myBrushes As New BrushPalette()
		''' <summary>
		''' The cache starts keyed on an empty rectangle, so the first render with a real box builds
		''' the paths.
		''' </summary>
		Private lastUsedCheckBoxPaths As New CheckboxRectPaths(RectangleF.Empty)
		''' <summary>
		''' True only during RenderObjectInternal, so RenderContent draws the cross in a fixed blue
		''' there and uses ForeColor elsewhere.
		''' </summary>
		Private flagRenderForWorkspace As Boolean = False

		Public Overrides Sub RenderGrabBox(e As AppWorkspace.AppWorkspace.RenderEventArgs)
			' Draws only the MoveOnly grab box, as a white square with a black border.
			Dim x = Me.GetGrabBoxRec(Me.ScaledRect, GrabPosition.MoveOnly)
			Dim x2 = New Rectangle(CInt(x.Left), CInt(x.Top), CInt(x.Width), CInt(x.Height))

			e.Graphics.FillRectangle(Brushes.White, x2)
			e.Graphics.DrawRectangle(Pens.Black, x2)
		End Sub

		Public Overrides Sub RenderObjectInternal(e As AppWorkspace.AppWorkspace.RenderEventArgs)
			' Alpha is 110 when the control is selected in edit mode and the render is not a
			' thumbnail; otherwise it is 255.
			Dim transparency = If(Not Me.Selected OrElse Not Me.Edit OrElse e.IsThumbnail, 255, 110)

			Dim currBackColor As Color = Color.FromArgb(transparency, Me.GetBackColor(e.IsThumbnail))

			' Rebuilds the paths when the checkbox rectangle changes. RectPath uses Rect, but
			' CheckBoxRect is derived from Rect, so the key covers it.
			If lastUsedCheckBoxPaths.CheckboxRect <> Me.CheckBoxRect Then
				lastUsedCheckBoxPaths.Dispose()
				lastUsedCheckBoxPaths = New CheckboxRectPaths(Me.CheckBoxRect)
				With lastUsedCheckBoxPaths
					.RectPath.AddRectangle(Me.Rect)
					.CheckBoxRectPath.AddRectangle(Me.CheckBoxRect)
					.CheckBoxInner1Path.AddRectangle(New RectangleF(Me.CheckBoxRect.Left + 1, Me.CheckBoxRect.Top + 1, Me.CheckBoxRect.Width - 2, Me.CheckBoxRect.Height - 2))
					.CheckBoxInner2Path.AddRectangle(New RectangleF(Me.CheckBoxRect.Left + 2, Me.CheckBoxRect.Top + 2, Me.CheckBoxRect.Width - 4, Me.CheckBoxRect.Height - 4))
					.CheckBoxInner3Path.AddRectangle(New RectangleF(Me.CheckBoxRect.Left + 3, Me.CheckBoxRect.Top + 3, Me.CheckBoxRect.Width - 6, Me.CheckBoxRect.Height - 6))

					' Each path also gets the next inner rectangle. Under the default alternate
					' fill mode that inner area becomes a hole, so each fill paints a ring. For
					' example, RectPath paints Rect minus CheckBoxRect. CheckBoxInner3Path is not
					' nested and fills solid.
					.RectPath.AddPath(.CheckBoxRectPath, False)
					.CheckBoxRectPath.AddPath(.CheckBoxInner1Path, False)
					.CheckBoxInner1Path.AddPath(.CheckBoxInner2Path, False)
					.CheckBoxInner2Path.AddPath(.CheckBoxInner3Path, False)
				End With
			End If

			With e.Graphics
				.FillPath(myBrushes.GetSolidBrush(currBackColor), lastUsedCheckBoxPaths.RectPath)

				' A 1-pixel grey ring, then a 1-pixel light ring, then two gradient fills.
				.FillPath(myBrushes.GetSolidBrush(Color.FromArgb(transparency, 143, 143, 143)), lastUsedCheckBoxPaths.CheckBoxRectPath)
				.FillPath(myBrushes.GetSolidBrush(Color.FromArgb(transparency, 243, 243, 243)), lastUsedCheckBoxPaths.CheckBoxInner1Path)

				Dim bounds As RectangleF = lastUsedCheckBoxPaths.CheckBoxInner2Path.GetBounds()
				' The end point lies one pixel past the bounds, so the gradient runs diagonally
				' across the whole ring.
				Using gdBrush As LinearGradientBrush = New LinearGradientBrush(bounds.Location, New Point(CInt(bounds.Right + 1), CInt(bounds.Bottom + 1)), Color.FromArgb(transparency, 174, 179, 189), Color.FromArgb(transparency, 233, 233, 233))
					.FillPath(gdBrush, lastUsedCheckBoxPaths.CheckBoxInner2Path)
				End Using
				bounds = lastUsedCheckBoxPaths.CheckBoxInner3Path.GetBounds()

				Using gdBrush As LinearGradientBrush = New LinearGradientBrush(bounds.Location, New Point(CInt(bounds.Right), CInt(bounds.Bottom)), Color.FromArgb(transparency, 203, 207, 213), Color.FromArgb(transparency, 246, 246, 246))
					.FillPath(gdBrush, lastUsedCheckBoxPaths.CheckBoxInner3Path)
				End Using
			End With

			flagRenderForWorkspace = True
			' The flag is set only around this call so the cross uses the workspace colour.
			Me.RenderContent(New RenderGraphics(e.Graphics))
			flagRenderForWorkspace = False
		End Sub

		Public Overrides Sub RenderContent(context As IRenderable, Optional content As IRecordContent = Nothing)

			Dim myValue As Boolean = False

			' A record is read only when content is given and a column index of 0 or more is set;
			' otherwise Checked decides.
			If content IsNot Nothing AndAlso Me.DataConnectColumnIndex > -1 Then
				myValue = GetDatensatzContent(content(Me.DataConnectColumnIndex))
			Else
				myValue = Me.Checked
			End If

			If myValue Then
				Using pen = New Pen(If(flagRenderForWorkspace, Color.FromArgb(75, 97, 156), Me.ForeColor))
					pen.Width = 1.6F
					pen.StartCap = LineCap.Round
					pen.EndCap = LineCap.Round

					' Both strokes are centred in the box. Example: with box left L and width 13
					' and cross width 6, x runs from L+3.5 to L+9.5. The second stroke swaps the y
					' ends to form the other diagonal.
					context.DrawLine(pen, Me.CheckBoxRect.Left + (Me.CheckBoxRect.Width - Me.Crosssize.Width) / 2,
								 Me.CheckBoxRect.Top + (Me.CheckBoxRect.Height - Me.Crosssize.Height) / 2,
								 Me.CheckBoxRect.Left + (Me.CheckBoxRect.Width + Me.Crosssize.Width) / 2,
								 Me.CheckBoxRect.Top + (Me.CheckBoxRect.Height + Me.Crosssize.Height) / 2)

					context.DrawLine(pen, Me.CheckBoxRect.Left + (Me.CheckBoxRect.Width - Me.Crosssize.Width) / 2,
								 Me.CheckBoxRect.Top + (Me.CheckBoxRect.Height + Me.Crosssize.Height) / 2,
								 Me.CheckBoxRect.Left + (Me.CheckBoxRect.Width + Me.Crosssize.Width) / 2,
								 Me.CheckBoxRect.Top + (Me.CheckBoxRect.Height - Me.Crosssize.Height) / 2)
				End Using
			End If

		End Sub
#End Region

#Region "GrabRec, OverRec"

		Protected Overrides Function GetGrabBoxRec(refRect As RectangleF, grabBox As GrabPosition) As RectangleF

			' Returns no rectangle for grab positions from ObenLinks to MitteLinks, which depends
			' on the enum's member order; the other positions use the base rectangles.
			If grabBox >= GrabPosition.ObenLinks AndAlso grabBox <= GrabPosition.MitteLinks Then
				Return RectangleF.Empty
			Else
				Return MyBase.GetGrabBoxRec(refRect, grabBox)
			End If
		End Function

		Protected Overrides Function MouseOverObj(e As AppWorkspace.AppWorkspace.ObjMouseEventBase) As Boolean
			Dim rect As RectangleF = ScaledRect
			Dim location As PointF = e.ScaledLocation(Me)

			' In edit mode the MoveOnly grab box also counts as being over the object.
			Return MyBase.MouseOverObj(e) OrElse
				(Me.Edit AndAlso GetGrabBoxRec(rect, GrabPosition.MoveOnly).Contains(location))
		End Function

#End Region

#Region "PrivateStubs"

		''' <summary>
		''' The positive and negative lists pair up by index, and the lower-case lists must stay in
		''' the same order for the Checked setter's mapping. Index 5 pairs "X" with empty text.
		''' </summary>
		Protected Shared ReadOnly DcValPositive As String() = New String() {"WAHR", "True", "Ja", "Yes", "1", "X"}
		Protected Shared ReadOnly DcValNegative As String() = New String() {"FALSCH", "False", "Nein", "No", "0", String.Empty}

		Protected Shared ReadOnly DcValPositiveLower As String() = New String() {"wahr", "true", "ja", "yes", "1", "x"}
		Protected Shared ReadOnly DcValNegativeLower As String() = New String() {"falsch", "false", "nein", "no", "0", String.Empty}

		Private Shared Function GetPreferedSize() As SizeF
			' Fixed control size used by the constructor and by every resize.
			Return New SizeF(19, 19)
		End Function
		Private Function PreferedCrossSize() As SizeF
			Return New SizeF(8, 10)
		End Function

#End Region

#Region "UndoRedo"

		Protected Const NameChecked As String = "Kontrollkästchen ein/aus"
		Protected URItemChecked As UndoRedo.IUndoItem(Of Boolean)

		Protected Overrides Sub InitializeUndoRedoInternal()
			' Creates the undo property before base initialization; its apply callback sets
			' Checked, which redraws and updates the data connection.
			Me.URItemChecked = MyBase.URHelper.CreateURProperty(Me.Checked, NameChecked, Sub(newVal) Me.Checked = newVal,
				New String() {Context.UndoCategory_FontendChange}, True, False, True)
			MyBase.InitializeUndoRedoInternal()
		End Sub
		Protected Overrides ReadOnly Property UndoRedoItemOfDataConnectProperty As UndoRedo.IUndoRedoable
			Get
				' The checked undo item also serves as the data-connect property's undo item.
				Return CType(URItemChecked, UndoRedo.IUndoRedoable)
			End Get
		End Property

#End Region

	End Class
End Namespace
