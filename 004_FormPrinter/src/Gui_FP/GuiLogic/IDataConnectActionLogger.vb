' Logs named data-connect actions against a formular and exposes the names of the logged actions.
Imports FormPrinter.App.Core.DataModel

Namespace Gui_FP.GuiLogic
  Public Interface IDataConnectActionLogger

    ReadOnly Property PerformedDataConnectActions As IEnumerable(Of String)

    Sub LogAction(targetFormular As FormularProject, actionName As String)

  End Interface
End Namespace
