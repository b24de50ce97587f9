' Defines an exception that carries a DataConnectErrorCode along with its message and optional
' inner exception, and stores that code under the key "ErrorCode" during serialization so it
' survives a round trip.
Imports System.Runtime.Serialization

Namespace App.Core.DataConnect.Exceptions
''' <summary>
''' Serializable so the exception can cross serialization boundaries.
''' </summary>
<Serializable()> _
Public Class DataConnectException : Inherits Exception

    Private ReadOnly _errorCode As DataConnectErrorCode
    Public ReadOnly Property ErrorCode As DataConnectErrorCode
        Get
            Return _errorCode
        End Get
    End Property

    ''' <summary>
    ''' The error code is fixed at construction and cannot be changed later.
    ''' </summary>
    Sub New(ByVal message As String, ByVal errorCode As DataConnectErrorCode)
        MyBase.New(message)
        _errorCode = errorCode
    End Sub

    Sub New(ByVal message As String, ByVal errorCode As DataConnectErrorCode, ByVal innerException As Exception)
        MyBase.New(message, innerException)
        _errorCode = errorCode
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        ' Reads the code back under the same "ErrorCode" key that GetObjectData writes; if the
        ' keys differed, GetValue would throw when deserializing.
        _errorCode = DirectCast(info.GetValue("ErrorCode", GetType(DataConnectErrorCode)), DataConnectErrorCode)
    End Sub

    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        ' Base data is written first, so the message and inner exception round-trip along with the
        ' code.
        info.AddValue("ErrorCode", _errorCode, GetType(DataConnectErrorCode))
    End Sub
End Class
End namespace
