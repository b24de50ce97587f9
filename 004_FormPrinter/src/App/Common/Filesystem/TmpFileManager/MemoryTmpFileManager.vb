' Keeps an in-memory XML journal of temporary file paths. Registering appends a TmpFile element.
' Releasing deletes the file from disk, if present, and drops matching journal entries.
' ReleaseUnusedTmpFiles walks every entry and logs how many releases succeeded and failed.
Namespace App.Common.Filesystem.TmpFileManager
    Public Class MemoryTmpFileManager : Implements TmpFileManager
        Private ReadOnly Property Journal As XElement

        Public Sub New()
            Me.Journal = New XElement("TmpFiles")
        End Sub

        Public Sub RegisterTmpFile(ByVal path As String) Implements TmpFileManager.RegisterTmpFile
            If path Is Nothing Then
                Throw New ArgumentNullException("path")
            End If
            Context.Log.IO.TraceEvent(TraceEventType.Verbose, 2, String.Format("MemoryTmpFIleManager: TmpFile registered: {0}", path))
            ' The createdByProcess attribute is always -1 here. Registering the same path twice
            ' adds two entries.
            Me.Journal.Add(New XElement("TmpFile", New XAttribute("createdByProcess", -1), path))
        End Sub

        Public Sub ReleaseTmpFile(ByVal path As String) Implements TmpFileManager.ReleaseTmpFile
            ReleaseTMPFileInternal(path)
        End Sub

        Private Function ReleaseTMPFileInternal(ByVal path As String) As Boolean
            Dim xnmspc = XNamespace.Get("")
            Dim tmpFileXName = xnmspc.GetName("TmpFile")

            Try
                If IO.File.Exists(path) Then
                    IO.File.Delete(path)
                End If
                ' Removes every entry whose text equals path, including duplicates. If the delete
                ' throws, this line is skipped, so the entry stays in the journal for a later
                ' retry.
                Journal.Elements(tmpFileXName).Where(Function(elem) elem.Value = path).Remove()
                Context.Log.IO.TraceEvent(TraceEventType.Verbose, 3, String.Format("MemoryTmpFileManager: TmpFile deleted: {0}", path))
                Return True
            Catch ex As Exception
                Context.Log.IO.TraceEvent(TraceEventType.Error, 1, ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' ownProcessToo is not read, so every journal entry is released either way.
        ''' </summary>
        Public Sub ReleaseUnusedTmpFiles(ByVal ownProcessToo As Boolean) Implements TmpFileManager.ReleaseUnusedTmpFiles
            Dim xnmspc = XNamespace.Get("")
            Dim tmpFileXName = xnmspc.GetName("TmpFile")
            Dim success = 0
            Dim failure = 0
            ' ToArray snapshots the entries because ReleaseTMPFileInternal removes them from
            ' Journal during the loop.
            For Each xElem As XElement In Journal.Elements(tmpFileXName).ToArray()
                If ReleaseTMPFileInternal(xElem.Value) Then
                    success += 1
                Else
                    failure += 1
                End If
            Next
            ' For example, 3 successes and 1 failure log a Warning. Only zero failures logs
            ' Information.
            Context.Log.IO.TraceEvent(If(failure = 0, TraceEventType.Information, TraceEventType.Warning), 4, String.Format("MemoryTmpFileManager: {0} TmpFiles deleted, {1} TmpFiles failed to delete", success, failure))
        End Sub
    End Class
End Namespace
