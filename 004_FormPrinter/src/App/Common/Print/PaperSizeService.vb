Imports System.Drawing.Printing
Imports FormPrinter.App.Common.Utils

Namespace App.Common.Print
	''' <summary>
	''' Paper sizes of the installed printers, read once per printer and kept until a size is added,
	''' and the custom paper sizes FormPrinter adds for forms of odd size.
	''' </summary>
	Public Class PaperSizeService

		Private ReadOnly configurator As ISystemPaperSizeConfigurator
		Private ReadOnly cache As New Dictionary(Of String, PaperSize())
		Private ReadOnly cacheLock As New Object

		Public Sub New(configurator As ISystemPaperSizeConfigurator)
			If configurator Is Nothing Then Throw New ArgumentNullException(NameOf(configurator))
			Me.configurator = configurator
		End Sub

		''' <summary>
		''' The paper sizes of all installed printers (each printer read into the cache).
		''' </summary>
		Public ReadOnly Property AllSystemPaperSizes As IEnumerable(Of PaperSize)
			Get
				Return PrinterSettings.InstalledPrinters.Cast(Of String)().SelectMany(Function(p) AllPaperSizesOfPrinter(p)).ToArray()
			End Get
		End Property

		''' <summary>
		''' Throws when the printer's paper sizes cannot be read.
		''' </summary>
		Public Function AllPaperSizesOfPrinter(printerName As String) As IEnumerable(Of PaperSize)
			SyncLock cacheLock
				Dim sizes As PaperSize() = Nothing
				If cache.TryGetValue(If(printerName, ""), sizes) Then Return sizes
			End SyncLock

			Dim settings As New PrinterSettings With {.PrinterName = printerName}
			If Not settings.IsValid Then Throw New InvalidPrinterException(settings)
			Dim read = settings.PaperSizes.Cast(Of PaperSize)().ToArray()

			SyncLock cacheLock
				cache(If(printerName, "")) = read
			End SyncLock
			Return read
		End Function

		''' <summary>
		''' Adds the size to the printer; afterwards the printer's sizes are read anew.
		''' </summary>
		''' <param name="format">The size in hundredths of an inch.</param>
		Public Sub AddSystemWidePaperSize(pSizeMeta As CustomPaperSizeMeta, format As USize)
			Try
				configurator.AddSystemWidePaperSize(pSizeMeta, format)
			Finally
				SyncLock cacheLock
					cache.Remove(pSizeMeta.PrinterName)
				End SyncLock
			End Try
		End Sub

		Public Sub RemoveAllAddedPaperSizesFromAllInstances()
			configurator.RemoveAllAddedPaperSizesFromAllInstances()
			SyncLock cacheLock
				cache.Clear()
			End SyncLock
		End Sub
	End Class
End Namespace
