' Provides a panel that paints a light gray title band showing its Text at the top and a dark gray
' footer band of FooterHeight pixels at the bottom. It narrows DisplayRectangle to the space
' between the two bands, so docked and anchored children lay out inside them. When UserPaint is
' set and the control is not in the designer, painting is handed to DrawGroup handlers instead.
' Their event args expose the same two rectangles and can draw the title text.
Imports System.ComponentModel
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.Controls


Public Class GroupPanel
    Inherits Panel

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Public ReadOnly Property TitleRectangle As Rectangle
        Get
            ' Only the half-font and padding part is scaled. With Font.Height 15, padding 0 and
            ' scale 1 the height is 15 + 7.5 = 22.5, which is rounded to 22. At scale 1.5 it is 15
            ' + 11.25, rounded to 26.
            Return New Rectangle(0, 0, Width, Font.Height + (Font.Height * 0.5 + TitleRectVPadding) * SystemUtils.WindowsScaleFactor.Y)
        End Get
    End Property
    Private _TitleRectVPadding As Int32 = 0

    <DefaultValue(0)>
    Public Property TitleRectVPadding As Int32
        Get
            Return _TitleRectVPadding
        End Get
        Set(ByVal Value As Int32)
            If Not Value = Me.TitleRectVPadding Then
                _TitleRectVPadding = Value
                ' PerformLayout is needed because DisplayRectangle depends on the title height, so
                ' docked children must be placed again. Invalidate then repaints the bands.
                Me.PerformLayout()
                Me.Invalidate()
            End If
        End Set
    End Property

    Friend ReadOnly Property FooterRectangle As Rectangle
        Get
            Return New Rectangle(0, Height - FooterHeight, Width, FooterHeight)
        End Get
    End Property
    Private _FooterHeight As Int32 = 0

    <DefaultValue(0)>
    Public Property FooterHeight As Int32
        Get
            Return _FooterHeight
        End Get
        Set(ByVal Value As Int32)
            If Not Value = Me.FooterHeight Then
                _FooterHeight = Value
                Me.PerformLayout()
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayRectangle As Rectangle
        Get
            ' Children start at the bottom of the title band. Their height is the base client
            ' height minus the title and footer heights.
            Return New Rectangle(0, TitleRectangle.Bottom, MyBase.DisplayRectangle.Width, MyBase.DisplayRectangle.Height - TitleRectangle.Height - FooterHeight)
        End Get
    End Property

    ''' <summary>
    ''' Panel normally hides Text from the property grid. These attributes show it again so the
    ''' title can be set there.
    ''' </summary>
    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <Bindable(True)>
    Public Overrides Property [Text] As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property UserPaint As Boolean = False

    Public Event DrawGroup As EventHandler(Of GroupPanelDrawEventArgs)

    Protected Sub OnDrawGroup(e As GroupPanelDrawEventArgs)
        RaiseEvent DrawGroup(Me, e)
    End Sub

    ''' <summary>
    ''' Left empty so no separate background erase happens. OnPaint clears the surface itself, and
    ''' with UserPaint the DrawGroup handlers are responsible for the whole surface.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If UserPaint AndAlso Not Me.DesignMode Then
            OnDrawGroup(New GroupPanelDrawEventArgs(Me, e.Graphics, e.ClipRectangle))
        Else
            With e.Graphics
                .Clear(Me.BackColor)
                .FillRectangle(Brushes.LightGray, TitleRectangle)
                RenderText(e.Graphics)
                .FillRectangle(Brushes.DarkGray, FooterRectangle)
            End With
        End If
    End Sub

    Friend Sub RenderText(g As Graphics)
        ' Text is inset 8 px from the left, kept on one line and vertically centered in the title
        ' band. It is cut with an ellipsis when too wide.
        TextRenderer.DrawText(g, Text, Font, New Rectangle(8, 0, Width - 8, TitleRectangle.Height), ForeColor, TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter)
    End Sub

End Class


''' <summary>
''' Keeps the owning panel so handlers can read its band rectangles and draw its title with the
''' Graphics of the current paint call.
''' </summary>
Public Class GroupPanelDrawEventArgs
    Inherits PaintEventArgs

    Public Sub New(owner As GroupPanel, g As Graphics, clipRectangle As Rectangle)
        MyBase.New(g, clipRectangle)
        Me.owner = owner
    End Sub

    Private owner As GroupPanel

    Public ReadOnly Property TitleRectangle As Rectangle
        Get
            Return owner.TitleRectangle
        End Get
    End Property

    Public ReadOnly Property FooterRectangle As Rectangle
        Get
            Return owner.FooterRectangle
        End Get
    End Property

    Public Sub RenderText()
        owner.RenderText(Graphics)
    End Sub

End Class


End Namespace
