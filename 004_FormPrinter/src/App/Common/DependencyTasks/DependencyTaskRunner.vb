Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports log4net

Namespace App.Common.DependencyTasks

   ''' <summary>
   ''' Runs the tasks of a DependencyTaskBuilder, each once its dependencies have finished, with at
   ''' most MaxThreadCount tasks at a time. Tasks marked StaThreadOnly run on the thread that called
   ''' Run, the others on worker threads. A failing task that is not SkipOnFailure stops the run: no
   ''' further task starts, and Run throws the task's exception once the running ones have ended.
   ''' </summary>
   Public Class DependencyTaskRunner
      Private Shared ReadOnly logger As ILog = LogManager.GetLogger(GetType(DependencyTaskRunner))

      Private ReadOnly tasks As IList(Of DependencyTask)
      Private ReadOnly gate As New Object

      Friend Sub New(tasks As IList(Of DependencyTask), maxThreadCount As Integer)
         Me.tasks = tasks
         Me.MaxThreadCount = maxThreadCount
      End Sub

      Public ReadOnly Property MaxThreadCount As Integer

      ''' <summary> Runs all tasks and returns when they have finished. </summary>
      Public Sub Run()
         Dim finished As New HashSet(Of String)
         Dim started As New HashSet(Of String)
         Dim running = 0
         Dim failure As ExceptionDispatchInfo = Nothing

         Do
            Dim staTask As DependencyTask = Nothing
            SyncLock gate
               Do
                  If failure IsNot Nothing Then
                     If running = 0 Then failure.Throw()
                  ElseIf finished.Count = tasks.Count Then
                     Return
                  Else
                     Dim ready = tasks.Where(Function(t) Not started.Contains(t.Name) AndAlso t.Dependencies.All(Function(d) finished.Contains(d))).ToList()
                     If ready.Count = 0 AndAlso running = 0 Then
                        Throw New InvalidOperationException("Die Tasks hängen im Kreis voneinander ab: " & String.Join(", ", tasks.Where(Function(t) Not started.Contains(t.Name))))
                     End If
                     For Each task In ready
                        If running >= MaxThreadCount Then Exit For
                        If task.IsStaThreadOnly Then
                           If staTask Is Nothing Then
                              staTask = task
                              started.Add(task.Name)
                              running += 1
                           End If
                        Else
                           started.Add(task.Name)
                           running += 1
                           Dim workerTask = task
                           Dim worker As New Thread(Sub()
                                                       Dim ex = Execute(workerTask)
                                                       SyncLock gate
                                                          running -= 1
                                                          If ex Is Nothing Then finished.Add(workerTask.Name) Else If failure Is Nothing Then failure = ex
                                                          Monitor.PulseAll(gate)
                                                       End SyncLock
                                                    End Sub) With {.IsBackground = True, .Name = "DependencyTask " & task.Name}
                           worker.Start()
                        End If
                     Next
                     If staTask IsNot Nothing Then Exit Do
                  End If
                  Monitor.Wait(gate)
               Loop
            End SyncLock

            ' STA-Task auf dem aufrufenden Thread ausführen
            Dim staEx = Execute(staTask)
            SyncLock gate
               running -= 1
               If staEx Is Nothing Then finished.Add(staTask.Name) Else If failure Is Nothing Then failure = staEx
               Monitor.PulseAll(gate)
            End SyncLock
         Loop
      End Sub

      ''' <summary> Runs all tasks on a background thread and returns at once. </summary>
      Public Sub RunAyncronous()
         Dim thread As New Thread(Sub()
                                     Try
                                        Run()
                                     Catch ex As Exception
                                        logger.Error("Fehler beim asynchronen Ausführen der Tasks", ex)
                                     End Try
                                  End Sub) With {.IsBackground = True, .Name = "DependencyTaskRunner"}
         thread.SetApartmentState(ApartmentState.STA)
         thread.Start()
      End Sub

      ''' <summary> Returns the exception that stops the run, or Nothing. </summary>
      Private Function Execute(task As DependencyTask) As ExceptionDispatchInfo
         Try
            logger.Debug("Starte Task " & task.Name)
            task.Action.Invoke()
            Return Nothing
         Catch ex As Exception
            If task.IsSkippedOnFailure Then
               logger.Warn($"Task {task.Name} fehlgeschlagen und übersprungen", ex)
               Return Nothing
            End If
            logger.Error($"Task {task.Name} fehlgeschlagen", ex)
            Return ExceptionDispatchInfo.Capture(ex)
         End Try
      End Function
   End Class

End Namespace
