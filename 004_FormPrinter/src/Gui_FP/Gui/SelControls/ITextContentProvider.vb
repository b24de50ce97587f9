Imports System.Drawing

Namespace Gui_FP.Gui.SelControls
  Public Interface ITextContentProvider
    ''' <summary>
    ''' The Font is read-only here, so it cannot be replaced through this interface.
    ''' </summary>
    ReadOnly Property Font As Font
    ReadOnly Property ForeColor As Color
    ReadOnly Property Text As String
    ReadOnly Property TextAlign As System.Windows.Forms.HorizontalAlignment
    ''' <summary>
    ''' Breite einer Zeichenzelle bei fester Zeichenbreite, sonst -1.
    ''' </summary>
    ReadOnly Property CharWidth As Single
    ''' <summary>
    ''' Bereich, in den der Text gezeichnet wird.
    ''' </summary>
    ReadOnly Property ContentRect As RectangleF
  End Interface
End Namespace
