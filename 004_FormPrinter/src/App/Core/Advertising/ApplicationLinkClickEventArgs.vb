Namespace App.Core.Advertising
''' <summary>
''' A command from an application link inside the ad page, split into keys and values.
''' </summary>
Public Class ApplicationLinkClickEventArgs
    Inherits EventArgs

    Private ReadOnly _closeAdvertisingWindow As Boolean
    Private ReadOnly _commandType As ApplicationLinkClickCommandType

    Private ReadOnly _data As Dictionary(Of String, String)

    Public Sub New(closeAdvertisingWindow As Boolean, commandType As ApplicationLinkClickCommandType, data As Dictionary(Of String, String))
        _closeAdvertisingWindow = closeAdvertisingWindow
        _commandType = commandType
        _data = data
    End Sub

    ''' <summary>
    ''' Erzeugt ein neues Objekt vom Typ <see cref="ApplicationLinkClickEventArgs"/> aus den übergebenen Werten.
    ''' </summary>
    ''' <param name="command">command-String im Format "paramKey1=value1&amp;paramKey2=value2..."</param>
    ''' <returns>Neu erzeugte EventArgs-Instanz</returns>
    Public Shared Function Parse(command As String) As ApplicationLinkClickEventArgs
        Dim data As New Dictionary(Of String, String)()
        Try
            ' Empty segments from "&&" or a trailing "&" are dropped.
            Dim dataPairs() As String = command.Split(New Char() {"&"c}, StringSplitOptions.RemoveEmptyEntries)

            FillDictionary(dataPairs, data)

            ' Both keys are required. A missing key, a null command or a bad value all surface as
            ' ArgumentException with the cause as inner exception. Example:
            ' "command=2&closeAdvertisingWindow=0&goal=hakuna%20Matata" gives command 2, close
            ' False, goal "hakuna Matata".
            Dim closeAdvertisingWindow = CBool(data("closeAdvertisingWindow"))
            ' The number is cast without checking it is a defined member, so unknown values reach
            ' the handler's Case Else.
            Dim commandType = CType(CInt(data("command")), ApplicationLinkClickCommandType)
            Return New ApplicationLinkClickEventArgs(closeAdvertisingWindow, commandType, data)
        Catch ex As Exception
            Throw New ArgumentException("Ungültiger Command", ex)
        End Try
    End Function


    Public ReadOnly Property CommandType As ApplicationLinkClickCommandType
        Get
            Return _commandType
        End Get
    End Property

    Public ReadOnly Property CloseAdvertisingWindow As Boolean
        Get
            Return _closeAdvertisingWindow
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Wert zurück, der beim Parsen des Commands für den Key <paramref name="key"/> ermittelt wurde.
    ''' Hinweise: die Klasse kann nicht jeden denkbaren Command korrekt parsen - tatsächlich sind nur die FP-Default-Command-Keys 
    ''' wie closeAdvertisingWindow, command, goal, url, etc. zuverlässig parsebar. Da die übergebene Url wiederholt per Uri.Unescape entescaped
    ''' wird, dürfen Commands niemals mehrfach encoded werden.
    ''' </summary>
    ''' <param name="key">CommandKey</param>
    ''' <returns>Den Kommandowert bei Erfolg, andernfalls null</returns>
    Public Function GetDataOrNull(key As String) As String
        ' Keys use the default comparer, so lookups are case-sensitive.
        If _data.ContainsKey(key) Then
            Return _data(key)
        End If

        Return Nothing
    End Function

    Private Shared Sub FillDictionary(dataPairs As String(), data As Dictionary(Of String, String))
        For Each dataPair In dataPairs
            ' Zerlegen in key bzw. value
            Dim keyValue = dataPair.Split(New Char() {"="c})
            ' A value containing a raw "=" is rejected, so it must arrive encoded as %3D.
            If keyValue.Count <> 2 Then Throw New InvalidOperationException("Syntaxfehler - es wurde pro Part genau ein Gleichheitszeichen erwartet")

            ' A repeated key fails the whole parse instead of overwriting the first value.
            If data.ContainsKey(keyValue(0)) Then Throw New InvalidOperationException("Der Key wurde bereits festgelegt")
            ' Only the value is decoded, and only once. UrlDecode also turns "+" into a space.
            data.Add(keyValue(0), System.Web.HttpUtility.UrlDecode(keyValue(1)))
        Next
    End Sub

End Class
End Namespace
