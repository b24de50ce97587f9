' Builds the main window title: the program name alone when no form is given, otherwise the form
' name, a read-only marker if needed, the program name, a DataConnect read-only marker and, with a
' database connection, the record title.
Imports System.Text
Imports FormPrinter.App.Core.DataModel

Namespace Gui_FP.Gui.FPWindows.MainForm
Public Class TitleBuilder
    Public Function GetTitle(formular As FormularProject, databaseRecordTitle As String) As String
        Dim sb = New StringBuilder()
        If formular Is Nothing Then
            sb.Append(Context.ProgrammName)
        Else
            sb.Append(formular.FormularName(True))
            If formular.FileIsReadonly Then
                sb.Append(" [Schreibgeschützt]")
            End If
            sb.Append(" - ")
            sb.Append(Context.ProgrammName)
            ' Any exception while checking the DataConnect is swallowed, so the title is still
            ' built, just without that marker.
            Try
                If formular.HasDataConnect Then
                    If formular.DataConnect.IsReadOnly Then
                        sb.Append(" [DataConenct schreibgeschützt]")
                    End If
                End If
            Catch ex As Exception
            End Try
            If formular.DatabaseProperties.HasDatabaseConnection Then
                sb.Append(" - Datensatz: " & databaseRecordTitle)
            End If
        End If
        Return sb.ToString()
    End Function
End Class
End Namespace
