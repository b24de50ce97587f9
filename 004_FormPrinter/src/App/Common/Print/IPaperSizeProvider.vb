Imports System.Collections.Generic
Imports System.Drawing.Printing

Namespace App.Common.Print
	''' <summary>
	''' Provides fastest access to certain paper sizes using lazy loading on the first access.
	''' </summary>
	Public Interface IPaperSizeProvider
		''' <summary>
		''' Gets the most common paper sizes for the first accessed printer.
		''' </summary>
		''' <remarks>
		''' The number of papers considered <i>common</i> depends on the implementation.
		''' </remarks>
		ReadOnly Property CommonPaperSizes() As IEnumerable(Of PaperSize)

		''' <summary>
		''' Invalidate all caches.
		''' Intended use is in a plug and play scenario (optional).
		''' </summary>
		Sub InvalidateAllCaches()
		''' <summary>
		''' Updates the cache for a certain printer.
		''' </summary>
		''' <param name="printerName">The printerName</param>
		Sub UpdateCache(printerName As String)
	End Interface
End Namespace
