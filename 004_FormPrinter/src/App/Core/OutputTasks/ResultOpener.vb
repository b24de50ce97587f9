' Two chain links that gather the file paths returned by their inner link across all Perform
' calls, then act on them in Close only when the run succeeded. ExecuteResultOpener opens each
' file with its associated application; ExplorerResultOpener shows the files selected in one
' Explorer window. Close always calls the base Close first, then opens the results. Failures while
' opening never reach the caller: the first variant shows one notice, the second ignores them.
Imports System.Diagnostics
Imports System.IO
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks

    Public Class ExecuteResultOpener(Of TData)
        Inherits FormPrinter.App.Common.ChainTask.ChainTaskLink(Of TData, VoidValue, IEnumerable(Of FilePath))

        Private ReadOnly informUser As Action(Of String, NotificationLevel)

        Public Sub New(inner As ChainTask.IChainTask(Of TData, VoidValue, IEnumerable(Of FilePath)),
                       informUserInteraction As Action(Of String, NotificationLevel))
            MyBase.New(inner)
            If informUserInteraction Is Nothing Then Throw New ArgumentNullException(NameOf(informUserInteraction))
            informUser = informUserInteraction
        End Sub

        ''' <summary>
        ''' Grows with every Perform call and is never cleared, so reusing an instance opens earlier
        ''' files again.
        ''' </summary>
        Private ReadOnly allPaths As New List(Of FilePath)

        Public Overrides Function Perform(data As TData, arg As VoidValue) As IEnumerable(Of FilePath)
            Dim newPaths = inner.Perform(data, arg)
            allPaths.AddRange(newPaths)

            ' Returns the whole accumulated list, not only this call's paths.
            Return allPaths
        End Function

        Public Overrides Sub Close(performSucessfull As Boolean)
            MyBase.Close(performSucessfull)
            If performSucessfull Then ExecuteFilesWithErrHandling(allPaths)
        End Sub

        Private Sub ExecuteFilesWithErrHandling(paths As IEnumerable(Of FilePath))
            Try
                For Each p In paths
                    ' UseShellExecute makes the shell open the file with its associated
                    ' application.
                    Dim startInfo = New ProcessStartInfo(p.Path) With {.UseShellExecute = True}
                    ' Disposing only releases the Process object; the started application keeps
                    ' running.
                    Using proc As New Process() With {.StartInfo = startInfo}
                        proc.Start()
                    End Using
                Next
            Catch ex As Exception
                ' The first failing file ends the loop, so the files after it stay unopened and
                ' only one notice is shown.
                informUser.Invoke("Der Export war erfolgreich, das Ergebnis konnte jedoch nicht geöffnet werden.", NotificationLevel.Notice)
            End Try
        End Sub
    End Class

    Public Class ExplorerResultOpener(Of TData)
        Inherits ChainTask.ChainTaskLink(Of TData, VoidValue, IEnumerable(Of FilePath))

        Public Sub New(inner As ChainTask.IChainTask(Of TData, VoidValue, IEnumerable(Of FilePath)))
            MyBase.New(inner)
        End Sub

        Private ReadOnly allPaths As New List(Of FilePath)

        Public Overrides Function Perform(data As TData, arg As VoidValue) As IEnumerable(Of FilePath)
            ' Same accumulation as ExecuteResultOpener: each call adds its paths and returns the
            ' full list.
            Dim newPaths = inner.Perform(data, arg)
            allPaths.AddRange(newPaths)

            Return allPaths
        End Function

        Public Overrides Sub Close(performSucessfull As Boolean)
            MyBase.Close(performSucessfull)
            If performSucessfull Then ShowResultInExplorerWithErrHandling(allPaths)
        End Sub

        Private Shared Sub ShowResultInExplorerWithErrHandling(paths As IReadOnlyCollection(Of FilePath))
            ' With no paths, no Explorer window is opened.
            If paths.Any Then
                Try
                    Using explorer As New ExplorerSelectItems
                        ' The folder comes from the first path alone; AddFile receives only each
                        ' file's name.
                        explorer.SetFolder(Path.GetDirectoryName(paths.First))
                        For Each p In paths
                            explorer.AddFile(Path.GetFileName(p))
                        Next
                        explorer.Commit()
                    End Using
                Catch ex As Exception
                End Try
            End If
        End Sub

    End Class

End Namespace
