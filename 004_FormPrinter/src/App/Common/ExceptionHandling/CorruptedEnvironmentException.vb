Namespace App.Common.ExceptionHandling

''' <summary>
''' Stellt eine Ausnahme dar, falls das Programm in einem Zustand ist, der von ihm selbst nicht behoben werden kann,
''' aber auch keinen globalen Fehler darstellt, da das Gesamtsystem immer noch sauber läuft.
''' Grund könnten geänderte Dateien sein oder geänderte Dateirechte, Registry-Keys etc.
''' Der Anwender soll darauf aufmerksam gemacht werden, dass an der lokalen Installation etwas korrupt ist/wurde. 
''' </summary>
Public Class CorruptedEnvironmentException
    Inherits Exception

    ''' <summary>
    ''' Nothing when the constructor received no help URL.
    ''' </summary>
    Private ReadOnly _HelpUrl As String = Nothing

    ''' <summary>
    ''' The message should describe the problem without the URL. HelpUrl carries the URL separately.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Sub New(issueDescriptionWithoutHelpUrlMsg As String, Optional helpUrl As String = Nothing)
        MyBase.New(issueDescriptionWithoutHelpUrlMsg)
        Me._HelpUrl = helpUrl
    End Sub

    <DebuggerStepThrough()>
    Public Sub New(issueDescriptionWithoutHelpUrlMsg As String,
                   innerException As Exception,
                   Optional helpUrl As String = Nothing)
        MyBase.New(issueDescriptionWithoutHelpUrlMsg, innerException)
        Me._HelpUrl = helpUrl
    End Sub

    ''' <summary>
    ''' Liefert eine Url zu einem Artikel in der Knowlagebase, welche weitere hinweise liefert, wie man das Problem lösen kann. 
    ''' </summary>
    Public ReadOnly Property HelpUrl As String
        Get
            Return _HelpUrl
        End Get
    End Property
End Class
End Namespace
