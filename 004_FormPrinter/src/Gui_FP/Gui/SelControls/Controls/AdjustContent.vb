' Lets the user drag a single piece of text from another selectable control to fine-tune where it
' prints, with gray crosshairs through a reference point of the text. At construction it renders
' the inner control into a DrawStringRenderInterceptor to capture its last DrawString call. From
' that call it derives the text's size, its offset inside the control and a hotspot. The
' adjuster's Rect then covers only that text, and every location change of the core data moves the
' inner control by the same offset. CorrectionDelta reports or sets the shift from the starting
' position, and MoveBounds optionally keeps the rect inside an area.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports AppWorkspace
Imports AppWorkspace.AppWorkspace
Imports AppWorkspace.Objects
Imports AppWorkspace.Undoable
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Resources.Properties

Namespace Gui_FP.Gui.SelControls.Controls
	''' <summary>
	''' An immutable key/value pair whose ToString returns only the key, so list controls show the
	''' key while the value travels with the item.
	''' </summary>
	Public Class NameValueTuple
		Public Sub New(key As String, value As String)
			Me.Key = key
			Me.Value = value
		End Sub

		Public ReadOnly Property Key As String

		Public ReadOnly Property Value As String

		Public Overrides Function ToString() As String
			Return Key
		End Function

		Public Shared Widening Operator CType(source As (key As String, value As String)) As NameValueTuple
			Return New NameValueTuple(source.key, source.value)
		End Operator
	End Class

	Public Class AdjustContent
		Inherits SelRectangle
		Private Shared ReadOnly OpenGrabHand As Cursor
		Private Shared ReadOnly CloseGrabHand As Cursor

		Shared Sub New()
			Using streamGRABHAND As MemoryStream = New MemoryStream(My.Resources.Grabhand_Open)
				OpenGrabHand = New Cursor(streamGRABHAND)
			End Using
			Using streamGRABHAND As MemoryStream = New MemoryStream(My.Resources.Grabhand_Close)
				CloseGrabHand = New Cursor(streamGRABHAND)
			End Using
		End Sub

		Public Sub New(innerControl As SelectableControlBase)
			If innerControl Is Nothing Then Throw New ArgumentNullException(NameOf(innerControl))
			' The handler uses the parameter rather than the field, so it works even though the
			' field is assigned afterwards. It keeps the inner control placed so that its text
			' lies exactly under this adjuster.
			AddHandler CoreData.LocationChanged, Sub()
													 innerControl.Location = Me.Location.Subtract(innerControlContentLocationVector)
													 RedrawCanvas(False)
													 OnLocationChanged()
												 End Sub
			Me.innerControl = innerControl
			' Must run before the Rect assignment, which reads the content offset and size
			' computed here.
			SetInnerControlContentSizeAndHotspot()
			CoreData.Rect = New RectangleF(innerControl.Location.Add(innerControlContentLocationVector), innerControlContentSize)
			' Taken after the Rect is set, so CorrectionDelta starts at zero.
			_OriginalLocation = Location
		End Sub

		Private ReadOnly innerControl As SelectableControlBase
		Private innerControlContentSize As SizeF
		Private innerControlContentLocationVector As PointF
		Private innerControlCrossHotspotVector As PointF
		Private innerControlContentAlign As HorizontalAlignment = HorizontalAlignment.Center

		Public Property MoveBounds As RectangleF?

		Private Sub SetInnerControlContentSizeAndHotspot()
			Dim drawStringParameters As DrawStringRenderInterceptor = New DrawStringRenderInterceptor
			innerControl.RenderContent(drawStringParameters, Nothing)
			' With no text captured, the whole control is used, the hotspot is its middle and the
			' alignment stays Center.
			If drawStringParameters.DrawStringCallCount = 0 OrElse drawStringParameters.LastTextParameter.Length = 0 Then
				innerControlContentSize = innerControl.Size
				innerControlCrossHotspotVector = innerControl.Size.Middle
				innerControlContentLocationVector = PointF.Empty
			Else
				innerControlContentSize = MeasureStringSize(drawStringParameters)
				innerControlCrossHotspotVector = GetStringHotspot(drawStringParameters)
				innerControlContentLocationVector = DetermineStringLocationVector(drawStringParameters, innerControl.Rect, innerControlContentSize)
				innerControlContentAlign = drawStringParameters.LastAlignParameter
			End If
		End Sub

		Private Shared Function MeasureStringSize(interceptedParams As DrawStringRenderInterceptor) As SizeF
			Dim justMeasure As SizeF = interceptedParams.MeasureString(interceptedParams.LastTextParameter, interceptedParams.LastFontParameter)
			' With a fixed character width, the width is width times character count, e.g. 10 ×
			' "ABC" = 30, and only the height comes from measuring.
			Return If(interceptedParams.LastCharWidthParameter > 0, New SizeF(interceptedParams.LastCharWidthParameter * interceptedParams.LastTextParameter.Count, justMeasure.Height), justMeasure)
		End Function

		Private Shared Function DetermineStringLocationVector(interceptedParams As DrawStringRenderInterceptor, innerControlRect As RectangleF, stringSize As SizeF) As PointF
			Dim baseLocation As PointF = interceptedParams.LastRectParameter.Location.Subtract(innerControlRect.Location)
			Select Case interceptedParams.LastAlignParameter
				Case HorizontalAlignment.Left
					Return baseLocation
				Case HorizontalAlignment.Center
					Dim diffWidth As Single = interceptedParams.LastRectParameter.Width - stringSize.Width
					' With fixed cells, an odd number of spare cells drops one so the half-offset
					' lands on a cell boundary. Example: rect 100, text 30, char width 10 gives
					' 70, which is 7 cells (odd), so 60 and an offset of 30.
					If interceptedParams.LastCharWidthParameter > 0 AndAlso Math.Round(diffWidth / interceptedParams.LastCharWidthParameter) Mod 2 = 1 Then diffWidth -= interceptedParams.LastCharWidthParameter
					Return baseLocation + New SizeF(diffWidth / 2, 0)
				Case HorizontalAlignment.Right
					Dim diffWidth As Single = interceptedParams.LastRectParameter.Width - stringSize.Width
					Return baseLocation + New SizeF(diffWidth, 0)
				Case Else
					Throw New InvalidOperationException("Ungültiger Align-Wert")
			End Select
		End Function

		Private Shared Function GetStringHotspot(interceptedParams As DrawStringRenderInterceptor) As PointF
			If interceptedParams.LastCharWidthParameter > 0 Then Return GetFixedCharWidthStringHotspot(interceptedParams)
			Return GetNormalStringHotspot(interceptedParams)
		End Function

		''' <summary>
		''' The hotspot is the centre of a 1-based character cell: Left uses the first cell, Center
		''' uses cell ceiling(len/2) and Right uses the last. Example: 5 chars at width 10 with
		''' Center gives cell 3 and x = 30 - 5 = 25.
		''' </summary>
		Private Shared Function GetFixedCharWidthStringHotspot(interceptedParams As DrawStringRenderInterceptor) As PointF
			Dim hotspotCharPos As Integer
			Select Case interceptedParams.LastAlignParameter
				Case HorizontalAlignment.Left
					hotspotCharPos = 1
				Case HorizontalAlignment.Center
					hotspotCharPos = Math.Ceiling(interceptedParams.LastTextParameter.Length / 2)
				Case HorizontalAlignment.Right
					hotspotCharPos = interceptedParams.LastTextParameter.Length
			End Select
			Return New PointF(interceptedParams.LastCharWidthParameter * hotspotCharPos - interceptedParams.LastCharWidthParameter / 2, interceptedParams.LastFontParameter.Height / 2)
		End Function

		''' <summary>
		''' Left and Right centre on the first or last character's measured width, and Center on
		''' half the full width. Text is non-empty here because the caller checks its length.
		''' </summary>
		Private Shared Function GetNormalStringHotspot(interceptedParams As DrawStringRenderInterceptor) As PointF
			Dim hotspotX As Single
			Dim text As String = interceptedParams.LastTextParameter
			Dim font As Font = interceptedParams.LastFontParameter
			Select Case interceptedParams.LastAlignParameter
				Case HorizontalAlignment.Left
					hotspotX = interceptedParams.MeasureString(text.First, font).Width / 2
				Case HorizontalAlignment.Center
					hotspotX = interceptedParams.MeasureString(text, font).Width / 2
				Case HorizontalAlignment.Right
					Dim textWidth As Single = interceptedParams.MeasureString(text, font).Width
					hotspotX = textWidth - interceptedParams.MeasureString(text.Last, font).Width / 2
			End Select
			Return New PointF(hotspotX, font.Height / 2)
		End Function

		''' <summary>
		''' Rotation is always refused, and assignments are ignored.
		''' </summary>
		Public Overrides Property AllowRotation As Boolean
			Get
				Return False
			End Get
			Set
			End Set
		End Property

		Public Overrides Property Selected As Boolean
			Get
				' The getter reports True whatever was assigned, while the setter still forwards
				' to the base.
				Return True
			End Get
			Set
				MyBase.Selected = Value
			End Set
		End Property

		Public ReadOnly Property HotSpot As PointF
			Get
				' The hotspot in absolute coordinates, because the vector is relative to the
				' content origin.
				Return Location.Add(innerControlCrossHotspotVector)
			End Get
		End Property

		Public ReadOnly Property HotSpotAlign As HorizontalAlignment
			Get
				Return innerControlContentAlign
			End Get
		End Property

		Public ReadOnly Property InnerControlType As Type
			Get
				Return innerControl.GetType
			End Get
		End Property

		Public ReadOnly Property HasDrawableContent As Boolean
			Get
				Return innerControl.HasDrawableContent
			End Get
		End Property

		Public ReadOnly Property OriginalLocation As PointF
			Get
				Return _OriginalLocation
			End Get
		End Property
		Private ReadOnly _OriginalLocation As PointF

		''' <summary>
		''' Example: original (10,20) with a delta of (3,-2) gives a location of (13,18), and
		''' reading it back yields (3,-2).
		''' </summary>
		Public Property CorrectionDelta As PointF
			Get
				Return Location.Subtract(OriginalLocation)
			End Get
			Set
				Location = OriginalLocation.Add(Value)
			End Set
		End Property

		Protected Overrides Sub GenerateContextMenu(sender As Object, e As CooperatedContextMenuEventArgs)
		End Sub

		Public Event LocationChanged As EventHandler(Of EventArgs)

		Protected Sub OnLocationChanged()
			RaiseEvent LocationChanged(Me, New EventArgs)
		End Sub

		Public Overrides Function GetAction(e As ObjMouseEventArgs) As SelObjAction
			If Me.Rect.Contains(e.Location(Me).X, e.Location(Me).Y) Then
				' Anywhere inside the rect starts a whole-object move: a closed hand while the
				' left button is down, otherwise an open hand, at high priority so this cursor
				' takes precedence.
				Return New SelObjAction(Me, Action.MoveAll, If(e.Button = MouseButtons.Left, CloseGrabHand, OpenGrabHand), CursorPriority.High)
			Else
				Return MyBase.GetAction(e)
			End If
		End Function

		Protected Overrides Function MouseOverObj(e As ObjMouseEventBase) As Boolean
			Return Rect.Contains(e.Location(Me))
		End Function

		''' <summary>
		''' With MoveBounds set, the clone's rotate point is shifted by any overshoot. Example:
		''' bounds 0–100 with the rect's right edge at 110 shifts X by -10. Right and bottom are
		''' corrected before top and left.
		''' </summary>
		Protected Overrides Function GetCorrectedOutOfArreaGeometry(idea As SelectableObject.CoreBase, rotatedAction As Action, Optional actionRaisedByKey As Boolean = False) As SelectableObject.CoreBase
			If MoveBounds.HasValue Then
				Dim result As SelectableFigure.CoreFigure = idea.Clone
				Dim bounds As RectangleF = MoveBounds.Value
				result.RotatePointX += Math.Min(0, bounds.Right - result.Rect.Right)
				result.RotatePointY += Math.Min(0, bounds.Bottom - result.Rect.Bottom)
				result.RotatePointY += Math.Max(0, bounds.Top - result.Rect.Top)
				result.RotatePointX += Math.Max(0, bounds.Left - result.Rect.Left)
				Return result
			Else
				Return MyBase.GetCorrectedOutOfArreaGeometry(idea, rotatedAction, actionRaisedByKey)
			End If
		End Function

		''' <summary>
		''' Empty overrides, so no grab box or grab strip is drawn for this object.
		''' </summary>
		Public Overrides Sub RenderGrabBox(e As RenderEventArgs)
		End Sub

		Public Overrides Sub RenderSurroundingGrabStrip(e As RenderEventArgs)
		End Sub

		Public Overrides Sub RenderObject(e As RenderEventArgs)
			' Plain anti-aliasing for thumbnails and ClearType grid fitting elsewhere. The
			' crosshairs are drawn first so the content paints over them.
			e.Graphics.TextRenderingHint = If(e.IsThumbnail, TextRenderingHint.AntiAlias, TextRenderingHint.ClearTypeGridFit)
			RenderCrosshairs(e)
			innerControl.RenderContent(New RenderGraphics(e.Graphics), Nothing)
		End Sub

		Private Sub RenderCrosshairs(e As RenderEventArgs)
			' Auto-scaling is switched off so that the lines can be scaled by hand and kept
			' exactly one device pixel thick. It is set back to True at the end rather than to its
			' previous value.
			e.AutoScale = False
			Dim gState As GraphicsState = e.Graphics.Save
			e.Graphics.SmoothingMode = SmoothingMode.None
			' Clips out the object's own scaled rect so the lines stop at the text's edges instead
			' of crossing it.
			e.Graphics.ExcludeClip(ScaledRect.ToRectangle)
			Dim lineH As RectangleF = HorizontalLine.Multiply(e.ScaleFactor)
			lineH.Height = 1
			e.Graphics.FillRectangle(Brushes.Gray, lineH)
			Dim lineV As RectangleF = VerticalLine.Multiply(e.ScaleFactor)
			lineV.Width = 1
			e.Graphics.FillRectangle(Brushes.Gray, lineV)
			e.Graphics.Restore(gState)
			e.AutoScale = True
		End Sub

		''' <summary>
		''' A line spanning the full canvas width at the hotspot's height. VerticalLine below is the
		''' matching full-height line at the hotspot's x position.
		''' </summary>
		Private ReadOnly Property HorizontalLine As RectangleF
			Get
				With Owner.CanvasSize
					Dim line As New RectangleF(0, Rect.Top + (innerControlCrossHotspotVector.Y), .Width, 1)
					Return line
				End With
			End Get
		End Property
		Private ReadOnly Property VerticalLine As RectangleF
			Get
				With Owner.CanvasSize
					Dim line As New RectangleF(Rect.Left + (innerControlCrossHotspotVector.X), 0, 1, .Height)
					Return line
				End With
			End Get
		End Property
	End Class
End Namespace
