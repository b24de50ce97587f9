''' <summary>
''' Serializable holder pairing a byte array with a type label string; both are set once in the
''' constructor and exposed read-only, the array kept as passed.
''' </summary>
<Serializable()>
Public Class DataNode
    Public Sub New(ByVal data() As Byte, ByVal dataType As String)
        _Data = data
        _DataType = dataType
    End Sub

    Public ReadOnly Property Data() As Byte()
        Get
            Return _Data
        End Get
    End Property
    Private ReadOnly _Data() As Byte

    Public ReadOnly Property DataType() As String
        Get
            Return _DataType
        End Get
    End Property
    Private ReadOnly _DataType As String

End Class
