' Provides a zoom slider: a horizontal track between a round zoom-out and zoom-in button, with a
' draggable pointer. The pointer position maps piecewise linearly onto the value: MinValue at the
' left end, 1 at the centre tick and MaxValue at the right end. Every change goes through
' SetValueInternal, which clamps, repaints and raises ValueChange. User actions also raise
' BeginZoom first and ValueChanged once they complete. Dragging snaps to 1 near it, while the
' buttons step by tenths and repeat while held.
Imports System.ComponentModel, System.Text
Imports System.Drawing, System.Drawing.Drawing2D
Imports System.Windows.Forms


Namespace AdditionalControls


''' <summary>
''' Zoom-Steuerelement für AppWorkspace
''' </summary>
<DefaultEvent("ValueChange")>
Public Class ZoomControl
    Inherits Control

#Region "Private Attribute"

    ''' <summary>
    ''' Changing a limit does not re-clamp _Value; it is only clamped on the next SetValueInternal.
    ''' The slider mapping needs MinValue below 1 and MaxValue above 1, because each half divides by
    ''' its distance from 1.
    ''' </summary>
    Private _MaxValue As Single = 4
    Private _MinValue As Single = 0.25
    Private _Value As Single = 1
    Private DownButton As New ZoomButton(ZoomButton.ModusOptionen.ZoomOut)
    ''' <summary>
    ''' Horizontal distance from the mouse-down point to the pointer centre. It is added to each
    ''' move position so the pointer keeps its offset under the cursor instead of jumping its centre
    ''' to it.
    ''' </summary>
    Private MouseDownDiffPos As Single
    ''' <summary>
    ''' Value when the current mouse action started; used by the near-1 snap test and reported as
    ''' the old value by ValueChanged on release.
    ''' </summary>
    Private OldVal As Single
    Private StartChangeValue As Single
    Private TrackRectSize As New Size(9, 13)
    Private TrackerState As TrackerStates
    Private ToolTip As New ToolTip
    Private UpButton As New ZoomButton(ZoomButton.ModusOptionen.ZoomIn)

#End Region

#Region "Instanz"

    Public Sub New()
        MyBase.New
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Controls.Add(DownButton)
        Controls.Add(UpButton)
        AddHandler DownButton.Click, AddressOf UpDownButtonClick
        AddHandler UpButton.Click, AddressOf UpDownButtonClick
        UpButton.Dock = DockStyle.Right
        ToolTip.SetToolTip(Me, "Zoom")
        ToolTip.SetToolTip(DownButton, "Verkleinern")
        ToolTip.SetToolTip(UpButton, "Vergrößern")
        Size = New Size(132, 16)
        BackColor = Color.Transparent
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Hit area for track clicks: the full slider width but the pointer's height, so clicks
    ''' slightly off the one-pixel groove still count.
    ''' </summary>
    Private ReadOnly Property ActionRectangle As Rectangle
        Get
            Return New Rectangle(SliderRectangle.Left, TrackerRect.Top, SliderRectangle.Width, TrackerRect.Height)
        End Get
    End Property

    <DefaultValue(0.1)>
    Public Property LargeChange As Single = 0.1

    <DefaultValue(4)>
    Public Property MaxValue() As Single
        Get
            Return _MaxValue
        End Get
        Set(value As Single)
            _MaxValue = value
        End Set
    End Property

    <DefaultValue(0.25)>
    Public Property MinValue As Single
        Get
            Return _MinValue
        End Get
        Set(value As Single)
            _MinValue = value
        End Set
    End Property

    Protected Overridable ReadOnly Property TrackerRect As Rectangle
        Get
            Return GetInvalidationTrackRect(Value)
        End Get
    End Property

    ''' <summary>
    ''' Square buttons as tall as the client height minus vertical padding, 16x16 at the default
    ''' size.
    ''' </summary>
    Protected ReadOnly Property UpDownButtonSize As Size
        Get
            Return New Size(Height - Padding.Vertical, Height - Padding.Vertical)
        End Get
    End Property

    ''' <summary>
    ''' One-pixel groove between the two buttons at the pointer's vertical centre; at 132 px wide it
    ''' is 100 px long from x 16, with its middle at 66.
    ''' </summary>
    Private ReadOnly Property SliderRectangle As Rectangle
        Get
            Return New Rectangle(UpDownButtonSize.Width + Padding.Left, TrackerRect.Top + TrackerRect.Height / 2, ClientRectangle.Width - UpDownButtonSize.Width * 2 - Padding.Horizontal, 1)
        End Get
    End Property

    <DefaultValue(0.01)>
    Public Property SmallChange As Single = 0.01

    <DefaultValue(1)>
    Public Property Value As Single
        Get
            Return _Value
        End Get
        Set(value As Single)
            If value = _Value Then Exit Property
            Dim Old As Single = _Value
            ' A programmatic assignment raises ValueChange through SetValueInternal and then
            ' ValueChanged, but no BeginZoom.
            SetValueInternal(value)
            RaiseValueChanged(Old)
        End Set
    End Property

#End Region

#Region "Member"

    ''' <summary>
    ''' Raised before a user-initiated change: a press on the pointer or track, or each button step.
    ''' </summary>
    Public Event BeginZoom(sender As Object, e As EventArgs)

    Public Event ValueChange(sender As Object, e As ValueEventArgs)

    ''' <summary>
    ''' Raised once a change is complete: after a button step, a track click, a drag that moved the
    ''' value, or a Value assignment.
    ''' </summary>
    Public Event ValueChanged(sender As Object, e As ValueEventArgs)

    Public Class ValueEventArgs
        Inherits EventArgs


        Private _NewValue As Single
        Private _OldValue As Single

        Public ReadOnly Property NewValue As Single
            Get
                Return _NewValue
            End Get
        End Property

        Public ReadOnly Property OldValue As Single
            Get
                Return _OldValue
            End Get
        End Property

        Public Sub New(NewValue As Single, OldValue As Single)
            _NewValue = NewValue
            _OldValue = OldValue
        End Sub

    End Class

    ''' <summary>
    ''' Round button drawing a minus or a plus. It raises Click on mouse-down and then repeatedly
    ''' from Timer while held.
    ''' </summary>
    Private Class ZoomButton
        Inherits Control

        Public Enum ModusOptionen
            ZoomIn
            ZoomOut
        End Enum

        Private Enum State
            Normal
            Hover
            Pressed
        End Enum

        Private _ButtonState As State
        Private DelayTimer As New Stopwatch
        Private Modus As ModusOptionen
        ''' <summary>
        ''' Ticks at Interval only while the button is held; it is enabled on mouse-down and
        ''' disabled on mouse-up.
        ''' </summary>
        Private Timer As New Timer

        Private Property ButtonState As State
            Get
                Return _ButtonState
            End Get
            Set(value As State)
                If _ButtonState = value Then Exit Property
                _ButtonState = value
                Invalidate()
            End Set
        End Property

        Public Property DelayTime As Integer = 500

        Public Property Interval As Integer
            Get
                Return Timer.Interval
            End Get
            Set(value As Integer)
                Timer.Interval = value
            End Set
        End Property

        Public Sub New(Modus As ModusOptionen)
            MyBase.New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
            ' StandardClick is off so the base control raises no second Click on release;
            ' OnMouseDown raises it itself.
            SetStyle(ControlStyles.StandardClick, False)
            SetStyle(ControlStyles.FixedHeight, True)
            SetStyle(ControlStyles.FixedWidth, True)
            Me.Modus = Modus
            Timer.Enabled = False
            AddHandler Timer.Tick, AddressOf OnTimer
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            ButtonState = State.Pressed
            DelayTimer.Reset()
            DelayTimer.Start()
            Timer.Enabled = True
            MyBase.OnMouseDown(e)
            OnClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            ButtonState = State.Hover
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            ButtonState = State.Normal
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            ButtonState = State.Hover
            Timer.Enabled = False
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>
        ''' Ticks before DelayTime has elapsed since the press are ignored, which gives a pause
        ''' before repeating starts.
        ''' </summary>
        Private Sub OnTimer(sender As Object, e As EventArgs)
            If DelayTimer.ElapsedMilliseconds < DelayTime Then Exit Sub
            OnClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim BorderRect As New Rectangle(0, 0, ClientRectangle.Width - 1, ClientRectangle.Height - 1)
            Dim Backbrush As New LinearGradientBrush(New Point(1, 0), New Point(1, Height), Color.FromArgb(249, 252, 254), Color.FromArgb(205, 217, 234))
            Dim BorderBrush As SolidBrush
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Select Case ButtonState
                Case State.Pressed
                    BorderBrush = New SolidBrush(Color.FromArgb(194, 125, 54))
                    Backbrush.LinearColors = {Color.FromArgb(255, 228, 138), Color.FromArgb(255, 228, 138)}
                Case State.Hover
                    BorderBrush = New SolidBrush(Color.FromArgb(240, 202, 60))
                    Backbrush.LinearColors = {Color.FromArgb(246, 227, 150), Color.FromArgb(250, 245, 213)}
                Case Else
                    BorderBrush = New SolidBrush(Color.FromArgb(115, 131, 153))
            End Select
            e.Graphics.FillEllipse(Backbrush, BorderRect)
            Using BorderPen As New Pen(BorderBrush)
                e.Graphics.DrawEllipse(BorderPen, BorderRect)
            End Using
            ' Horizontal minus bar, 2 px thick with 4 px margins. It takes its vertical position
            ' from Width and its length from Height, which agree because the button is square;
            ' 16x16 gives (4, 7, 8, 2).
            Dim RectLine As New Rectangle(4, (ClientRectangle.Width - 2) / 2, ClientRectangle.Height - 8, 2)
            Dim LineBrush As New LinearGradientBrush(RectLine.Location, New Point(RectLine.Right, RectLine.Bottom), Color.FromArgb(129, 126, 110), Color.FromArgb(101, 98, 83))
            e.Graphics.SmoothingMode = SmoothingMode.None
            e.Graphics.FillRectangle(LineBrush, RectLine)
            If Modus = ModusOptionen.ZoomIn Then
                ' Vertical bar crossing the minus to make a plus; 16x16 gives (7, 4, 2, 8).
                Dim RectLine1 As New Rectangle((ClientRectangle.Height - 2) / 2, 4, 2, ClientRectangle.Width - 8)
                ' SmoothingMode wird nicht auf LinearGradientBrush angewendet. Das namens zeichnet anstatt eine gerade Linie 2 gekrümmte Halbkreise
                Dim LineBrush1 As New LinearGradientBrush(RectLine1.Location, New Point(RectLine1.Right, RectLine1.Bottom), Color.FromArgb(129, 126, 110), Color.FromArgb(101, 98, 83))

                e.Graphics.FillRectangle(LineBrush1, RectLine1)
                LineBrush1.Dispose()
            End If
            LineBrush.Dispose()
            BorderBrush.Dispose()
            Backbrush.Dispose()
        End Sub

    End Class

    Private Enum TrackerStates
        Normal
        Hover
        Pressed
    End Enum

#End Region

#Region "Overrides"

    ''' <summary>
    ''' A left press on the pointer starts a drag. A press with any button elsewhere on the track
    ''' jumps the value so the pointer centres on the click, and reports the change at once.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso TrackerRect.Contains(e.X, e.Y) Then
            TrackerState = TrackerStates.Pressed
            ' Example: a pointer at x 62 (centre 66.5) pressed at x 64 gives 2.5, so later moves
            ' pass e.X + 2.5 to GetValue as the pointer centre.
            MouseDownDiffPos = TrackerRect.Left + TrackerRect.Width / 2 - e.X
            OldVal = Value
            Invalidate(GetInvalidationTrackRect(Value))
            RaiseBeginZoom()
        ElseIf ActionRectangle.Contains(e.X, e.Y) Then
            RaiseBeginZoom()
            OldVal = Value
            SetValueInternal(GetValue(e.X))
            RaiseValueChanged(OldVal)
            ' Old now equals new, so release reports no further change.
            OldVal = Value
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        TrackerState = TrackerStates.Normal
        Invalidate(GetInvalidationTrackRect(Value))
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso TrackerState = TrackerStates.Pressed Then
            Dim Val As Single = GetValue(e.X + MouseDownDiffPos)
            Dim NearToOneVal As Single = 0.1 'Spielraum für die "1-Raste"
            If Val < MinValue Then Val = MinValue
            If Val > MaxValue Then Val = MaxValue
            ' Snaps only when the drag started more than 0.1 from 1. Starting at 0.5, a position
            ' giving 1.07 becomes 1; starting at 0.95 there is no snap, so the value can leave 1
            ' freely.
            If Math.Abs(OldVal - 1) > NearToOneVal AndAlso Math.Abs(Val - 1) <= NearToOneVal Then Val = 1
            SetValueInternal(Val)
        End If
        ' Outside the track, a non-Normal state is kept only while the left button is down, so a
        ' drag keeps its Pressed look when the cursor leaves.
        If ActionRectangle.Contains(e.X, e.Y) Then
            If TrackerState = TrackerStates.Normal Then
                TrackerState = TrackerStates.Hover
                Invalidate(GetInvalidationTrackRect(Value))
            End If
        ElseIf TrackerState <> TrackerStates.Normal AndAlso e.Button <> Windows.Forms.MouseButtons.Left Then
            TrackerState = TrackerStates.Normal
            Invalidate(GetInvalidationTrackRect(Value))
        End If
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        Dim WasDragging As Boolean = TrackerState = TrackerStates.Pressed
        TrackerState = TrackerStates.Normal
        Invalidate(GetInvalidationTrackRect(Value))
        ' ValueChanged marks the end of a drag, reported against the value from mouse down;
        ' ValueChange already fired for each step before it.
        If WasDragging AndAlso Value <> OldVal Then RaiseValueChanged(OldVal)
        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' Paints a dark line over a light line as the groove and a centre tick for value 1. The
    ''' pointer is then drawn in three layers: border, highlight and body.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' The 7 px tick sits at the groove's horizontal middle, where GetInvalidationTrackRect
        ' centres the pointer for value 1.
        Dim TickRect As New Rectangle(SliderRectangle.Left + SliderRectangle.Width / 2, 0, 1, 7)
        TickRect.Y = CInt(SliderRectangle.Top + SliderRectangle.Height / 2 - TickRect.Height / 2)

        Dim DarkPen As New Pen(Color.FromArgb(138, 156, 184)), LightPen As New Pen(Color.FromArgb(222, 234, 247))
        e.Graphics.DrawLine(DarkPen, SliderRectangle.Left, SliderRectangle.Top, SliderRectangle.Right - 1, SliderRectangle.Top)
        e.Graphics.DrawLine(DarkPen, TickRect.Left, TickRect.Top, TickRect.Left, TickRect.Bottom - 1)
        e.Graphics.DrawLine(LightPen, SliderRectangle.Left, SliderRectangle.Bottom, SliderRectangle.Right - 1, SliderRectangle.Bottom)
        e.Graphics.DrawLine(LightPen, TickRect.Right, TickRect.Top + 1, TickRect.Right, TickRect.Bottom)
        DarkPen.Dispose()
        LightPen.Dispose()

        ' The three AddLine calls give six points joined into one outline: top edge, right side,
        ' tip at bottom centre, left side. The index edits below rely on this order.
        Dim TrackerPath As New GraphicsPath
        TrackerPath.AddLine(CSng(TrackerRect.Left), TrackerRect.Top, TrackerRect.Right, TrackerRect.Top)
        TrackerPath.AddLine(CSng(TrackerRect.Right), SliderRectangle.Bottom, CSng(TrackerRect.Left + TrackerRect.Width / 2 - 1), TrackerRect.Bottom)
        TrackerPath.AddLine(CSng(TrackerRect.Left + TrackerRect.Width / 2), TrackerRect.Bottom, TrackerRect.Left, SliderRectangle.Bottom + 1)

        Dim BorderBrush, HighLightBrush As SolidBrush
        Dim TrackerBackBrush As New LinearGradientBrush(New Point(1, TrackerRect.Top), New Point(1, TrackerRect.Bottom - 2), Color.FromArgb(249, 252, 254), Color.FromArgb(205, 217, 234))
        Select Case TrackerState
            Case TrackerStates.Pressed
                BorderBrush = New SolidBrush(Color.FromArgb(194, 122, 45))
                HighLightBrush = New SolidBrush(Color.FromArgb(216, 177, 89))
                TrackerBackBrush.LinearColors = {Color.FromArgb(245, 199, 101), Color.FromArgb(252, 224, 126)}
            Case TrackerStates.Hover
                BorderBrush = New SolidBrush(Color.FromArgb(240, 194, 52))
                HighLightBrush = New SolidBrush(Color.FromArgb(246, 219, 113))
                TrackerBackBrush.LinearColors = {Color.FromArgb(252, 232, 156), Color.FromArgb(252, 224, 126)}
            Case Else
                BorderBrush = New SolidBrush(Color.FromArgb(115, 131, 153))
                HighLightBrush = New SolidBrush(Color.FromArgb(171, 182, 195))
        End Select

        e.Graphics.FillPath(BorderBrush, TrackerPath)

        ' Highlight layer: each point is moved one pixel inwards and filled over the border
        ' colour, which leaves a one-pixel border.
        Dim TrackerPoints As PointF() = TrackerPath.PathPoints
        Dim TrackerTypes As Byte() = TrackerPath.PathTypes
        TrackerPoints(0) = New PointF(TrackerPoints(0).X + 1, TrackerPoints(0).Y + 1)
        TrackerPoints(1) = New PointF(TrackerPoints(1).X - 1, TrackerPoints(1).Y + 1)
        TrackerPoints(2) = New PointF(TrackerPoints(2).X - 1, TrackerPoints(2).Y)
        TrackerPoints(3) = New PointF(TrackerPoints(3).X, TrackerPoints(3).Y - 1)
        TrackerPoints(4) = New PointF(TrackerPoints(4).X, TrackerPoints(4).Y - 1)
        TrackerPoints(5) = New PointF(TrackerPoints(5).X + 1, TrackerPoints(5).Y)
        TrackerPath.Dispose()
        TrackerPath = New GraphicsPath(TrackerPoints, TrackerTypes)
        e.Graphics.FillPath(HighLightBrush, TrackerPath)

        ' Body layer: the lower four points are raised one more pixel, so the highlight stays
        ' visible as a rim along the sides and tip.
        TrackerPoints = TrackerPath.PathPoints
        For n As Integer = 2 To 5
            TrackerPoints(n) = New PointF(TrackerPoints(n).X, TrackerPoints(n).Y - 1)
        Next
        TrackerPath.Dispose()
        TrackerPath = New GraphicsPath(TrackerPoints, TrackerTypes)
        e.Graphics.FillPath(TrackerBackBrush, TrackerPath)
        TrackerPath.Dispose()
        BorderBrush.Dispose()
        HighLightBrush.Dispose()
        TrackerBackBrush.Dispose()
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' UpButton is docked right, so only DownButton needs an explicit position.
    ''' </summary>
    Protected Overrides Sub OnResize(e As System.EventArgs)
        DownButton.Size = UpDownButtonSize
        UpButton.Size = UpDownButtonSize
        DownButton.Location = New Point(Padding.Left, Padding.Top)
        MyBase.OnResize(e)
    End Sub

