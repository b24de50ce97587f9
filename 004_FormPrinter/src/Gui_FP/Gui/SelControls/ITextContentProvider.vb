Imports System.Drawing

Namespace Gui_FP.Gui.SelControls
  Public Interface ITextContentProvider
    ''' <summary>
    ''' The Font is read-only here, so it cannot be replaced through this interface.
    ''' </summary>
    ReadOnly Property Font As Font
  End Interface
End Namespace
