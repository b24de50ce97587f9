' One identification source: its key, its current value, and a comparison of a current value
' against a value to verify.
Imports FormPrinter.App.Common.License

Namespace App.Core.License
  Public Interface IMachineIdentificator

    ReadOnly Property IdentificatorKey As String

    Function IsIdenticMachine(currentIdentificationValue As String, identificationValueToVerify As String) As Boolean

    Function GetIdentificationValue() As String

  End Interface
End Namespace
