Namespace Gui_FP.GuiLogic
	''' <summary>
	''' Represents the cases while printing where the instructions have to be displayed to the user.
	''' </summary>
	''' <remarks>
	''' Printing Instructions such as SelPrinterSetup need to be displayed to the user. There are different situations
	''' when this has to be done. The simplest one is that the user has to do the instructions once for each FormData.
	''' Another one is that the user has to do the instructions once for each page of each FormData.
	''' For printing only on continuous paper the instructions can be displayed just once at the beginning
	''' instead of at the begin of each record/page here.
	''' </remarks>
	Public Enum DisplayInstructionBehaviour
		''' <summary>
		''' Members run from most to least frequent display; ShowForEachPageAndRecord, the most
		''' frequent, is 0 and thus the default.
		''' </summary>
		ShowForEachPageAndRecord
		ShowForEachRecord
		ShowOnce
		ShowNever
	End Enum
End Namespace
