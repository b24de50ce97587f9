' Provides a selectable text label on a workspace page that draws its text, optionally rotated,
' through a text rendering service, and can be edited in place through an embedded TextBox.
' Assigning Text opens an undo container, resizes the bounds to the preferred text size and writes
' the value to the data connection; data connection changes flow back into Text. Editing starts by
' double-click, the context menu item or Ctrl+E, and only for a single selection; it shows the
' TextBox over the scaled rect. A mouse down, deselection or a mode change ends editing, hides the
' box and commits its text. The box is moved between workspace control collections when the owner
' workspace changes.
Imports System.Drawing.Drawing2D

Imports FormPrinter.App.Common
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Common.Utils.Extensions
Imports FormPrinter.App.Common.Utils

Imports AppWorkspace
Imports AppWorkspace.AppWorkspace
Imports AppWorkspace.AppWorkspace.MenuData
Imports AppWorkspace.Objects
Imports System.Drawing.Text

Namespace Gui_FP.Gui.SelControls.Controls
  <System.Diagnostics.DebuggerDisplay("SelLabel Rect={Rect} Text={Text}")>
  Public Class SelLabel
    Inherits SelectableControlBase
    Implements ITextContentProvider

#Region "Initialize Component"

    ''' <summary>
    ''' Nothing for the RectangleF structure gives the default empty rectangle, so the size comes
    ''' from the text afterwards.
    ''' </summary>
    Public Sub New()
      Me.New(Nothing, Nothing)
    End Sub

    Public Sub New(ByVal rect As System.Drawing.RectangleF)
      Me.New(Nothing, rect)
    End Sub

    'now with rect in zoom uni scale and location in screen scale
    Protected Sub New(ByVal owner As AppWorkspacePage,
                      ByVal rect As System.Drawing.RectangleF, Optional ByVal initializeComponents As Boolean = True)
      ' Passing False skips creating the core data, so a derived constructor can call
      ' InitializeComponents itself.
      If initializeComponents Then
        ' The size check keeps the requested location but ignores the requested size: the
        ' preferred text size is used, raised to MinimumSize in each dimension, e.g. preferred
        ' 40x10 with minimum 12x12 gives 40x12.
        Dim newCoreData As New CoreSelectableControl(rect, Function(rectToCheck)
                                                             'prevent size less then minsize
                                                             Dim s = GetPreferedSize()
                                                             Return New RectangleF(rectToCheck.Location, New SizeF(Math.Max(s.Width, Me.MinimumSize.Width),
                                                                                                                  Math.Max(s.Height, Me.MinimumSize.Height)))
                                                           End Function)
        newCoreData.CanHandle90DgreesAngle = True
        Me.InitializeComponents(owner, newCoreData, AppWorkspace.AppWorkspace.DrawPriority.Level2)
        MoveBackableContent_Save()
      End If
    End Sub

    Protected Overrides Sub InitializeComponents(ByVal owner As AppWorkspacePage,
                                                 ByVal coreData As CoreBase,
                                                 ByVal drawLevel As AppWorkspace.AppWorkspace.DrawPriority)
      MyBase.InitializeComponents(owner, coreData, drawLevel)
      AddHandler EditValueTb.TextChanged, Sub()
                                            UpdateEditValueTbSize()
                                            Text = EditValueTb.Text
                                          End Sub
      BackColor = Color.Transparent
      Text = "Bezeichnung"
      UpdateMinSize()
      EditValueTb.BorderStyle = BorderStyle.None
      EditValueTb.Multiline = True
    End Sub

