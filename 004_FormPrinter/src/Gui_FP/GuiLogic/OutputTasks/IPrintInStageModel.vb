' Stage printing state for display: printer name, a page range whose ends can be Nothing, the
' current record and whether to show the page number. It also holds a settable PrintInStages flag
' alongside CanModifyPrintInStages.
Imports AppWorkspace

Namespace Gui_FP.GuiLogic.OutputTasks
  Public Interface IPrintInStageModel
    ReadOnly Property CanModifyPrintInStages As Boolean

    ReadOnly Property PrinterName As String
    ReadOnly Property DisplayCurrentPageNumber As Boolean
    ReadOnly Property CurrentPageNumberFrom As Nullable(Of Integer)
    ReadOnly Property CurrentPageNumberTo As Nullable(Of Integer)
    ReadOnly Property CurrentRecord As String

    Property PrintInStages As Boolean
  End Interface
End Namespace
