' Draws a selectable, fillable isosceles triangle inscribed in its rectangle. It is built like
' SelRectangle, but its own nested CoreRectangle turns the rectangle into the triangle's path.
Option Explicit On
Option Infer Off

Imports System.Drawing.Drawing2D

Namespace Objects

    <DebuggerDisplay("SelTriangle {Rect}; FillColor={DirectCast(FillColor,Solidbrush).Color.name}")>
    Public Class SelTriangle
        Inherits SelectableFigure
        Const DrawLevelInternal As DrawPriority = DrawPriority.Level2 ' DrawLevel Swichter

#Region " Konstruktor "
        Public Sub New()
            ' Nothing gives an all-zero RectangleF, so the default triangle has no size until Rect
            ' is set.
            Me.New(Nothing, Nothing, DrawPriority.Level2)
        End Sub
        Public Sub New(ByVal Rect As RectangleF, ByVal DrawLevel As DrawPriority)
            Me.New(Nothing, Rect, DrawLevel)
        End Sub
        Public Sub New(ByVal Owner As AppWorkspacePage, ByVal Rect As RectangleF)
            Me.New(Owner, Rect, DrawPriority.Level2)
        End Sub
        Private Sub New(Owner As AppWorkspacePage, rect As RectangleF, DrawLevel As DrawPriority)
            MyBase.New()
            Me.InitializeComponents(Owner, New CoreRectangle(rect), DrawLevel)
        End Sub
        Protected Sub New(InitializeCompoents As Boolean)
            If InitializeCompoents Then InitializeComponents(Nothing, New CoreRectangle(Nothing), Me.DrawLevel)
        End Sub

#End Region ' Konstruktor

#Region " Eigenschaften "

#End Region ' Eigenschaften

#Region " Dokumentation "
#End Region ' Dokumentation 

#Region " Subs / Funktionen "

        Protected Overrides Sub InitializeComponents(Owner As AppWorkspacePage, CoreData As SelectableObject.CoreBase, DrawLevel As DrawPriority)
            MyBase.InitializeComponents(Owner, CoreData, DrawLevel)
        End Sub

#End Region 'Subs / Funktionen Ende

#Region " CoreRect type "
        ''' <summary>
        ''' This is a separate type from SelRectangle.CoreRectangle despite the same name; only the
        ''' path differs.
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
                    ' The apex is at the top centre and the base runs along the bottom. GDI+ joins
                    ' the apex to the second line's start, and CloseFigure seals the shape.
                    ' Example: Rect (0,0,100,80) gives the points (0,80), (50,0) and (100,80).
                    .AddLine(Rect.Left, Rect.Bottom, Rect.Left + Rect.Width / 2, Rect.Top)
                    .AddLine(Rect.Right, Rect.Bottom, Rect.Left, Rect.Bottom)
                    .CloseFigure()
                End With
                Return ReturnPath
            End Function
        End Class
#End Region ' CoreRect type
    End Class

End Namespace
