' Builds ChainTaskLink wrappers that change one part of an IChainTask signature: data between
' single items and sequences, results into one-element sequences, flattened sequences or
' VoidValue, and the argument by transformation or substitution. A wrapper forwards
' InitializePerform and Close to its inner task through ChainTaskLink unless it overrides them, so
' the wrapped chain sees the same initialize, perform, close order as the outer caller.
Imports FormPrinter.App.Common.Utils

Namespace App.Common.ChainTask
Public Module ChainTaskFactory

    ''' <summary>
    ''' The outer side takes single items and the inner task takes sequences, so each item is
    ''' wrapped in a one-element array.
    ''' </summary>
    Private Class WidenDataToIEnumerable(Of TData, TArg, TResult)
        Inherits ChainTaskLink(Of TData, TArg, TResult, IEnumerable(Of TData), TArg, TResult)

        Public Sub New(inner As IChainTask(Of IEnumerable(Of TData), TArg, TResult))
            MyBase.New(inner)
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of TData))
            ' Each record becomes its own one-element group, matching the groups passed to Perform.
            inner.InitializePerform(allData.Select(Function(d) DirectCast(New TData() {d}, IEnumerable(Of TData))))
        End Sub

        ''' <summary>
        ''' For example, Perform(x, a) calls inner.Perform({x}, a).
        ''' </summary>
        Public Overrides Function Perform(data As TData, arg As TArg) As TResult
            Return inner.Perform({data}, arg)
        End Function

    End Class

    ''' <summary>
    ''' Stellt den umgekehrten Weg von <see cref="WidenDataToIEnumerable"/> dar.
    ''' Die <see cref="ReduceDataFromIenumerable.Perform(data, arg)"/> Funktion wird pro Datensatz 
    ''' im enumerable aufgerufen und leitet diese mit dem eigenen Argument <paramref name="arg"/>
    ''' an den Inner weiter.
    ''' 
    ''' Es wird erwartet, dass dieser <see cref="IChainTask(Of TData, TArg, TResult)"/> nur einen einzigen
    ''' Datensatz erhält.
    ''' </summary>
    Private Class ReduceDataFromIenumerable(Of TData, TArg, TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of TData), TArg, TResult, TData, TArg, TResult)

        Public Sub New(inner As IChainTask(Of TData, TArg, TResult))
            MyBase.New(inner)
        End Sub

        ''' <summary>
        ''' The inner task is initialized with allData passed through Flatten, so it matches the
        ''' single items it receives in Perform.
        ''' </summary>
        Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of TData)))
            inner.InitializePerform(allData.Flatten)
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of TData), arg As TArg) As TResult
            ' Count enumerates the sequence. An empty sequence passes this check, and
            ' FirstOrDefault then hands the inner task the default value of TData.
            If data.Count > 1 Then Throw New ArgumentException("Dieser Chaintask kann nur einen Datensatz zur Zeit verarbeiten")
            Return inner.Perform(data.FirstOrDefault, arg)
        End Function

    End Class

    ''' <summary>
    ''' Wraps an inner task that returns a sequence of sequences and passes its result through
    ''' Flatten.
    ''' </summary>
    Private Class FlattenTResult(Of TData, TArg, TResult)
        Inherits ChainTaskLink(Of TData, TArg, IEnumerable(Of TResult), TData, TArg, IEnumerable(Of IEnumerable(Of TResult)))

        Public Sub New(inner As IChainTask(Of TData, TArg, IEnumerable(Of IEnumerable(Of TResult))))
            MyBase.New(inner)
        End Sub

        Public Overrides Function Perform(data As TData, arg As TArg) As IEnumerable(Of TResult)
            Return inner.Perform(data, arg).Flatten()
        End Function

    End Class

    ''' <summary>
    ''' Despite its name, this returns a task that takes single items and feeds them to a task that
    ''' expects sequences.
    ''' </summary>
    Public Function WithRemovedEnumerableInData(Of TData, TArg, TResult)(instanceToChange As IChainTask(Of IEnumerable(Of TData), TArg, TResult)) As IChainTask(Of TData, TArg, TResult)
        Return New WidenDataToIEnumerable(Of TData, TArg, TResult)(instanceToChange)
    End Function

    ''' <summary>
    ''' Returns a task that takes sequences of at most one item and feeds that item to a task that
    ''' expects single items.
    ''' </summary>
    Public Function AsEnumerableDataAdapter(Of TData, TArg, TResult)(instanceToChange As IChainTask(Of TData, TArg, TResult)) As IChainTask(Of IEnumerable(Of TData), TArg, TResult)
        Return New ReduceDataFromIenumerable(Of TData, TArg, TResult)(instanceToChange)
    End Function

    ''' <summary>
    ''' Builds a link through factoryMethod that sees a fixed TArg argument, while the whole chain
    ''' is driven by TNewArg. The outer exchanger stores the caller's argument in currentArg and
    ''' gives the link usedArgumentForInstance; the inner exchanger ignores whatever argument the
    ''' link passes and hands currentArg to inner. For example, Perform(d, 5) sets currentArg to 5,
    ''' the link runs with usedArgumentForInstance, and inner receives 5.
    ''' </summary>
    Public Function CreateWithOtherArgument(Of TData, TArg, TResult, TInnerData, TInnerArg, TInnerResult, TNewArg)(
                         factoryMethod As Func(Of IChainTask(Of TInnerData, TInnerArg, TInnerResult), ChainTaskLink(Of TData, TArg, TResult, TInnerData, TInnerArg, TInnerResult)),
                         inner As IChainTask(Of TInnerData, TNewArg, TInnerResult),
                         Optional usedArgumentForInstance As TArg = Nothing) As IChainTask(Of TData, TNewArg, TResult)

        ' Captured by both lambdas and shared by every call of the returned task, so each inner
        ' call sees the argument of the latest outer Perform.
        Dim currentArg As TNewArg

        Dim excangeArgTask = New ExcangeArgChainTask(Of TInnerData, TInnerArg, TInnerResult, TNewArg)(
            inner,
            Function(trashArg) currentArg
            )

        Dim result = New ExcangeArgChainTask(Of TData, TNewArg, TResult, TArg)(
            factoryMethod(excangeArgTask),
            Function(arg)
                currentArg = arg
                Return usedArgumentForInstance
            End Function)


        Return result
    End Function

    ''' <summary>
    ''' Each Perform converts the outer argument with argTransformation before calling inner;
    ''' InitializePerform and Close pass through unchanged.
    ''' </summary>
    Public Function WithTransformatedArgument(Of TData, TArg, TResult, TTransformedOuterArg)(
                                        inner As IChainTask(Of TData, TArg, TResult),
                                        argTransformation As Func(Of TTransformedOuterArg, TArg)
                                        ) As IChainTask(Of TData, TTransformedOuterArg, TResult)

        Return New ExcangeArgChainTask(Of TData, TTransformedOuterArg, TResult, TArg)(
                inner,
                argTransformation
        )

    End Function

    Public Function WithFlattenResult(Of TData, TArg, TResult)(instanceToChange As IChainTask(Of TData, TArg, IEnumerable(Of IEnumerable(Of TResult)))) As IChainTask(Of TData, TArg, IEnumerable(Of TResult))
        Return New FlattenTResult(Of TData, TArg, TResult)(instanceToChange)
    End Function

    ''' <summary>
    ''' Calls the inner task only for its effects and discards its result, returning the default
    ''' VoidValue.
    ''' </summary>
    Private Class VoidTResult(Of TData, TArg, TResult)
        Inherits ChainTaskLink(Of TData, TArg, VoidValue, TData, TArg, TResult)

        Public Sub New(inner As IChainTask(Of TData, TArg, TResult))
            MyBase.New(inner)
        End Sub

        Public Overrides Function Perform(data As TData, arg As TArg) As VoidValue
            inner.Perform(data, arg)
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Hands the single result of the inner task on as a sequence of one element, for links that
    ''' collect the results of several inner calls (the groupings).
    ''' </summary>
    Private Class EnumerableTResult(Of TData, TArg, TResult)
        Inherits ChainTaskLink(Of TData, TArg, IEnumerable(Of TResult), TData, TArg, TResult)

        Public Sub New(inner As IChainTask(Of TData, TArg, TResult))
            MyBase.New(inner)
        End Sub

        Public Overrides Function Perform(data As TData, arg As TArg) As IEnumerable(Of TResult)
            Return {inner.Perform(data, arg)}
        End Function
    End Class

    Public Function AsEnumerableResultAdapter(Of TData, TArg, TResult)(instanceToChange As IChainTask(Of TData, TArg, TResult)) As IChainTask(Of TData, TArg, IEnumerable(Of TResult))
        Return New EnumerableTResult(Of TData, TArg, TResult)(instanceToChange)
    End Function

    Public Function AsVoidResultAdapter(Of TData, TArg, TResult)(instanceToChange As IChainTask(Of TData, TArg, TResult)) As IChainTask(Of TData, TArg, VoidValue)
        Return New VoidTResult(Of TData, TArg, TResult)(instanceToChange)
    End Function

End Module
End Namespace
