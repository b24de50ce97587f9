' Immutable pairing of a numeric COM error code with a name and a German user message, used by
' WiaErrorHandler to look up texts for HRESULTs. Identity rests on the code alone: Equals,
' GetHashCode and every = and <> overload compare only the code, so two entries with equal codes
' but different names or messages count as equal.
Namespace App.Common.Scan.WIA
Public Structure ErrorReference

    ''' <summary>
    ''' Exposes the stored Integer code as a String.
    ''' </summary>
    Public ReadOnly Property ErrorCode As String
        <System.Diagnostics.DebuggerStepThrough()>
        Get
            Return _ErrorCode
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private ReadOnly _ErrorCode As Integer

    Public ReadOnly Property ErrorName As String
        <Global.System.Diagnostics.DebuggerStepThrough()>
        Get
            Return Me._ErrorName
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private ReadOnly _ErrorName As String

    Public ReadOnly Property Message As String
        <Global.System.Diagnostics.DebuggerStepThrough()>
        Get
            Return Me._Message
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private ReadOnly _Message As String

    Public Sub New(errorCode As Integer, _
                   errorName As String, _
                   message As String)
        _ErrorCode = errorCode
        _ErrorName = errorName
        _Message = message
    End Sub

    Public Overloads Function Equals(other As ErrorReference) As Boolean
        Return _ErrorCode = other._ErrorCode
    End Function

    Public Overloads Overrides Function Equals(obj As Object) As Boolean
        If ReferenceEquals(Nothing, obj) Then
            Return False
        End If
        Return TypeOf obj Is ErrorReference AndAlso Equals(CType(obj, ErrorReference))
    End Function


    Public Overrides Function GetHashCode() As Integer
        Return _ErrorCode
    End Function

    ''' <summary>
    ''' The Integer overloads let a raw HRESULT be compared directly with an entry, as
    ''' WiaErrorHandler does in its no-device check.
    ''' </summary>
    Public Shared Operator =(a As ErrorReference, b As Integer) As Object
        Return a.ErrorCode = b
    End Operator

    Public Shared Operator =(a As Integer, b As ErrorReference) As Object
        Return a = b.ErrorCode
    End Operator

    Public Shared Operator =(a As ErrorReference, b As ErrorReference) As Object
        Return a.ErrorCode = b.ErrorCode
    End Operator

    ''' <summary>
    ''' Each &lt;&gt; overload negates the matching = overload.
    ''' </summary>
    Public Shared Operator <>(a As ErrorReference, b As Integer) As Object
        Return Not a = b
    End Operator

    Public Shared Operator <>(a As Integer, b As ErrorReference) As Object
        Return Not a = b
    End Operator

    Public Shared Operator <>(a As ErrorReference, b As ErrorReference) As Object
        Return Not a = b
    End Operator
End Structure
End Namespace