#End Region

    Public Overrides Property ForeColor As System.Drawing.Color
      Get
        Return MyBase.ForeColor
      End Get
      Set(ByVal value As System.Drawing.Color)
        MyBase.ForeColor = value
        ' While not editing, the box is brought up to date only when editing starts, at the
        ' UpdateEditTbProberties call in EditValue.
        If Me.EditValue Then
          UpdateEditTbProberties()
        End If
      End Set
    End Property

    Public Overrides ReadOnly Property TabStop() As Boolean
      Get
        Return Me(Modie.ConfigDataConnectRelation)
      End Get
    End Property


    ''' <summary>
    ''' Returning True for Tab and Shift+Tab consumes the key before focus navigation, and then
    ''' raises KeyDown, KeyPress and KeyUp on the box itself. KeyCode strips modifiers, so both
    ''' cases produce KeyPress with ChrW(9).
    ''' </summary>
    Protected Class ModifiedTextBox
      Inherits TextBox

      Public Sub New()
        MyBase.new()
      End Sub

      Protected Overrides Function ProcessCmdKey(ByRef msg As Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        On Error Resume Next

        Dim result As Boolean

        Select Case keyData
          Case Keys.Tab, Keys.Shift Or Keys.Tab
            result = True
          Case Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Select

        If result Then
          OnKeyDown(New KeyEventArgs(keyData))

          Dim keyEvent As New KeyEventArgs(keyData)
          OnKeyPress(New KeyPressEventArgs(ChrW(keyEvent.KeyCode)))

          OnKeyUp(keyEvent)
        End If

        Return result
      End Function


    End Class


    ''' <summary>
    ''' Shadows hides a base member of the same name; each label owns its own box, exposed below
    ''' typed as TextBox.
    ''' </summary>
    Private Shadows _editValueTb As New ModifiedTextBox
    ''' <summary>
    ''' Holds the scaled font created for the box, so it can be disposed when replaced.
    ''' </summary>
    Private _editTbFont As Font
    Protected ReadOnly Property EditValueTb As TextBox
      Get
        Return _editValueTb
      End Get
    End Property


    Private Shared ReadOnly Property ControlPadding As Padding
      Get
        ' Given in unscaled units and multiplied by ScaleFactor before use, e.g. at scale 2 this
        ' becomes (-4, 2, 0, 0).
        Return New Padding(-2, 1, 0, 0)
      End Get
    End Property

    Public Overrides Property Text As String
      Get
        Return MyBase.Text
      End Get
      Set(ByVal value As String)
        ' Assigning the current value does nothing. This also ends the round trip if assigning
        ' DataConnectContent leads back here through DataConnectContentChanged with the same text.
        If Not Me.Text = value Then
          ' The text, the resulting size and location change and the data connection update are
          ' all made between opening and closing the undo container.
          Me.OpenUndoContainer(Nothing)
          MyBase.Text = value
          'update BoundingRect to support 90 Degree text layout
          AdjustSize()
          Me.DataConnectContent = value
          Me.CloseUndoContainer()
        End If
      End Set
    End Property

    Public Overrides Property Modus As Modie
      Get
        Return MyBase.Modus
      End Get
      Set(ByVal value As Modie)
        ' Editing ends before the mode changes, so typed text is committed under the old mode.
        Me.EditValue = False
        MyBase.Modus = value
      End Set
    End Property

    Public Overrides Property Selected As Boolean
      Get
        Return MyBase.Selected
      End Get
      Set(ByVal value As Boolean)
        MyBase.Selected = value
        ' Deselecting ends editing; selecting never starts it.
        Me.EditValue = Me.EditValue AndAlso Me.Selected
      End Set
    End Property

    Public Overrides Property Focused() As Boolean
      Get
        Return False
      End Get
      Set(ByVal value As Boolean)
        MyBase.Focused = False
      End Set
    End Property


    Public Overrides Property EditValue() As Boolean
      Get
        Return MyBase.EditValue
      End Get
      Set(ByVal Value As Boolean)
        If Value <> Me.EditValue Then
          ' Editing turns on only when Edit is also true. If Edit is false, the value stays False
          ' and the Else branch runs, hiding the box and reassigning the unchanged text.
          MyBase.EditValue = Value AndAlso Me.Edit
          If Me.EditValue Then
            ' Font and location are set before the text is copied, so the size computed by the
            ' TextChanged handler uses the scaled font.
            UpdateEditTbProberties()
            Me.EditValueTb.Text = Me.Text
            ' Redrawing while EditValue is True makes RenderObjectInternal skip the text, so only
            ' the box shows it.
            Me.Redraw(True)
            Me.EditValueTb.Visible = True
            Me.EditValueTb.Focus()
            ' Selecting all lets typing replace the existing text.
            Me.EditValueTb.SelectAll()
          Else
            Me.EditValueTb.Visible = False
            If Me.Owner IsNot Nothing Then Me.Owner.SelectPage(True)
            ' The TextChanged handler already keeps Text equal to the box text while typing, so
            ' this usually changes nothing.
            Me.Text = Me.EditValueTb.Text
            ' Text changes are blocked in CheckForChanges while editing; with EditValue now False
            ' this call reaches the base.
            Me.CheckForChanges(Of String)(URItemText, Me.Text, Nothing)
            Me.Redraw(True)
          End If
        End If
      End Set
    End Property


    Public Overrides ReadOnly Property HasDrawableContent As Boolean
      Get
        ' Whitespace-only text counts as nothing to draw.
        Return Me.Text.Trim <> ""
      End Get
    End Property

