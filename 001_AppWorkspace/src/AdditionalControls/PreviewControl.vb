' Draws a page preview through the caller-supplied Renderer delegate instead of any built-in
' canvas drawing; when no Renderer is set, nothing is drawn.
Namespace AdditionalControls

Public Class PreviewControl
    Inherits Global.AppWorkspace.AppWorkspace


    Public Property Renderer As Action(Of Graphics, AppWorkspacePage)

    Protected Overrides Sub RenderCanvasInternal(g As Graphics, Page As AppWorkspacePage, ScaleXY As PointF, ScaledTranslatation As PointF, ClipRect As RectangleF, IsThumbnail As Boolean, selObjects As System.Collections.Generic.IEnumerable(Of ISelectableObject))
        ' Ist eine spezielle Zeichenroutine
        If Renderer IsNot Nothing Then
            ' The container isolates the interpolation, translation and scale changes, and
            ' EndContainer restores the caller's Graphics state afterwards, so later drawing is
            ' unaffected.
            Dim g_container = g.BeginContainer
            g.InterpolationMode = Drawing2D.InterpolationMode.High

            g.TranslateTransform(ScaledTranslatation.X, ScaledTranslatation.Y)
            g.ScaleTransform(ScaleXY.X, ScaleXY.Y)

            ' Transparent pages skip the fill and leave the background to the Renderer.
            If Page IsNot Nothing AndAlso Page.BackColor <> Color.Transparent Then
                Using b As New SolidBrush(Page.BackColor)
                    g.FillRectangle(b, New RectangleF(0, 0, Page.CanvasSize.Width - 1, Page.CanvasSize.Height - 1))
                End Using

            End If

            Renderer.Invoke(g, Page)


            g.EndContainer(g_container)

        End If

    End Sub
End Class

End Namespace
