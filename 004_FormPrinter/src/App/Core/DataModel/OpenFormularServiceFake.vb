' Do-nothing implementation of IOpenFormularService in which both open methods return an already
' completed task without using their argument. ActiveFormularChanged is never raised here.
Imports System.Threading.Tasks

Namespace App.Core.DataModel
	Public Class OpenFormularServiceFake
		Implements IOpenFormularService

		Public Event ActiveFormularChanged As EventHandler Implements IOpenFormularService.ActiveFormularChanged

		Public Function OpenFormular(path As String) As Task Implements IOpenFormularService.OpenFormular
			Return Task.FromResult(0)
		End Function

		Public Function OpenFormularFromWeb(url As String) As Task Implements IOpenFormularService.OpenFormularFromWeb
			Return Task.FromResult(0)
		End Function
	End Class
End Namespace
