' Defines an exception that carries a DataConnectErrorCode alongside the usual message and inner
' exception, and keeps that code through serialization by writing it under the key "ErrorCode" in
' GetObjectData and reading it back under the same key in the protected constructor.
Namespace App.Core.DataConnect
    <Serializable()>
    Public Class DataConnectException : Inherits Exception
        ''' <summary>
        ''' Each constructor sets this field once, so the code is fixed after construction.
        ''' </summary>
        Private ReadOnly _errorCode As DataConnectErrorCode

        ReadOnly Property ErrorCode As DataConnectErrorCode
            Get
                Return _errorCode
            End Get
        End Property

        Public Sub New(message As String, errorCode As DataConnectErrorCode)
            MyBase.New(message)

            _errorCode = errorCode
        End Sub

        Public Sub New(message As String, errorCode As DataConnectErrorCode, innerException As Exception)
            MyBase.New(message, innerException)

            _errorCode = errorCode
        End Sub

        ''' <summary>
        ''' No message is passed, so Message falls back to the default Exception text.
        ''' </summary>
        Public Sub New(errorCode As DataConnectErrorCode)
            _errorCode = errorCode
        End Sub

        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            ' The key must match the one written in GetObjectData, or GetValue throws when the
            ' entry is missing.
            _errorCode = CType(info.GetValue("ErrorCode", GetType(DataConnectErrorCode)), DataConnectErrorCode)
        End Sub

        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            ' The base fields are stored first, then the code is added beside them.
            info.AddValue("ErrorCode", _errorCode, GetType(DataConnectErrorCode))
        End Sub
    End Class
End Namespace
