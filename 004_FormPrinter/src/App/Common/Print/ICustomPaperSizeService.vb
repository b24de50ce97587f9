Imports System.Collections.Generic
Imports FormPrinter.App.Common.Utils

Namespace App.Common.Print
	''' <summary>
	''' Provides functionality to add custom paper sizes to FormPrinter.
	''' </summary>
	Public Interface ICustomPaperSizeService
		''' <summary>
		''' Add a custom paper size with a given format to the system.
		''' </summary>
		''' <param name="paperSizeMeta">The paper size to create.</param>
		''' <param name="format">The physical format in centimeters.</param>
		Sub AddCustomPaperSize(paperSizeMeta As CustomPaperSizeMeta, format As USizeF)
		''' <summary>
		''' Remove a custom paper size.
		''' </summary>
		''' <param name="paperSizeMeta">The paper size to remove.</param>
		Sub RemoveCustomPaperSize(paperSizeMeta As CustomPaperSizeMeta)
	End Interface

	''' <summary>
	''' Manages the custom paper sizes. Implementations should live long,
	''' but should cleanup automatically resources or collected data for custom
	''' paper size addition on disposal.
	''' </summary>
	Public Interface ICustomPaperSizeManager
		Inherits ICustomPaperSizeService
		''' <summary>
		''' Remove all added papersizes that haven't been removed yet.
		''' </summary>
		Sub RemoveAddedPaperSizes()
		''' <summary>
		''' Gets all added paper sizes.
		''' </summary>
		''' <value>Added paper sizes.</value>
		ReadOnly Property AddedPaperSizes As IEnumerable(Of CustomPaperSizeMeta)
	End Interface
End Namespace
