Imports System.IO

Namespace App.Common.IOTools
    ''' <summary>
    ''' Merkt, ob die Datei <see cref="FilePath"/> von außen geändert wurde, während die Überwachung
    ''' eingeschaltet war. Maßgeblich ist der Änderungszeitpunkt der Datei beim Einschalten (bzw.
    ''' beim letzten <see cref="PopFileSourceChanged"/>); eigene Schreibvorgänge geschehen bei
    ''' ausgeschalteter Überwachung und zählen daher nicht.
    ''' </summary>
    Public Class FileChangeWatcher
        Private _filePath As String
        Private _enableMonitoring As Boolean
        Private knownWriteTime As DateTime

        Public Property FilePath As String
            Get
                Return _filePath
            End Get
            Set(value As String)
                _filePath = value
                RememberWriteTime()
            End Set
        End Property

        Public ReadOnly Property HasFilePath As Boolean
            Get
                Return Not String.IsNullOrEmpty(_filePath)
            End Get
        End Property

        Public Property EnableMonitoring As Boolean
            Get
                Return _enableMonitoring
            End Get
            Set(value As Boolean)
                If value AndAlso Not _enableMonitoring Then RememberWriteTime()
                _enableMonitoring = value
            End Set
        End Property

        ''' <summary>True, wenn die Datei seit dem Einschalten geändert wurde (ohne den Stand zurückzusetzen)</summary>
        Public Function PeekFileSourceChanged() As Boolean
            Return EnableMonitoring AndAlso HasFilePath AndAlso CurrentWriteTime() <> knownWriteTime
        End Function

        ''' <summary>wie <see cref="PeekFileSourceChanged"/>, merkt sich danach den aktuellen Stand</summary>
        Public Function PopFileSourceChanged() As Boolean
            Dim result = PeekFileSourceChanged()
            If result Then RememberWriteTime()
            Return result
        End Function

        Private Sub RememberWriteTime()
            knownWriteTime = CurrentWriteTime()
        End Sub

        Private Function CurrentWriteTime() As DateTime
            If Not HasFilePath Then Return DateTime.MinValue
            Try
                ' für eine gelöschte Datei liefert File.GetLastWriteTimeUtc einen festen Wert (1601)
                Return File.GetLastWriteTimeUtc(_filePath)
            Catch ex As Exception
                Return DateTime.MinValue
            End Try
        End Function
    End Class
End Namespace
