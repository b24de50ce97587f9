' Draws a selectable, fillable rectangle. Every constructor ends in InitializeComponents with a
' CoreRectangle that holds the rectangle, and its path is that rectangle closed. Rendering only
' chooses the smoothing mode before the base draws.
Option Explicit On
Option Infer Off

Imports System.Drawing.Drawing2D

Namespace Objects

    <DebuggerDisplay("SelRect {Rect}; FillColor={DirectCast(FillColor,Solidbrush).Color.name}")>
    Public Class SelRectangle
        Inherits SelectableFigure
        Const DrawLevelInternal As DrawPriority = DrawPriority.Level2 ' DrawLevel Swichter

#Region " Konstruktor "
        ''' <summary>
        ''' Rechteck standardmäßig von links oben nach rechts unten zeichnen
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' With no arguments, the rectangle spans (0,0) to (100,100) at DrawPriority.Level2 and
            ' has no owner.
            Me.New(Nothing, New Rectangle(0, 0, 100, 100), DrawPriority.Level2)
        End Sub
        Public Sub New(ByVal Rect As RectangleF, ByVal DrawLevel As DrawPriority)
            Me.New(Nothing, Rect, DrawLevel)
        End Sub
        Public Sub New(ByVal Owner As AppWorkspacePage, ByVal Rect As RectangleF)
            Me.New(Owner, Rect, DrawPriority.Level2)
        End Sub
        Private Sub New(Owner As AppWorkspacePage, rect As RectangleF, DrawLevel As DrawPriority)
            MyBase.New()
            InitializeComponents(Owner, New CoreRectangle(rect), DrawLevel)
        End Sub
        ''' <summary>
        ''' Lets a subclass pass False to skip InitializeComponents. True uses a zero-size rectangle
        ''' and the current DrawLevel.
        ''' </summary>
        Protected Sub New(InitializeCompoents As Boolean)
            If InitializeCompoents Then InitializeComponents(Nothing, New CoreRectangle(Nothing), Me.DrawLevel)
        End Sub

#End Region ' Konstruktor

#Region " Eigenschaften "
#End Region ' Eigenschaften

#Region " Dokumentation "
#End Region ' Dokumentation 

#Region " Subs / Funktionen "

        ''' <summary>
        ''' Renders the selected object
        ''' </summary>
        ''' <param name="e">RenderEventArgs</param>
        Public Overrides Sub RenderObject(ByVal e As RenderEventArgs)
            'Note: SmoothingMode == None bei gedrehten, nicht-aliased dargestellten Linien nicht unterstützt; Eventuell Alternative: j.alpha < 1?2:0
            If Me.Angle Mod 90 = 0 Then
                ' Any multiple of 90°, including negative ones (−90 Mod 90 is 0), gets no
                ' antialiasing so axis-aligned edges stay crisp. All other angles are antialiased.
                e.Graphics.SmoothingMode = SmoothingMode.None
            Else
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            End If
            MyBase.RenderObject(e)
        End Sub

#End Region 'Subs / Funktionen Ende

#Region " CoreRect type "
        ''' <summary>
        ''' Core data whose path is built from Rect alone, with no other state involved.
        ''' </summary>
        Public Class CoreRectangle
            Inherits CoreFigure

            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal Rect As RectangleF)
                MyBase.New()
                Me.Rect = Rect
            End Sub

            Protected Overrides Function GetObjPathInternal() As GraphicsPath
                Dim ReturnPath As New GraphicsPath
                With ReturnPath
                    .AddRectangle(Rect)
                    .CloseFigure()
                End With
                Return ReturnPath
            End Function
        End Class
#End Region ' CoreRect type
    End Class

End Namespace
