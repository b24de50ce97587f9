' Abstract base for chain links that take output data with a PrintRenderContext argument and
' return no value; it only hands the inner link to the base class.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.OutputTasks

Namespace App.Core.OutputTasks
	Public MustInherit Class PrintRenderDecorator(Of TOutputData)
		Inherits ChainTaskLink(Of TOutputData, PrintRenderContext, VoidValue)

		Protected Sub New(inner As IChainTask(Of TOutputData, PrintRenderContext, VoidValue))
			MyBase.New(inner)
		End Sub
	End Class

End Namespace
