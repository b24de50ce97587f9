' Holds an exception's type name, message, stack trace and inner exception as plain strings, so an
' exception raised inside the separate helper process can still be described in this process.
' Parse builds such a chain from the helper's error XML, recursing once for each nested
' InnerException element.
Imports System.Xml.Linq

Namespace App.Common.Bridge32
Public Class Bridge32ExceptionInfo

    ''' <summary>
    ''' Liefert den Type der Ausnahme als String.
    ''' Bsp.:System.OutofMemoryException
    ''' </summary>
    Public ReadOnly Property ExceptionType As String

    Public ReadOnly Property Message As String

    Public ReadOnly Property StackTrace As String

    Public ReadOnly Property InnerException As Bridge32ExceptionInfo

    Public Sub New(exceptionType As String, message As String, stackTrace As String)
        Me.ExceptionType = exceptionType
        Me.Message = message
        Me.StackTrace = stackTrace
    End Sub

    Public Sub New(exceptionType As String, message As String, stackTrace As String, innerException As Bridge32ExceptionInfo)
        Me.New(exceptionType, message, stackTrace)
        Me.InnerException = innerException
    End Sub

    ''' <summary>
    ''' Elements(...).Value yields the text of the first matching child, or Nothing when that child
    ''' is missing, so absent elements leave the corresponding property Nothing rather than failing.
    ''' </summary>
    Public Shared Function Parse(errorXml As XElement) As Bridge32ExceptionInfo

        ' The names are taken from the empty namespace, so these elements are only found when the
        ' XML puts them in no namespace.
        Dim bFPNamespace = XNamespace.Get("")
        Dim xnExceptionType = bFPNamespace.GetName("ExceptionType")
        Dim xnMessage = bFPNamespace.GetName("ExceptionMessage")
        Dim xnStackTrace = bFPNamespace.GetName("ExceptionStackTrace")

        Dim exceptionType As String
        Dim message As String
        Dim stackTrace As String

        exceptionType = errorXml.Elements(xnExceptionType).Value
        message = errorXml.Elements(xnMessage).Value
        stackTrace = errorXml.Elements(xnStackTrace).Value

        ' Only the first InnerException child is followed, and each level recurses; for example,
        ' two nested InnerException elements produce a chain of three infos.
        Dim xIerEx = errorXml.Elements("InnerException").FirstOrDefault
        Dim ierEx As Bridge32ExceptionInfo = Nothing
        If xIerEx IsNot Nothing Then
            ierEx = Parse(xIerEx)
        End If
        Dim bridgeExInfo = New Bridge32ExceptionInfo(exceptionType, message, stackTrace, ierEx)

        Return bridgeExInfo
    End Function

End Class
End Namespace
