Namespace App.Core.DataConnect.Exceptions
	''' <summary>
	''' Represents possible causes of <see cref="FormPrinter.App.Common.Exceptions.FormPrinterException"/> in the scope of DataConnect
	''' </summary>
	Public Enum DataConnectErrorCode
		''' <summary>
		''' OperationFailed is 0, so an unset code reads as this general failure, not a specific
		''' cause.
		''' </summary>
		OperationFailed
		OpenOfficeXlsxSaveException
		ConnectionInitializionException
		DataSourceOpenException
		DataConnectExcelConnectionCorrupt
		WorksheetNotFoundException
		NoProviderAvailable
	End Enum
End Namespace
