' Tail that ignores its data and argument and returns Nothing as VoidValue, ending a chain without
' doing any work.
Namespace App.Common.ChainTask
Public NotInheritable Class ChainTaskVoidResultTail(Of TData, TArg)
    Inherits ChainTaskTail(Of TData, TArg, VoidValue)

    Public Overrides Function Perform(data As TData, arg As TArg) As VoidValue
        Return Nothing
    End Function
End Class
End Namespace
