' Runs a delegate and catches any exception whose exact runtime type appears in
' CatchExceptionTypes. When it catches one, it records the exception with the current stack and
' returns the default value instead of rethrowing. Recorded entries build up for the life of the
' instance and are read through CatchedExceptions and HasCatchedErrors. Nothing in the class
' clears them.
Namespace App.Common.Utils
    Public Class ErrorCatcher
        Private ReadOnly _catchedExceptions As New List(Of ExceptionInfo)

        Public Property CatchExceptionTypes As IEnumerable(Of Type) = {GetType(Exception)}

        Public ReadOnly Property CatchedExceptions As IEnumerable(Of ExceptionInfo)
            Get
                Return _catchedExceptions
            End Get
        End Property

        Public ReadOnly Property HasCatchedErrors As Boolean
            Get
                Return CatchedExceptions.Any()
            End Get
        End Property

        Public Sub InvokeCatchable(ByVal action As Action)
            ' The action is wrapped as a function returning Nothing so both overloads share one
            ' catch path; the inferred Object result is dropped.
            InvokeCatchable(Function()
                                action.Invoke()
                                Return Nothing
                            End Function)
        End Sub

        Public Function InvokeCatchable(Of T)(ByVal fun As Func(Of T)) As T
            Try
                Return fun.Invoke()
            Catch ex As Exception When CatchExceptionTypes.Any(Function(elem) elem Is ex.GetType())
                ' Environment.StackTrace is read inside the handler, so it shows the stack of this
                ' catch; the throw site stays in ex.StackTrace.
                _catchedExceptions.Add(New ExceptionInfo(ex, Environment.StackTrace))
                Return Nothing
            End Try
        End Function

        Public Class ExceptionInfo
            Private ReadOnly _exception As Exception
            Private ReadOnly _environmentStackTrace As String

            Public ReadOnly Property Exception As Exception
                Get
                    Return _exception
                End Get
            End Property

            Public ReadOnly Property EnvironmentStackTrace As String
                Get
                    Return _environmentStackTrace
                End Get
            End Property

            Public Sub New(ByVal exception As Exception, ByVal environmentStackTrace As String)
                If exception Is Nothing Then
                    Throw New ArgumentNullException("exception")
                End If

                If environmentStackTrace Is Nothing Then
                    Throw New ArgumentNullException("environmentStackTrace")
                End If

                Me._exception = exception
                Me._environmentStackTrace = environmentStackTrace
            End Sub

        End Class
    End Class
End Namespace
