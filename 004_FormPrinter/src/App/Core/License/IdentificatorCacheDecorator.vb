' Wraps another identificator so that its identification value is computed only once per decorator
' instance. The key and the comparison are passed straight through to the wrapped object.
Namespace App.Core.License


    Public Class IdentificatorCacheDecorator
        Implements IMachineIdentificator

        Private ReadOnly inner As IMachineIdentificator

        Public Sub New(inner As IMachineIdentificator)
            Me.inner = inner
        End Sub

        Public Function GetIdentificationValue() As String Implements IMachineIdentificator.GetIdentificationValue
            ' A VB Static local in an instance method keeps one copy per instance. The inner
            ' lookup therefore runs on the first call only, and that first result, even Nothing,
            ' is returned on every later call.
            Static result = inner.GetIdentificationValue
            Return result
        End Function

        Public ReadOnly Property IdentificatorKey As String Implements IMachineIdentificator.IdentificatorKey
            Get
                Return inner.IdentificatorKey
            End Get
        End Property

        Public Function IsIdenticMachine(currentIdentificationValue As String,
                            identificationValueToVerify As String) As Boolean Implements IMachineIdentificator.IsIdenticMachine
            Return inner.IsIdenticMachine(currentIdentificationValue, identificationValueToVerify)
        End Function
    End Class
End Namespace
