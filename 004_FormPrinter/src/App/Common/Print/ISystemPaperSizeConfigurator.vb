Imports FormPrinter.App.Common.Utils

Namespace App.Common.Print
	''' <summary>
	''' Adds custom paper sizes to printers for the whole system and removes them again, also those
	''' that another FormPrinter instance added.
	''' </summary>
	Public Interface ISystemPaperSizeConfigurator
		''' <param name="format">The size in hundredths of an inch.</param>
		Sub AddSystemWidePaperSize(pSizeMeta As CustomPaperSizeMeta, format As USizeF)
		Sub RemoveSystemWidePaperSize(pSizeMeta As CustomPaperSizeMeta)
		''' <summary>
		''' Removes the sizes this instance added.
		''' </summary>
		Sub RemoveAddedPaperSizes()
		''' <summary>
		''' Removes every size recorded in the settings, whichever instance added it.
		''' </summary>
		Sub RemoveAllAddedPaperSizesFromAllInstances()
	End Interface
End Namespace
