' Stand-in for the SmartThreadPool library (namespace Amib.Threading), which NuGet does not serve here.
' Only what FilePreview calls: a pool whose worker threads run in a chosen apartment (STPStartInfo)
' and QueueWorkItem(Action). Work items run in queue order on up to four background threads.
Imports System.Collections.Generic
Imports System.Threading

Namespace Global.Amib.Threading

   Public Class STPStartInfo
      Public Property ApartmentState As ApartmentState = ApartmentState.Unknown
   End Class

   Public Class SmartThreadPool
      Private Const MaxWorkerThreads As Integer = 4
      Private Const IdleTimeout As Integer = 60000

      Private ReadOnly startInfo As STPStartInfo
      Private ReadOnly queue As New Queue(Of Action)
      Private ReadOnly workers As New List(Of Thread)
      Private idleWorkers As Integer

      Public Sub New(startInfo As STPStartInfo)
         Me.startInfo = startInfo
      End Sub

      Public Sub QueueWorkItem(action As Action)
         SyncLock queue
            queue.Enqueue(action)
            If idleWorkers = 0 AndAlso workers.Count < MaxWorkerThreads Then
               Dim t As New Thread(AddressOf WorkerLoop) With {.IsBackground = True, .Name = "SmartThreadPool"}
               If startInfo.ApartmentState <> ApartmentState.Unknown Then t.SetApartmentState(startInfo.ApartmentState)
               workers.Add(t)
               t.Start()
            Else
               Monitor.Pulse(queue)
            End If
         End SyncLock
      End Sub

      Private Sub WorkerLoop()
         Do
            Dim item As Action
            SyncLock queue
               While queue.Count = 0
                  idleWorkers += 1
                  Dim signalled = Monitor.Wait(queue, IdleTimeout)
                  idleWorkers -= 1
                  If Not signalled AndAlso queue.Count = 0 Then
                     workers.Remove(Thread.CurrentThread)
                     Return
                  End If
               End While
               item = queue.Dequeue()
            End SyncLock
            Try
               item()
            Catch ex As Exception
               ' Like the library, an exception of a work item does not end the worker.
               Diagnostics.Trace.WriteLine(ex)
            End Try
         Loop
      End Sub
   End Class
End Namespace
