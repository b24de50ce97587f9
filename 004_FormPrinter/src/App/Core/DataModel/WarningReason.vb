' Warning reasons. The four Obsolete members stay declared so the implicit values of the members
' after them do not shift, and any use of them draws a compiler warning.
Namespace App.Core.DataModel
  Public Enum WarningReason
    LicenseSkipElements
    UnknownElements
    CouldNotLoadDataConnect
    CouldNotSaveDataConnect

    <Obsolete>
    DataConnectErrorNoProvider
    <Obsolete>
    DataConnectErrorFileNotFound
    <Obsolete>
    DataConnectWorksheetTableNotFound
    <Obsolete>
    DataConnectUnknownError

    UnknownDatabaseConnectionName
    ReplaceNotLoadableFonts
  End Enum
End Namespace
