' Runs initialization steps one after another, and logs a step that throws so the remaining steps
' still run. The background variant does the same on a new thread and returns an event that
' becomes signaled once that run ends or could not start.
Namespace App.Common.Utils
Public Class StartupService

#Region "Synchronize startup tasks"
	''' <summary>
	''' Führt die angegebenen Schritte zur Initilisierung der Anwendung in der
	''' angegeben Reihenfolge aus.
	''' </summary>
	Public Shared Sub ExecuteStartupTasks(tasks As IEnumerable(Of StartupTask))
		For Each task In tasks
			ExecuteTask(task)
		Next
	End Sub

	Private Shared Function ExecuteTask(task As StartupTask) As Boolean
		Try
			task.Invoke()
			Return True
		Catch ex As Exception
			Context.Log.StartupService.TraceEvent(TraceEventType.Error, 0, "StartupTask failed: " & ex.ToString())
			Return False
		End Try
	End Function
#End Region

#Region "Asynchronous startup tasks"
	Public Shared Function ExecuteBackgroundStartupTasks(backgroundTasks As IEnumerable(Of StartupTask)) As Threading.ManualResetEvent
		Dim mre = New Threading.ManualResetEvent(False)
		Dim thread = New Threading.Thread(
			Sub()
				Try
					' Alle Komponenten starten, die asynchron gestartet werden dürfen.
					ExecuteStartupTasks(backgroundTasks)
					Context.Log.StartupService.TraceEvent(TraceEventType.Information, 1, "BackgroundStartupTasks completed")
				Finally
					mre.Set()
				End Try
			End Sub)
		' If the thread cannot start for lack of memory, the event is set here so callers waiting
		' on it do not block forever.
		If Not ThreadLauncher.StartThread(thread) Then
			mre.Set()
		End If
		Return mre
	End Function
#End Region

End Class
End Namespace
