Namespace Gui_FP.GuiLogic.OutputTasks
	''' <summary>
	''' Provides print data used to display print instructions.
	''' </summary>
	''' <remarks>
	''' This interface is needed to access the print instructions without providing
	''' the whole print dialog.
	''' </remarks>
	Public Interface IPrintInstructionContext
		''' <summary>
		''' Gets whether the user can disable the showing of print instructions.
		''' </summary>
		ReadOnly Property CanDisableShowPrintInstructions() As Boolean

		''' <summary>
		''' Gets whether the user can modify <see cref="ShowPrintInstructionsForEveryPage"/>.
		''' </summary>
		ReadOnly Property CanModifyShowPrintInstructionsForEveryPage() As Boolean

		''' <summary>
		''' Defines whether the current printer variant is a continuous printer.
		''' </summary>
		ReadOnly Property PrintOnContinuousPaper() As Boolean

		''' <summary>
		''' Defines the paper alignment in case of a continuos paper.
		''' </summary>
		''' <remarks>Should be monitored by implementing class.</remarks>
		ReadOnly Property PaperAlignIsHorizontal() As Boolean

		''' <summary>
		''' Returns a Boolean that specifies whether we should print with Background
		''' </summary>
		ReadOnly Property PrintWithBackground() As Boolean

		''' <summary>
		''' Read-only like the settings above; only the two Property members below can be set
		''' through this interface. CurrentPage and CurrentRecord change through SetCurrentPrintJob
		''' of IModifyablePrintInstructionContext, and the printed document through its
		''' SetPrintDocument. CurrentPage stays Nothing until a print job has started.
		''' </summary>
		ReadOnly Property PrinterName() As String

		''' <summary>
		''' The current page on which we are printing. Only nothing if printing job not started.
		''' </summary>
		ReadOnly Property CurrentPage() As Integer?

		''' <summary>
		''' The name of the record that is printed right now. May contain the
		''' number and length and maybe a special name.
		''' </summary>
		ReadOnly Property CurrentRecord() As String

		''' <summary>
		''' Gets a value indicating whether the print instruction should be shown at all or not any more.
		''' The user can disable the showing of all future instructions.
		''' </summary>
		Property DisableShowPrintInstructions() As Boolean

		''' <summary>
		''' Gets a value indicating whether the instructions are displayed for every page.
		''' </summary>
		Property ShowPrintInstructionsForEveryPage() As Boolean
	End Interface
End Namespace
