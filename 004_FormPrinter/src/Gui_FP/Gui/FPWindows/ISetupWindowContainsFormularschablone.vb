Namespace Gui_FP.Gui.FPWindows
  Public Interface ISetupWindowContainsFormularschablone

    ''' <summary>
    ''' Only the property reference is read-only; the IList type itself still allows callers to add
    ''' or remove items.
    ''' </summary>
    ReadOnly Property FormularSchablonen As Collections.Generic.IList(Of AppWorkspace.AppWorkspace.TurboImageRenderer)
    Property SaveCompressed As Boolean
    ''' <summary>
    ''' This is a read-only capability flag that accompanies the settable SaveCompressed property.
    ''' </summary>
    ReadOnly Property CanModifySaveCompressed As Boolean
    ReadOnly Property ShowHelpForWrongScanAlign As Boolean
    ''' <summary>
    ''' Gibt an, ob eine Formularschablone durch Übernahme allein aus Scan erstellt wird
    ''' </summary>
    Property AddFormularSchabloneByScan As Boolean

  End Interface
End Namespace
