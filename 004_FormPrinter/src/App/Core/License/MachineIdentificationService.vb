' Collects machine identification values from every registered identificator and checks stored
' values against the current machine. Collection runs each identificator on its own task and keeps
' only the results that finished within Timeout. Verification starts one task per known key and
' succeeds as soon as any single identificator reports a match. Faults are logged rather than
' propagated.
Imports System.Diagnostics
Imports System.Runtime.CompilerServices

Namespace App.Core.License
    Public Class MachineIdentificationService
        Implements IMachineIdentificationService

        Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly,
                                                                                      "License")
        Private ReadOnly identificators As IMachineIdentificator()
        ''' <summary>
        ''' Applies only to GetIdentificationTuplesAsync; verification waits for its tasks without
        ''' this limit.
        ''' </summary>
        Public Property Timeout As TimeSpan

        Public Sub New(identificators As IEnumerable(Of IMachineIdentificator))
            Timeout = TimeSpan.FromSeconds(5)
            Me.identificators = identificators.ToArray()
        End Sub

        Private Function CreateVerificationstasks(
            identificationTuples As IEnumerable(Of KeyValuePair(Of String, String))) As _
            List(Of Task(Of Boolean))
            Dim tasklist As New List(Of Task(Of Boolean))
            For Each identificationTuple In identificationTuples
                Dim currentKey = identificationTuple.Key
                Dim valueToVerify = identificationTuple.Value
                ' If several identificators share a key, only the first one in the array is used.
                Dim identificator As IMachineIdentificator = identificators.FirstOrDefault(Function(v) _
                                                                                                   v.IdentificatorKey =
                                                                                                   currentKey)

                If identificator Is Nothing Then
                    ' Unknown keys are logged and skipped, so they can neither confirm nor reject
                    ' the machine.
                    logger.InfoFormat("Unbekannter Maschinen-Identifkator ""{0}""", currentKey)
                Else
                    ' Each task reads the current value itself, so slow lookups such as WMI
                    ' queries run in parallel.
                    tasklist.Add(Task.Run(Function() _
                                            identificator.IsIdenticMachine(identificator.GetIdentificationValue(),
                                                                           valueToVerify)))
                End If
            Next
            Return tasklist
        End Function

        Public Async Function GetIdentificationTuplesAsync() As Task(Of KeyValuePair(Of String, String)()) _
            Implements IMachineIdentificationService.GetIdentificationTuplesAsync

            Dim getValuesTasks As Task(Of KeyValuePair(Of String, String))() =
                    identificators.Select(Function(identificator) _
                                                    Task.Run(Function() _
                                                                New KeyValuePair(Of String, String)(identificator.IdentificatorKey,
                                                                        identificator.GetIdentificationValue()))
                                         ).ToArray()
            Dim sinceTimeRequest = Stopwatch.StartNew()
            ' This returns when all lookups finish or the delay ends, whichever comes first.
            ' Lookups still running are not cancelled; they are simply left out of the result.
            Await Task.WhenAny(Task.WhenAll(getValuesTasks), Task.Delay(Timeout)).ConfigureAwait(False)
            logger.DebugFormat("MachineIdentification in {0}ms ermittelt", sinceTimeRequest.ElapsedMilliseconds)
            ' Faulted and unfinished tasks are dropped. With two identificators, where one throws
            ' and one succeeds, the array holds one pair.
            Return getValuesTasks.Where(Function(t) t.IsCompleted And Not t.IsFaulted).Select(Function(t) t.Result).ToArray
        End Function


        Public Async Function VerifySameIdentificationAsync(identificationTuples As IEnumerable(Of KeyValuePair(Of String, String))) As _
            Task(Of Boolean) Implements IMachineIdentificationService.VerifySameIdentificationAsync

            Dim verificationTasks As List(Of Task(Of Boolean)) = CreateVerificationstasks(identificationTuples)

            ' The answer is True if at least one identificator matches. No tuples, or only unknown
            ' keys, give an empty list and therefore False.
            Return Await WaitUntilTrueResultAsync(verificationTasks)
        End Function

        Private Shared Async Function WaitUntilTrueResultAsync(tasks As List(Of Task(Of Boolean))) As _
            Task(Of Boolean)
            Dim completedTask As Task(Of Boolean)
            ' Tasks are taken as they complete. Each one that is finished and not True is removed
            ' until none remain, so one early True ends the wait and the rest keep running
            ' unobserved.
            Do Until Not tasks.Any
                completedTask = Await Task.WhenAny(tasks)
                If completedTask.IsFaulted Then _
                    logger.Info("MachineVerficator hat eine Exception geworfen", completedTask.Exception)
                ' A faulted task counts as a non-match; reading Result is skipped for it, since
                ' that would rethrow.
                If Not completedTask.IsFaulted AndAlso completedTask.Result Then Return True
                tasks.Remove(completedTask)
            Loop

            Return False
        End Function
    End Class
End Namespace