#Region " ITextContentProvider "

    Private ReadOnly Property ITextContentProvider_TextAlign As HorizontalAlignment Implements ITextContentProvider.TextAlign
      Get
        Return HorizontalAlignment.Left
      End Get
    End Property

    Private ReadOnly Property ITextContentProvider_CharWidth As Single Implements ITextContentProvider.CharWidth
      Get
        Return -1
      End Get
    End Property

    Private ReadOnly Property ITextContentProvider_Font As Font Implements ITextContentProvider.Font
      Get
        Return Font
      End Get
    End Property

    Private ReadOnly Property ITextContentProvider_ForeColor As Color Implements ITextContentProvider.ForeColor
      Get
        Return ForeColor
      End Get
    End Property

    Private ReadOnly Property ITextContentProvider_ContentRect As RectangleF Implements ITextContentProvider.ContentRect
      Get
        ' The content area is Rect inset by a padding of 1 on every side.
        Return Rect.Shrink(New Padding(1))
      End Get
    End Property

    Private ReadOnly Property ITextContentProvider_Text As String Implements ITextContentProvider.Text
      Get
        Return Text
      End Get
    End Property

#End Region

    ''' <summary>
    ''' Provides access to the contextmenu item for editing the value.
    ''' </summary>
    Protected ReadOnly Property ContextMenuItemEditValue As ToolStripMenuItem
      Get
        ' A new item is built on each access; its Ctrl+E shortcut matches the key handled in
        ' CheckForContextmenuShortcut.
        Return New ToolStripMenuItem("Text bearbeiten", Nothing,
                                     Nothing,
                                     Keys.E Or Keys.Control
                                     )
      End Get
    End Property


    Protected Overrides Sub GenerateContextMenu(ByVal sender As Object,
                                                ByVal e As AppWorkspace.AppWorkspace.CooperatedContextMenuEventArgs)
      MyBase.GenerateContextMenu(sender, e)

      If Me.Selected Then
        Dim selLabelItems() As MenuDataItem = {}

        ' With several objects selected an empty array is passed, so no edit item is offered.
        If Me.Owner.SelectedObjects.Count = 1 Then
          selLabelItems = {New MenuDataItem("Edit Text", ContextMenuItemEditValue,
                                            Sub(obj As ToolStripItem)
                                              AddHandler obj.Click,
                                              Sub()
                                                HandleEditValue()
                                              End Sub
                                            End Sub)}
        End If


        e.ContextMenuData.ConfirmItems("ObjectSpecific", selLabelItems)
        e.ContextMenuData.MoveMenuItem("ObjectSpecific", 0)
      End If

    End Sub


    Protected Overrides Sub CheckForContextmenuShortcut(ByVal e As System.Windows.Forms.KeyEventArgs)
      ' Ctrl+E opens editing here and the base still receives the key afterwards; HandleEditValue
      ' enforces the single selection.
      If Me.Selected AndAlso
         e.Control Then
        If e.KeyCode = Keys.E Then
          HandleEditValue()
        End If
      End If
      MyBase.CheckForContextmenuShortcut(e)
    End Sub

    Protected Sub HandleEditValue()
      If Me.Owner.SelectedObjects.Count = 1 Then 'don't edit multisel 
        Me.EditValue = True
      End If
    End Sub

    Protected Overrides Sub DataConnectContentChanged()
      MyBase.DataConnectContentChanged()
      ' Data connection changes pass through the Text setter, which resizes the label.
      Me.Text = Me.DataConnectContent
    End Sub

    Protected Overrides Sub Object_AppWorkspaceChanged(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.AppWorkspacePage.AppWorkspaceChangedEventArgs)
      ' The box is a child control of the workspace, so it must leave the old workspace's
      ' collection.
      If e.OldAppWorkspace IsNot Nothing AndAlso
         e.OldAppWorkspace.Controls.Contains(EditValueTb) Then
        e.OldAppWorkspace.Controls.Remove(EditValueTb)
      End If

      If e.NewAppWorkspace IsNot Nothing Then
        If Not e.NewAppWorkspace.Controls.Contains(EditValueTb) Then
          ' The box is added hidden and then shown only if editing is active, so it never appears
          ' on a label that is not being edited.
          EditValueTb.Visible = False
          e.NewAppWorkspace.Controls.Add(EditValueTb)
        End If

        EditValueTb.Visible = Me.EditValue
      End If

      MyBase.Object_AppWorkspaceChanged(sender, e)
    End Sub

    Protected Overrides Sub Object_DoubleClick(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventArgs)
      ' Editing starts only when the rotate point recorded at mouse down equals the current one,
      ' and only if no other handler took the event.
      If Me.Selected AndAlso
         Me.Edit AndAlso
         Me.MouseOverObj(e) AndAlso
         Not e.Handled AndAlso
         Me.MouseDownCoreData.RotatePoint = Me.RotatePoint Then
        Me.EditValue = True
        e.Handled = True
      End If
    End Sub

    Protected Overrides Sub Object_MouseDown(ByVal sender As Object, ByVal e As CooperatedObjMouseEventArgs)
      ' A mouse down reaching this object ends editing and commits the text before the base
      ' handles the press.
      If Me.EditValue Then
        Me.EditValue = False
      End If
      MyBase.Object_MouseDown(sender, e)
    End Sub

    Protected Overrides Sub Object_ScaleFactorChanged(ByVal sender As Object, ByVal e As System.EventArgs)
      ' The scaled font and position of the box follow the new scale even when not editing.
      UpdateEditTbProberties()

      MyBase.Object_ScaleFactorChanged(sender, e)
    End Sub

    Protected Overrides Sub HandleFontChanged(ByVal oldFont As Font, ByVal newFont As Font)
      MyBase.HandleFontChanged(oldFont, newFont)
      ' The minimum size depends on the font height, so it is renewed before the size is adjusted.
      UpdateMinSize()
      AdjustSize()
      If Me.EditValue Then
        UpdateEditTbProberties()
      End If
    End Sub

    Public Overrides Sub LoadFromXMLInternal(ByVal xmlHelperSource As AppWorkspace.SerXMLFileFormat)
      MyBase.LoadFromXMLInternal(xmlHelperSource)

      With xmlHelperSource
        ' Files without TextAngle keep the angle already set.
        If .ContainsElement("TextAngle") Then Me.Angle = .GetSingle("TextAngle")
      End With
    End Sub

    Public Overrides Sub SaveToXmlInternal(ByVal xmlHelperTarget As AppWorkspace.SerXMLFileFormat)
      With xmlHelperTarget
        .SetSingle("TextAngle", Me.Angle)
      End With

      MyBase.SaveToXmlInternal(xmlHelperTarget)
    End Sub

    Protected ReadOnly Property SurroundingGrapStripRect As RectangleF
      Get
        ' While editing, the strip starts at the scaled location and takes the box size widened by
        ' the scaled padding. IIf evaluates both branches and returns Object, hence the CType.
        Dim controlPaddingScaled As Padding = ControlPadding.Multiply(ScaleFactor)

        Return CType(IIf(Me.EditValue,
                         New RectangleF(Me.ScaledRect.Location, EditValueTb.Size.Widen(controlPaddingScaled)),
                         Me.ScaledRect),
                     RectangleF)
      End Get
    End Property

    Public Overrides Sub RenderSurroundingGrabStrip(ByVal e As RenderEventArgs)
      If Me.Selected Then
        ' Thumbnails never contain the box, so they always use the scaled rect.
        If Not e.IsThumbnail Then
          RenderSurroundingGrapStripInternal(e, Me.SurroundingGrapStripRect)
        Else
          RenderSurroundingGrapStripInternal(e, Me.ScaledRect)
        End If
      End If
    End Sub

    Public Overrides Sub RenderGrabBox(ByVal e As RenderEventArgs)
      Dim grabBoxRect As RectangleF = Me.GetGrabBoxRec(Me.ScaledRect, GrabPosition.Rotate)
      ' CInt rounds each coordinate to the nearest integer for the integer rectangle.
      Dim grabBox As New Rectangle(CInt(grabBoxRect.Left), CInt(grabBoxRect.Top), CInt(grabBoxRect.Width), CInt(grabBoxRect.Height))
      e.Graphics.FillRectangle(Brushes.White, grabBox)
      e.Graphics.DrawRectangle(Pens.Black, grabBox)
    End Sub

    Public Overrides Sub RenderObjectInternal(ByVal e As RenderEventArgs)
      ' Thumbnails are drawn even during editing, because the box only covers the screen view.
      If Not Me.EditValue OrElse e.IsThumbnail Then
        'Paint background manually
        e.AutoScale = False
        Dim bounds = Me.Rect.Multiply(e.ScaleFactor).ToRectangle
        If Me.BackColor <> Color.Transparent Then
          Using backBrush As New SolidBrush(BackColor)
            e.Graphics.FillRectangle(backBrush, bounds)
          End Using
        End If


        e.AutoScale = True
        ' Thumbnails use plain antialiasing and the screen uses ClearType grid fitting.
        e.Graphics.TextRenderingHint = If(e.IsThumbnail, TextRenderingHint.AntiAlias, TextRenderingHint.ClearTypeGridFit)

        RenderContent(New RenderGraphics(e.Graphics))
      End If
    End Sub

    Public Overrides Sub RenderContent(ByVal context As IRenderable, Optional content As IRecordContent = Nothing)
      Dim transform As Matrix = context.GetTransform
      ' The original transform is kept to be restored afterwards, and only the rotated clone is
      ' disposed. For example, an Angle of 90 turns the text a quarter turn clockwise around
      ' RotatePoint.
      Dim transform90 As Matrix = transform.Clone

      transform90.RotateAt(CSng(Angle), RotatePoint)
      context.SetTransform(transform90)

      ' With a record and a column index of 0 or more, the text comes from that column, e.g.
      ' content(2) for index 2; otherwise the label's own Text is drawn.
      Dim txt As String = If(content IsNot Nothing AndAlso DataConnectColumnIndex > -1, content(DataConnectColumnIndex), Text)
      renderingService.RenderContent(context, txt)

      context.SetTransform(transform)
      transform90.Dispose()
    End Sub

    ''' <summary>
    ''' Field initializers run before the constructor body, so this service exists when the size
    ''' check and InitializeComponents call GetPreferedSize.
    ''' </summary>
    Private ReadOnly renderingService As New SimpleTextRenderService(Me, False)

    Protected Overrides Function CheckForChanges(Of T)(ByVal item As UndoRedo.IUndoItem(Of T),
                                                  ByVal value As T,
                                                  Optional ByVal alternateTitle As String = Nothing) As Boolean
      ' Two cases are suppressed and return False: the rect item with that specific alternate
      ' title, and the text item while editing, so typed keystrokes are not recorded one by one.
      If (item IsNot URItemRect OrElse alternateTitle <> "Objektgröße ändern") AndAlso
         Not (item Is URItemText AndAlso
              EditValue) Then
        Return MyBase.CheckForChanges(Of T)(item, value, alternateTitle)
      Else
        Return False
      End If
    End Function

    Protected Overrides ReadOnly Property UndoRedoItemOfDataConnectProperty As UndoRedo.IUndoRedoable
      Get
        Return URItemText
      End Get
    End Property


    Public Overrides Function GetAction(ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventArgs) As SelObjAction
      If Me.EditValue Then
        ' While editing, the result is no action with the default cursor at lowest priority, in
        ' place of the base move and resize actions.
        Return New SelObjAction(Me, AppWorkspace.AppWorkspace.Action.None, Cursors.Default, CursorPriority.Lowest, Me.MouseOverObj(e), Me.Selected)
      Else
        Return MyBase.GetAction(e)
      End If
    End Function

    Protected Overrides Function GetGrabBoxRec(ByVal refRect As System.Drawing.RectangleF,
                                               ByVal grabBox As GrabPosition) As System.Drawing.RectangleF
      Select Case grabBox
        ' Every grab position whose enum value lies between ObenLinks and MitteLinks gets an empty
        ' rect.
        Case GrabPosition.ObenLinks To GrabPosition.MitteLinks
          Return Rectangle.Empty
        Case Else
          Return MyBase.GetGrabBoxRec(refRect, grabBox)
      End Select
    End Function

    Protected Overrides Function MouseOverObj(ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventBase) As Boolean
      If Not Me(Modie.ConfigDataConnectRelation) Then
        Dim objrect = Me.ScaledRect
        Dim pt = e.ScaledLocation(Me)

        ' Outside that mode the hit area is the scaled rect plus the rotate grab box, so pressing
        ' the rotate handle outside the label still counts.
        Return objrect.Contains(pt) OrElse
               GetGrabBoxRec(objrect, GrabPosition.Rotate).Contains(pt)
      Else
        Return MyBase.MouseOverObj(e)
      End If

    End Function

    ''' <summary>
    ''' Resizes to the preferred text size and shifts the location by angle. For example, going from
    ''' 100x20 to 140x20 gives deltas of 40 and 0. At 90 these are halved to 20 and 0, giving y +=
    ''' 20 and x -= 20. At 270 they give y -= 20 and x -= 20. At 180 the location moves left by the
    ''' full 40. At 0 the location stays put.
    ''' </summary>
    Private Sub AdjustSize()
      'Adapt Size
      Dim oldSize As SizeF = Me.Size
      Dim newsize = GetPreferedSize()
      Me.Size = newsize
      Dim deltaWidth = newsize.Width - oldSize.Width
      Dim deltaHeight = newsize.Height - oldSize.Height
      If Me.Angle = 90 Or Me.Angle = 270 Then
        deltaWidth /= 2
        deltaHeight /= 2

        Dim x As Single = Me.Location.X
        Dim y As Single = Me.Location.Y

        If Me.Angle = 90 Then
          y += deltaWidth - deltaHeight
          x -= deltaWidth + deltaHeight

        Else
          y -= deltaWidth + deltaHeight
          x -= deltaWidth - deltaHeight
        End If
        Me.Location = New PointF(x, y)
      ElseIf Me.Angle = 180 Then
        Me.Location = New PointF(Me.Location.X - deltaWidth, Me.Location.Y)

      End If
    End Sub

    Private Function GetPreferedSize() As SizeF
      Return renderingService.GetPreferedSize
    End Function

    Private Sub UpdateEditValueTbSize()
      Dim s = Me.EditValueTb.PreferredSize
      ' The width gets a third of the height added, e.g. a height of 20 adds CInt(6.67) = 7.
      s.Width += CInt(Me.EditValueTb.Height / 3)
      Me.EditValueTb.Size = s
    End Sub

    Protected Overrides Function GetBackColor(ByVal forThumbnail As Boolean) As Color
      Return Me.BackColor
    End Function


    Private Sub UpdateMinSize()
      ' Makes a square minimum, e.g. a font height of 15 gives 15x15.
      Me.MinimumSize = New Size(Me.Font.Height, Me.Font.Height)
    End Sub

    Private Sub UpdateEditTbProberties()
      With Me.EditValueTb
        Dim oldEditTbFont As Font = _editTbFont
        ' Scaled copy of the label font, e.g. 10 at ScaleFactor 1.5 becomes 15, with the same
        ' family, style and unit.
        _editTbFont = New Font(Me.Font.FontFamily, Me.Font.Size * ScaleFactor, Me.Font.Style, Me.Font.Unit)
        .Font = _editTbFont
        ' The old font is disposed only after the box holds the new one.
        If oldEditTbFont IsNot Nothing Then oldEditTbFont.Dispose()
        .ForeColor = Me.ForeColor
        Dim controlPaddingScaled = ControlPadding.Multiply(ScaleFactor)
        Try
          If Me.Owner IsNot Nothing Then
            ' Subtracting 0.0001 before CInt makes exact halves round down, e.g. 11.5 becomes
            ' 11.4999 and then 11, where CInt(11.5) alone gives 12. Without an owner the location
            ' stays unchanged.
            .Location = Me.Owner.CanvasClientPointToControlPoint(New Point(CInt(Me.ScaledRect.X - 0.0001 + controlPaddingScaled.Left),
                                                                           CInt(Me.ScaledRect.Y - 0.0001 + controlPaddingScaled.Top)))
          End If
        Catch ex As OverflowException
          ' CInt throws when a coordinate leaves the Int32 range; the exception is rethrown with
          ' the rect and padding in its message.
          Throw New OverflowException(String.Format("Overflow bei SelLabel.UpdateEditTbProberties. ScaledRect: {0}, ControlPaddingScaled: {1}", Me.ScaledRect.ToString, controlPaddingScaled.ToString), ex)
        End Try
        ' The preferred size depends on the font just set, so the size is renewed last.
        UpdateEditValueTbSize()
      End With
    End Sub
  End Class
End Namespace
