' Error codes for data-connect failures, numbered 0 to 7 in declaration order; OperationFailed is
' 0 and therefore the default.
Namespace App.Core.DataConnect
  Public Enum DataConnectErrorCode
    OperationFailed
    OpenOfficeXlsxSaveException
    ConnectionInitializionException
    DataSourceOpenException
    DataConnectExcelConnectionCorrupt
    WorksheetNotFoundException
    NoProviderAvailable
    MacroNotCallable
  End Enum
End Namespace
