' Two flags: whether content is needed and whether that need is shown.
Namespace Gui_FP.Gui.SelControls
  Public Interface INeedContent

    Property NeedContent As Boolean
    Property ShowNeedContent As Boolean
  End Interface
End Namespace
