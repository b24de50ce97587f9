' Exposes a settable Windows Forms horizontal text alignment.
Imports System.Windows.Forms

Namespace Gui_FP.Gui.SelControls
  Public Interface IAlignable
    Property TextAlign As HorizontalAlignment
  End Interface
End Namespace
