' Stand-in for the in-house Log4NetExtensions library, which is not available. Only the member the
' program calls: ILog.FatalFound, True once a FATAL event has been logged in the logger's repository.
' A small appender on the root logger counts the FATAL events from the first FatalFound call on.
Imports System.Runtime.CompilerServices
Imports log4net
Imports log4net.Appender
Imports log4net.Core
Imports log4net.Repository
Imports log4net.Repository.Hierarchy

Namespace Global.Log4NetExtensions

   Public Module Log

      Private Class FatalCountingAppender
         Inherits AppenderSkeleton

         Public FatalCount As Integer

         Protected Overrides Sub Append(loggingEvent As LoggingEvent)
            If loggingEvent.Level >= Level.Fatal Then Threading.Interlocked.Increment(FatalCount)
         End Sub
      End Class

      Private Function GetCounter(repository As ILoggerRepository) As FatalCountingAppender
         Dim hierarchy = TryCast(repository, Hierarchy)
         If hierarchy Is Nothing Then Return Nothing
         SyncLock hierarchy
            Dim counter = hierarchy.Root.Appenders.OfType(Of FatalCountingAppender).FirstOrDefault()
            If counter Is Nothing Then
               counter = New FatalCountingAppender With {.Name = "FatalCounter"}
               counter.ActivateOptions()
               hierarchy.Root.AddAppender(counter)
               hierarchy.Configured = True
            End If
            Return counter
         End SyncLock
      End Function

      <Extension>
      Public Function FatalFound(log As ILog) As Boolean
         Dim counter = GetCounter(log.Logger.Repository)
         Return counter IsNot Nothing AndAlso counter.FatalCount > 0
      End Function
   End Module
End Namespace
