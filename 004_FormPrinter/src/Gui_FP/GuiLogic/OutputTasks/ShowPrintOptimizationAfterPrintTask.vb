' After a successful print, offers the print-result optimization dialog when the calibration
' matrix used was not yet confirmed. Perform only notes that at least one item was printed before
' passing it on. Close reads the "LastPrintLog" attribute that LastPrintDocumentSetterTask stores,
' and shows the dialog for that log.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.Gui.Dialogs

Namespace Gui_FP.GuiLogic.OutputTasks

    Public Class ShowPrintOptimizationAfterPrintTask(Of TData, TArg, TResult)
        Inherits ChainTaskLink(Of TData, TArg, TResult)

        Private ReadOnly printDataBag As IPrintDataBag
        ''' <summary>
        ''' Keeps the dialog from appearing when a run closes successfully without printing
        ''' anything.
        ''' </summary>
        Dim _hasPerfomCalls As Boolean

        Public Sub New(inner As IChainTask(Of TData, TArg, TResult), printDataBag As IPrintDataBag)
            MyBase.New(inner)
            Me.printDataBag = printDataBag
        End Sub

        Public Overrides Function Perform(data As TData, arg As TArg) As TResult
            _hasPerfomCalls = True
            Return MyBase.Perform(data, arg)
        End Function


        Public Overrides Sub Close(success As Boolean)
            ' Base Close runs before the log is read, so a LastPrintLog written by an inner link's
            ' Close is already present.
            MyBase.Close(success)
            If success AndAlso _hasPerfomCalls Then
                Dim lastPrintLog As PrintLog = printDataBag.Formular.Attributes.GetAttribute("LastPrintLog")
                ' A successful run with printed pages requires a stored log; its absence is
                ' treated as a setup error.
                If lastPrintLog Is Nothing Then Throw New InvalidOperationException("Die CalibrationMatrix wurde nicht im PrintContext gesetzt")
                If lastPrintLog.Context.FormularSpecificCalibrationMatrix.IsConfirmed = False Then
                    Dialogs.ShowDialog_PrintResultOptimizationAfterPrint(printDataBag.Formular, lastPrintLog, printDataBag.OwnerWindow)
                End If
            End If
        End Sub
    End Class

End Namespace