#End Region

#Region "Methoden"

    ''' <summary>
    ''' Pointer rectangle for a value, also used to invalidate old and new positions. The left half
    ''' of the usable width covers MinValue to 1 and the right half covers 1 to MaxValue. At 132x16
    ''' with defaults the usable width is 132 - 32 - 9 = 91, so 0.25 gives x 16, 1 gives x 62 and 4
    ''' gives x 107, all at y 2.
    ''' </summary>
    Private Function GetInvalidationTrackRect(Val As Single) As Rectangle
        Dim TrackerRect As New Rectangle(0, 0, TrackRectSize.Width, TrackRectSize.Height)
        TrackerRect.Y = CInt(Padding.Top + (ClientRectangle.Height - Padding.Vertical - TrackerRect.Height) / 2)
        Dim SliderWidth As Integer = ClientRectangle.Width - Padding.Horizontal - UpDownButtonSize.Width * 2 - TrackerRect.Width
        Dim TrackerOffset As Single
        If Val <= 1 Then
            TrackerOffset = (Val - MinValue) / (1 - MinValue) * (SliderWidth / 2)
        Else
            TrackerOffset = SliderWidth / 2 + (Val - 1) / (MaxValue - 1) * (SliderWidth / 2)
        End If
        TrackerRect.X = CInt(Padding.Left + UpDownButtonSize.Width + TrackerOffset)
        Return TrackerRect
    End Function

    ''' <summary>
    ''' Inverse of GetInvalidationTrackRect, treating LocationX as the pointer centre. With the
    ''' defaults, x 61 gives offset 40.5, which lies in the left half, so the value is 0.25 + 40.5 *
    ''' 0.75 / 45.5 ≈ 0.918. Results past the ends are not clamped here.
    ''' </summary>
    Private Function GetValue(LocationX As Single) As Single
        Dim SliderWidth As Integer = ClientRectangle.Width - Padding.Horizontal - UpDownButtonSize.Width * 2 - TrackRectSize.Width
        Dim Val As Single
        If LocationX - Padding.Left - UpDownButtonSize.Width - TrackerRect.Width / 2 <= SliderWidth / 2 Then
            Val = ((LocationX - Padding.Left - UpDownButtonSize.Width - TrackerRect.Width / 2) * (1 - MinValue) * 2 + MinValue * SliderWidth) / SliderWidth
        Else
            Val = ((LocationX - TrackerRect.Width / 2 - SliderWidth / 2 - Padding.Left - UpDownButtonSize.Width) * (MaxValue - 1) * 2 + SliderWidth) / SliderWidth
        End If
        Return Val
    End Function

    Protected Overridable Sub RaiseBeginZoom()
        RaiseEvent BeginZoom(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Update paints the invalidated pointer areas before handlers run, so the slider shows the new
    ''' position first.
    ''' </summary>
    Protected Overridable Sub RaiseValueChange(OldValue As Single)
        Me.Update()
        RaiseEvent ValueChange(Me, New ValueEventArgs(Value, OldValue))
    End Sub

    Protected Overridable Sub RaiseValueChanged(OldValue As Single)
        RaiseEvent ValueChanged(Me, New ValueEventArgs(Value, OldValue))
    End Sub

    ''' <summary>
    ''' Clamps to the limits and does nothing if the result equals the current value. Otherwise it
    ''' invalidates both pointer positions and raises ValueChange with the previous value.
    ''' ValueChanged is left to callers.
    ''' </summary>
    Protected Overridable Sub SetValueInternal(NewValue As Single)
        If NewValue < MinValue Then NewValue = MinValue
        If NewValue > MaxValue Then NewValue = MaxValue
        If NewValue = _Value Then Exit Sub
        Dim NewOldValue As Single = Value
        Invalidate(GetInvalidationTrackRect(_Value))
        Invalidate(GetInvalidationTrackRect(NewValue))
        _Value = NewValue
        RaiseValueChange(NewOldValue)
    End Sub

    Private Sub UpDownButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim OldValue As Single = Value
        Dim NewValue As Single
        If sender Is DownButton Then
            ZoomOut()
        ElseIf sender Is UpButton Then
            ZoomIn()
        Else
            If NewValue = OldValue Then Exit Sub
            RaiseBeginZoom()
            SetValueInternal(NewValue)
            RaiseValueChanged(OldValue)
        End If
    End Sub

    ''' <summary>
    ''' Steps up to the next tenth: round to two decimals, add 0.01, scale by 10, round up, divide
    ''' by 10. Both 1.0 and 1.05 give 1.1, and no step happens once Value reaches MaxValue.
    ''' </summary>
    Public Sub ZoomIn()
        Dim OldVal As Single = Value
        OldVal = Math.Round(Value, 2)
        Dim NewVal As Single = Math.Ceiling(CSng((OldVal + 0.01) * 10)) / 10
        If NewVal = OldVal OrElse Value >= MaxValue Then Exit Sub

        RaiseBeginZoom()
        SetValueInternal(NewVal)
        RaiseValueChanged(OldVal)
    End Sub

    ''' <summary>
    ''' Steps down the same way, rounding down: 1.0 gives 0.9 and 0.32 gives 0.3. A result below
    ''' MinValue is clamped by SetValueInternal.
    ''' </summary>
    Public Sub ZoomOut()
        Dim OldVal As Single = Math.Round(Value, 2)
        Dim NewVal As Single = Math.Floor(CSng((OldVal - 0.01) * 10)) / 10
        If NewVal = OldVal Then Exit Sub

        RaiseBeginZoom()
        SetValueInternal(NewVal)
        RaiseValueChanged(OldVal)
    End Sub

#End Region

End Class

End Namespace
