Namespace App.Common.DependencyTasks

   ''' <summary>
   ''' Collects named tasks with their order (After) and builds a runner from them. A task may name
   ''' tasks that are added later; the names are checked when the runner is built.
   ''' </summary>
   Public Class DependencyTaskBuilder
      Private ReadOnly tasks As New List(Of DependencyTask)

      Public Function Perform(name As String, action As Action) As DependencyTask
         If String.IsNullOrEmpty(name) Then Throw New ArgumentException("Ein Task braucht einen Namen", NameOf(name))
         If action Is Nothing Then Throw New ArgumentNullException(NameOf(action))
         If tasks.Any(Function(t) t.Name = name) Then Throw New ArgumentException($"Ein Task mit dem Namen ""{name}"" existiert bereits", NameOf(name))
         Dim task = New DependencyTask(name, action)
         tasks.Add(task)
         Return task
      End Function

      Public Function GetRunnerWithMaxThreadCount(maxThreadCount As Integer) As DependencyTaskRunner
         If maxThreadCount < 1 Then Throw New ArgumentOutOfRangeException(NameOf(maxThreadCount))
         For Each task In tasks
            For Each dependency In task.Dependencies
               If Not tasks.Any(Function(t) t.Name = dependency) Then
                  Throw New InvalidOperationException($"Der Task ""{task.Name}"" hängt vom unbekannten Task ""{dependency}"" ab")
               End If
            Next
         Next
         Return New DependencyTaskRunner(tasks.ToList(), maxThreadCount)
      End Function
   End Class
End Namespace
