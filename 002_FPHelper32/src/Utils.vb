''' <summary>
''' Holds the application's original working directory and builds temp-file paths in a hidden "tmp"
''' folder beneath it, using the system temp folder as a fallback. OriginalCurrentDirectory must be
''' set before any path is built; the getter throws until then.
''' </summary>
Module Utils
    Private _originalCurrentDirectory As String
    Public Property OriginalCurrentDirectory() As String
        Get
            If _originalCurrentDirectory Is Nothing Then Throw New InvalidOperationException("OriginalCurrentDirectory ist nicht gesetzt")
            Return _originalCurrentDirectory
        End Get
        Set(value As String)
            _originalCurrentDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Erstellt in einem separaten Ordner auss der Applyunterverzeichnis einen eigenen Ordner, unter welchem wird tmp Dateien einlegen kann
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetTmpFilePath() As String
        Dim tmpPath As String = GetLocalTmpFileName()
        ' An empty string signals that a local path could not be built, in which case the system
        ' creates and returns a temp file instead.
        If tmpPath = "" Then Return IO.Path.GetTempFileName() Else Return tmpPath
    End Function
    Public Function GetLocalTmpFileName() As String
        Try
            Dim rnd As New Random()

            Dim chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
            ' Builds eight characters, each drawn at random from A–Z and 0–9.
            Dim fileName = New String(Enumerable.Repeat(chars, 8).[Select](Function(s) s(rnd.Next(s.Length))).ToArray())

            Dim tmpDirectory As String = IO.Path.Combine(OriginalCurrentDirectory, "tmp")
            If Not IO.Directory.Exists(tmpDirectory) Then
                IO.Directory.CreateDirectory(tmpDirectory)
                IO.File.SetAttributes(tmpDirectory, IO.FileAttributes.Hidden)
            End If
            Dim path As String = IO.Path.Combine(tmpDirectory, fileName & ".tmp")
            ' Only returns a free path and does not create the file; when the name is already
            ' taken, it retries recursively with a new random name.
            If IO.File.Exists(path) Then Return GetLocalTmpFileName() Else Return path
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Module
