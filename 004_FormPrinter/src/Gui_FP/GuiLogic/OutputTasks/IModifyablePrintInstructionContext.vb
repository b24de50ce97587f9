Imports System.Drawing.Printing

Namespace Gui_FP.GuiLogic.OutputTasks
	''' <summary>
	''' A <see cref="IPrintInstructionContext"/> that can be modified.
	''' </summary>
	Public Interface IModifyablePrintInstructionContext
		Inherits IPrintInstructionContext

		''' <summary>
		''' Set's the <see cref="IPrintInstructionContext.CurrentPage"/> and
		''' the <see cref="IPrintInstructionContext.CurrentRecord"/>.
		''' </summary>
		Sub SetCurrentPrintJob(pageIndexes As IEnumerable(Of Integer), recordName As String)

		''' <summary>
		''' Sets the document that is printed and its page count per record.
		''' </summary>
		Sub SetPrintDocument(doc As PrintDocument, totalPageCountPerRecord As Integer)
	End Interface
End Namespace
