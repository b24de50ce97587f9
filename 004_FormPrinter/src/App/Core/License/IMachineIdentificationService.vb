' Produces machine identification key/value pairs asynchronously, and checks asynchronously
' whether given pairs identify the same machine.
Imports FormPrinter.App.Common.License

Namespace App.Core.License
  Public Interface IMachineIdentificationService

    Function GetIdentificationTuplesAsync() As Threading.Tasks.Task(Of KeyValuePair(Of String, String)())

    Function VerifySameIdentificationAsync(identificationTuples As IEnumerable(Of KeyValuePair(Of String, String))) As Threading.Tasks.Task(Of Boolean)

  End Interface
End Namespace
