' Opens a formular asynchronously from a web URL or a file path, and signals changes of the active
' formular.
Namespace App.Core.DataModel
  Public Interface IOpenFormularService
    Function OpenFormularFromWeb(url As String) As Threading.Tasks.Task
    Function OpenFormular(path As String) As Threading.Tasks.Task

    Event ActiveFormularChanged As EventHandler
  End Interface
End Namespace
