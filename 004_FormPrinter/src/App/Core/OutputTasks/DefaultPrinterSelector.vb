' Picks the printer name to preselect, in priority order: the last used printer if it passes
' validation, otherwise the configured default if it passes validation, otherwise the system
' default without any check. A name counts as valid only if it is non-empty and the validator
' accepts it. The choice is recomputed on every read of DefaultSelectedPrinter, so the config
' provider and validator run again each time. The default dependencies query and validate printer
' names through PrintDocument instances.
Imports System.Drawing.Printing

Namespace App.Core.OutputTasks

	''' <summary>
	''' Ermittelt den zu verwendenden Drucker bei gegebenem letzten Drucker, Drucker aus den Settings, oder Defaultprinter aus der Systemkonfiguration
    ''' (je nachdem, welche Verfügbar ist)
    ''' </summary>
    ''' <remarks>Die Auswahl wird nicht berechnet, sondern bei verändern der Parameter nur dann neu vorausgewertet, wenn die Eigenschaft abgefragt wird</remarks>
	Public Class DefaultPrinterSelector

		Private ReadOnly configDefaultPrinterProider As Func(Of String)
		Private ReadOnly systemDefaultPrinterProvider As Func(Of String)
		Private ReadOnly printerValidator As Func(Of String, Boolean)
		Private lastUsedPrinter As String = Nothing

		Public Sub New(configDefaultPrinterProider As Func(Of String),
					   systemDefaultPrinterProvider As Func(Of String),
					   printerValidator As Func(Of String, Boolean))
			Me.configDefaultPrinterProider = configDefaultPrinterProider
			Me.systemDefaultPrinterProvider = systemDefaultPrinterProvider
			Me.printerValidator = printerValidator
		End Sub

		Public Shared Function CreateWithDefaultDependencies(configDefaultPrinterProider As Func(Of String)) As DefaultPrinterSelector
			Return New DefaultPrinterSelector(configDefaultPrinterProider,
											  AddressOf GetSystemDefaultPrinterByPrintDocument,
											  AddressOf ValidatePrinterNameByPrintDocument)
		End Function

		Private Shared Function GetSystemDefaultPrinterByPrintDocument() As String
			' Static, so one PrintDocument is kept across all calls and all instances; a new
			' PrintDocument's settings start on the system default printer, whose name is read
			' here.
			Static pd As New PrintDocument
			Try
				Return pd.PrinterSettings.PrinterName
			Catch ex As Exception
				' On failure the empty string is returned, and DefaultSelectedPrinter passes it on
				' unchanged as its last fallback.
				Return ""
			End Try
		End Function

		Private Shared Function ValidatePrinterNameByPrintDocument(printerName As String) As Boolean
			' A separate static instance from the one above, so setting PrinterName here never
			' changes the name that GetSystemDefaultPrinterByPrintDocument reads.
			Static pd As New PrintDocument
			Try
				pd.PrinterSettings.PrinterName = printerName
				Return pd.PrinterSettings.IsValid
			Catch ex As Exception
				Return False
			End Try
		End Function

		Public ReadOnly Property DefaultSelectedPrinter As String
			Get
				Dim result = IsValid(lastUsedPrinter)
				If result Then
					Return lastUsedPrinter
				Else
					Dim configdefault = configDefaultPrinterProider.Invoke

					Dim result2 = IsValid(configdefault)
					If result2 Then
						Return configdefault
					Else
						' Last fallback, returned without validation.
						Return systemDefaultPrinterProvider.Invoke
					End If
				End If
			End Get
		End Property

		Private Function IsValid(printerOrNull As String) As String
			Return (Not String.IsNullOrEmpty(printerOrNull)) AndAlso printerValidator(printerOrNull)
		End Function

		''' <summary>
		''' Stored without checks; an invalid, empty or Nothing name is simply skipped at the next
		''' read of DefaultSelectedPrinter.
		''' </summary>
		Public Sub SetLastUsedPrinter(printerName As String)
			lastUsedPrinter = printerName
		End Sub
	End Class

End Namespace
