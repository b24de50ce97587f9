' Runs a chain task over a data set: InitializePerform once with all data, Perform once per item
' with the shared argument, then Close(True); if any step throws, Close(False) is called and the
' exception is rethrown.
Namespace App.Common.ChainTask
Module ChainTaskExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function Start(Of TData, TArg, TResult)(
                        task As IChainTask(Of TData, TArg, TResult),
                        data As IEnumerable(Of TData),
                        arg As TArg) As IEnumerable(Of TResult)
        Try
            task.InitializePerform(data)
            ' ToArray runs every Perform before Close; a lazy sequence would run after the task
            ' was closed.
            Dim result = data.Select(Function(v) task.Perform(v, arg)).ToArray
            task.Close(True)
            Return result
        Catch ex As Exception
            task.Close(False)
            Throw
        End Try

    End Function
End Module
End Namespace
