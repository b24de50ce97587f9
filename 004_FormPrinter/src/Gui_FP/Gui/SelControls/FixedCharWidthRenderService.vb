' Draws text through an IRenderable with a fixed per-character width, and estimates a preferred
' character width from the font height. The ITextContentProvider is required at construction and
' is read again on every call, so changes to it take effect at the next render.
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.Gui.SelControls
''' <summary>
''' Implements the rendering aspect
''' </summary>
Public Class FixedCharWidthRenderService
    Private ReadOnly sourceProvider As ITextContentProvider

    Public Sub New(sourceProvider As ITextContentProvider)
        If sourceProvider Is Nothing Then
            Throw New ArgumentNullException("sourceProvider")
        End If

        Me.sourceProvider = sourceProvider
    End Sub

    ''' <summary>
    ''' The preferred width is the font height times 1.13, rounded by CInt. For example, a height of
    ''' 20 gives 22.6, which becomes 23.
    ''' </summary>
    Public Function GetPreferedCharWidth() As Integer
        Dim fChWidth = sourceProvider.Font.Height * 1.13
        Return CInt(fChWidth)
    End Function

    Public Sub RenderContent(context As IRenderable, content As String)
        ' A zero or negative CharWidth is rejected before anything is drawn.
        If sourceProvider.CharWidth <= 0.0F Then
            Throw New InvalidOperationException("Die fixe Charwidth muss positiv sein")
        End If

        Dim rectF = sourceProvider.ContentRect
        context.DrawString(content, sourceProvider.Font, sourceProvider.ForeColor, rectF, sourceProvider.CharWidth, sourceProvider.TextAlign)

    End Sub

End Class
End Namespace
