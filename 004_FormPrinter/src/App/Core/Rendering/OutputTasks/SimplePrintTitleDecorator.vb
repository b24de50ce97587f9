' Names the print job with a fixed title before passing the data and document to the next task,
' for prints that need no title built from pages or records.
Imports FormPrinter.App.Common.ChainTask.SimpleTasks


Namespace App.Core.Rendering.OutputTasks

#Region "SimplePrintTitleDecorator"

    Public Class SimplePrintTitleDecorator(Of TOutputData)
        Inherits Common.ChainTask.ChainTaskLink(Of IEnumerable(Of TOutputData), Printing.PrintDocument, Common.ChainTask.VoidValue)

        Private ReadOnly printTitle As String

        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of IEnumerable(Of TOutputData), Printing.PrintDocument, Common.ChainTask.VoidValue), ByVal printTitle As String)
            MyBase.New(inner)
            Me.printTitle = printTitle
        End Sub

        Public Overrides Function Perform(ByVal data As IEnumerable(Of TOutputData), ByVal document As Printing.PrintDocument) As Common.ChainTask.VoidValue
            ' The title is applied on every call, overwriting any name the document already had.
            document.DocumentName = printTitle
            Inner.Perform(data, document)
        End Function

    End Class

#End Region

End Namespace
