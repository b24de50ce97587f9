Imports FormPrinter.App.Common.Utils.Extensions
Imports FormPrinter.App.Common.ChainTask
Imports System.IO
Imports PdfSharp.Pdf
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Rendering.OutputTasks
Imports System.Drawing.Imaging
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.DataConnect

Namespace App.Core.Rendering.OutputTasks

    ''' <summary>
    ''' Schreibt eine Liste von Bildern in einen Stream. Das geschieht in der Weise, dass sich die Bilder in dem Stream als eigenständige Tiffseiten befinden.
    ''' </summary>
    ''' <typeparam name="TOutputData">Extraparameter der Rendertasks</typeparam>
    Public Class MultiPageTiffWriter(Of TOutputData)
        Inherits ChainTaskLink(Of IEnumerable(Of TOutputData), Stream, VoidValue, TOutputData, VoidValue, Image)

        Sub New(ByVal inner As App.Common.ChainTask.IChainTask(Of TOutputData, VoidValue, Image))
            MyBase.New(inner)
        End Sub

        ''' <summary>
        ''' glättet die übergebene Liste von Listen
        ''' </summary>
        Public Overrides Sub InitializePerform(ByVal allData As System.Collections.Generic.IEnumerable(Of System.Collections.Generic.IEnumerable(Of TOutputData)))
            ' The inner task renders one image per item, so the per-output lists are flattened
            ' before announcing them.
            inner.InitializePerform(allData.Flatten)
        End Sub


        ''' <summary>
        ''' schreibt die dargestellten Images in den Stream
        ''' </summary>
        ''' <param name="data">die Images, die geschrieben werden sollen</param>
        ''' <param name="stream">der in sie geschrieben werden soll</param>
        Public Overrides Function Perform(ByVal data As System.Collections.Generic.IEnumerable(Of TOutputData), ByVal stream As System.IO.Stream) As VoidValue
            ' With no data nothing is written, so a file created by FileStorer stays empty.
            If data.Any Then

                Dim imgs = GetImages(data)
                Dim first = imgs.First
                Dim codec = ImageFormat.Tiff.GetImageDecoder()
                Dim ep = New EncoderParameters(1)
                ' MultiFrame on the first Save starts a multi-page TIFF in the stream. The
                ' following pages must be appended through SaveAdd on this same first image.
                ep.Param(0) = New EncoderParameter(Encoder.SaveFlag, CLng(EncoderValue.MultiFrame))
                first.Save(stream, codec, ep)
                ep.Param(0) = New EncoderParameter(Encoder.SaveFlag, CLng(EncoderValue.FrameDimensionPage))
                For Each toAdd In imgs.Skip(1)
                    first.SaveAdd(toAdd, ep)
                Next
                ' The Flush frame closes the multi-page file. Without it the TIFF in the stream is
                ' left unfinished.
                ep.Param(0) = New EncoderParameter(Encoder.SaveFlag, CLng(EncoderValue.Flush))
                first.SaveAdd(ep)
                ' The images are released only after the flush, because the first image holds the
                ' open encoder until then.
                ReleaseImages(imgs)
            End If
        End Function

        ''' <summary>
        ''' Gibt die Bilder frei
        ''' </summary>
        ''' <param name="images">die Bilder</param>
        Private Shared Sub ReleaseImages(ByVal images As IEnumerable(Of Image))
            For Each img In images
                img.Dispose()
            Next
        End Sub

        ''' <summary>
        ''' Führt alle Daten mit dem internen Outputtask aus und gibt eine Liste von Images zurück
        ''' </summary>
        ''' <param name="data">die zu verarbeitenden Daten</param>
        ''' <returns>Die erzeugten Images</returns>
        Private Function GetImages(ByVal data As System.Collections.Generic.IEnumerable(Of TOutputData)) As IEnumerable(Of Image)

            ' ToArray runs the inner task once per item and keeps those images, so First, Skip(1)
            ' and ReleaseImages all see the same instances. Without it, each enumeration would
            ' render and leak a fresh set.
            Return data.Select(Function(d) inner.Perform(d, Nothing)).ToArray

        End Function
    End Class

    ''' <summary>
    ''' Schreibt ein Document in einen Stream
    ''' </summary>
    ''' <typeparam name="TOutputData">Extraparameter der Rendertasks</typeparam>
    Public Class PdfFileWriter(Of TOutputData)
        Inherits ChainTaskLink(Of TOutputData, Stream, VoidValue, TOutputData, VoidValue, PdfDocument)

        Sub New(ByVal inner As App.Common.ChainTask.IChainTask(Of TOutputData, VoidValue, PdfDocument))
            MyBase.New(inner)
        End Sub

        ''' <summary>
        ''' Fügt den Output des internen Tasks in den Stream ein und gibt das Document frei
        ''' </summary>
        ''' <param name="data">die verarbeiteten Daten</param>
        ''' <param name="stream">In den Stream werden sie geschrieben</param>
        Public Overrides Function Perform(ByVal data As TOutputData, ByVal stream As Stream) As VoidValue
            Dim doc = inner.Perform(data, Nothing)
            ' False leaves the stream open, so the FileStream is closed by the Using block in
            ' FileStorer.
            doc.Save(stream, False)
            ' The document is released right after saving, since it is used only for this one
            ' output.
            doc.Dispose()
        End Function

        Public Overrides Sub InitializePerform(ByVal allData As IEnumerable(Of TOutputData))
            inner.InitializePerform(allData)
        End Sub

    End Class

    ''' <summary>
    ''' Speichert die übergebenen Daten in einer Datei
    ''' </summary>
    ''' <typeparam name="TOutputData">Extraparameter der Rendertasks</typeparam>
    Public Class FileStorer(Of TOutputData)
        Inherits ChainTaskLink(Of TOutputData, FilePath, VoidValue, TOutputData, System.IO.Stream, VoidValue)

        Sub New(ByVal Inner As App.Common.ChainTask.IChainTask(Of TOutputData, System.IO.Stream, VoidValue))
            MyBase.New(Inner)
        End Sub

        Public Overrides Sub InitializePerform(ByVal allData As IEnumerable(Of TOutputData))
            inner.InitializePerform(allData)
        End Sub

        ''' <summary>
        ''' Speichert die übergebenen Daten im Pfad path
        ''' </summary>
        ''' <param name="data">die zu verarbeitenden Daten</param>
        ''' <param name="path">der Pfad an dem sie gespeichert werden sollen</param>
        Public Overrides Function Perform(ByVal data As TOutputData, ByVal path As FilePath) As VoidValue
            ' The path comes from PathGenerator. Without it there is nowhere to write.
            If path Is Nothing Then _
                Throw New InvalidOperationException("Der Pfad wurde noch nicht festgelegt")
            ' FileMode.Create truncates an existing file. The decision to overwrite was already
            ' taken in PathGenerator.
            Using fs As New FileStream(CStr(path), FileMode.Create)
                MyBase.Inner.Perform(data, fs)
            End Using
        End Function


    End Class

    ''' <summary>
    ''' Generiert für die übergebenen Daten einen Pfad.
    ''' </summary>
    Public Class PathGenerator
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), VoidValue,
                                 FilePath, IEnumerable(Of PageWithContent), FilePath, VoidValue)
        ''' <summary>
        ''' Berechnet für alle durch InitializePerform angekündigten Daten den Pfad
        ''' </summary>
        ''' <param name="allData">die Datensätze für die Pfade berechnet werden sollen</param>
        Public Overrides Sub InitializePerform(ByVal allData As System.Collections.Generic.IEnumerable(Of System.Collections.Generic.IEnumerable(Of PageWithContent)))
            ' Paths must exist before any Perform, which looks them up per page. So they are
            ' computed from all announced pages before the inner task is initialised.
            FindAppropriatePaths(allData.Flatten)
            inner.InitializePerform(allData)
        End Sub

        Public ReadOnly Property Paths() As System.Collections.Generic.IEnumerable(Of FilePath)
            Get
                Return _Paths
            End Get
        End Property
        Private _Paths As IEnumerable(Of FilePath)

        Dim ReadOnly pageNumberProvider As Func(Of AppWorkspace.AppWorkspace.AppWorkspacePage, Integer)
        Dim ReadOnly pathBuilder As IPathBuilder
        Private ReadOnly askUser As Func(Of String, NotificationLevel, Boolean)
        ''' <summary>
        ''' This is replaced on each InitializePerform, so paths from an earlier run are not reused.
        ''' </summary>
        Dim targetPaths As New Dictionary(Of PageWithContent, FilePath)

        ''' <summary>
        ''' By default the user is asked whenever a target file already exists.
        ''' </summary>
        Public Property AskForOverrides As OverrideAskBehaviour = OverrideAskBehaviour.AskIfFileExists

        Private ReadOnly Property ShouldAskForOverrides() As Boolean
            Get
                Select Case AskForOverrides
                    Case OverrideAskBehaviour.AskIfFileExists
                        Return Not pathBuilder.NoFileExists
                    Case OverrideAskBehaviour.AskIfFileExistsAndPathIsCustom
                        ' Not binds tighter than And, so this asks only if some file exists and
                        ' not all paths follow the path pattern.
                        Return Not pathBuilder.NoFileExists And Not pathBuilder.AllPathEqualWithPathPattern
                    Case OverrideAskBehaviour.DontAsk
                        Return False
                    Case Else
                        Throw New InvalidOperationException("Unbekantes OverrideAskBehaviour")
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Erzeugt eine Instanz von PathGenerator
        ''' </summary>
        ''' <param name="inner">Der interne Task. der die Dateien schreibt.</param>
        ''' <param name="pageNumberProvider">kann von Webformprinter erzeugt werden.</param>
        ''' <param name="pathBuilder">Instanz zur Erstellung von Dateipfaden.</param>
        Public Sub New(ByVal inner As App.Common.ChainTask.IChainTask(Of IEnumerable(Of PageWithContent), FilePath, VoidValue),
                       ByVal pageNumberProvider As Func(Of AppWorkspace.AppWorkspace.AppWorkspacePage, Integer),
                       ByVal pathBuilder As IPathBuilder, ByVal askUserInteraction As Func(Of String, NotificationLevel, Boolean))

            MyBase.New(inner)
            If pageNumberProvider Is Nothing Then _
              Throw New ArgumentNullException("pageNumberProvider")
            If pathBuilder Is Nothing Then _
                Throw New ArgumentNullException("pathBuilder")
            If askUserInteraction Is Nothing Then _
                Throw New ArgumentNullException("askUserInteraction")
            Me.pageNumberProvider = pageNumberProvider
            Me.pathBuilder = pathBuilder
            Me.askUser = askUserInteraction
        End Sub


        Public Overrides Function Perform(ByVal data As IEnumerable(Of PageWithContent), ByVal arg As VoidValue) As FilePath
            ' An empty group yields Nothing and writes no file.
            If data.Any Then
                'existiert ein Key?
                If Not targetPaths.ContainsKey(data.First) Then _
                    Throw New InvalidOperationException("Die PageWithContent wurde in InitializePerform nicht angekündigt.")
                ' The whole group is written to the path of its first page, so every group passed
                ' to Perform must start with a page announced in InitializePerform.
                Dim target = targetPaths(data.First)
                MyBase.Inner.Perform(data, target)
                Return target
            Else
                Return Nothing
            End If

        End Function

        Private Sub FindAppropriatePaths(ByVal data As IEnumerable(Of PageWithContent))

            Dim recordSelector = Function(v As PageWithContent) v.Content
            Dim contentGroups = data.GroupBy(recordSelector, Function(e) e)


            Dim indexes As IEnumerable(Of IEnumerable(Of String))

            'Wenn data nur eine Group mit der Key Nothing enthält, dann wurde die Gruppierung nach RecordTitle
            'ausgeschaltet. Es sollen also keine eindeutigen Namen erzeugt, sondern nur nach Seiten indiziert werden.

            If contentGroups.Count = 1 AndAlso contentGroups.First.Key Is Nothing Then
                'Wenn data nur eine Gruppe enthält, deren Key Null ist, dann wurde die Gruppierung ausgeschaltet.
                Dim pageIndexOnly = data _
                           .Select(Function(v) New String() {String.Empty, CStr(pageNumberProvider(v.Page))}.AsEnumerable) _
                           .ToList
                ' Without grouping, each page gets an empty title and its page number. For
                ' example, pages 1 and 2 give {"", "1"} and {"", "2"}.
                indexes = pageIndexOnly
            Else
                'Die Titel jeder ContentGroup bereinigen.
                Dim detitles = PathBuilder.GetUniqueValidIndexes(From g In contentGroups Select If(g.Key Is Nothing, "", g.Key.Title))
                ' Groups and their cleaned titles are paired by position, so GetUniqueValidIndexes
                ' must return one value per group, in group order.
                Dim titlePairs = contentGroups.Zip(detitles).ToList
                Dim titleContentMap As Dictionary(Of IRecord, String) = titlePairs.Where(Function(t) t.Item1.Key IsNot Nothing).ToDictionary(Function(t) t.Item1.Key, Function(t) t.Item2)
                Dim noRecordTitle = titlePairs.Where(Function(t) t.Item1.Key Is Nothing).Select(Function(t) t.Item2).FirstOrDefault
                ' Each page gets its record's cleaned title plus its page number, so all pages of
                ' one record share the title part.
                indexes = data.Select(Function(v) New String() {If(v.Content Is Nothing, noRecordTitle, titleContentMap(v.Content)), CStr(pageNumberProvider(v.Page))}.AsEnumerable)
            End If

            pathBuilder.BuildPaths(indexes)

            ' This check comes after BuildPaths because it reads NoFileExists from the built
            ' paths. The user is asked once for all files. On refusal the paths are replaced by
            ' ones with no existing file. On consent they stay, and FileStorer overwrites them.
            If ShouldAskForOverrides AndAlso Not (askUser _
                    ("Mindestens eine Datei ist mit den Namen bereits vorhanden. Sollen die betroffenden Dateien überschrieben werden? Ansonnsten werden neu erzeugten Dateien umbenannt.",
                     NotificationLevel.Normal)) Then
                pathBuilder.SetPathsWithNoFileExists()
            End If

            ' This holds every built path, including ones whose pages are never performed.
            _Paths = pathBuilder.Paths
            ' Pages and built paths are paired by position, so BuildPaths must yield exactly one
            ' path per index entry, in data order. A page announced twice makes ToDictionary
            ' throw.
            targetPaths = data.Zip(pathBuilder.Paths) _
                .ToDictionary(Function(k) k.Item1, Function(v) v.Item2)
        End Sub


    End Class

    ''' <summary>
    ''' Führt den Inneren Task einmal für alle übergebenen Daten aus
    ''' </summary>
    Public Class OneOutputForAllGrouping(Of TData, TArg, TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of TData), TArg, IEnumerable(Of TResult), IEnumerable(Of TData), TArg, TResult)

        ''' <summary>
        ''' Erzeugt den Task
        ''' </summary>
        ''' <param name="outputTask">Der Task der für die Teilmenge verwendet werden soll</param>
        Public Sub New(ByVal outputTask As App.Common.ChainTask.IChainTask(Of IEnumerable(Of TData), TArg, TResult))
            MyBase.New(outputTask)
        End Sub

        ''' <summary>
        ''' Führt den übergebenen Satz von Daten mit dem inneren Task aus und gibt die Ergebnisse als Array zurück
        ''' </summary>
        ''' <param name="data">die Daten</param>
        ''' <param name="arg">die Argumente für den internen Task</param>
        ''' <returns>jeweils ein Ergebnis:Alle Daten mit einem Task</returns>
        Public Overrides Function Perform(ByVal data As IEnumerable(Of TData), ByVal arg As TArg) As IEnumerable(Of TResult)
            ' The inner task gets all data at once, and its single result is wrapped so the caller
            ' receives a sequence.
            Return {Me.inner.Perform(data, arg)}
        End Function

    End Class

    ''' <summary>
    ''' Führt den Inneren Task für jede Seitengruppe (also alle Seiten, die zu einem Datensatz gehören) aus
    ''' </summary>
    Public Class OneOutputPerContentGrouping(Of TArg, TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult), IEnumerable(Of PageWithContent), TArg, TResult)

        ''' <summary>
        ''' Erzeugt den Task
        ''' </summary>
        ''' <param name="outputTask">Der Task der für die Teilmenge verwendet werden soll</param>
        Public Sub New(ByVal outputTask As App.Common.ChainTask.IChainTask(Of IEnumerable(Of PageWithContent), TArg, TResult))
            MyBase.new(outputTask)
        End Sub

        ''' <summary>
        ''' Führt jeden geangekündigen Inhalt mit dem inneren Task aus und gibt die Ergebnisse als Array zurück
        ''' </summary>
        ''' <param name="data">die Daten</param>
        ''' <param name="arg">die Argumente für den internen Task</param>
        ''' <returns>jeweils ein Ergebnis:Alle Daten mit einem Task</returns>
        Public Overrides Function Perform(ByVal data As IEnumerable(Of PageWithContent), ByVal arg As TArg) As IEnumerable(Of TResult)
            ' Pages are grouped by record. Pages with no record form one group together. ToArray
            ' makes the inner task run here rather than when the caller enumerates the result.
            Return data.GroupBy(Function(elem) elem.Content).Select(Function(v) inner.Perform(v, arg)).ToArray
        End Function

    End Class

    ''' <summary>
    ''' Führt den Inneren Task auf jede Seite aus 
    ''' </summary>
    Public Class OneOutputPerPageAndContentGrouping(Of TArg, TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult), PageWithContent, TArg, TResult)

        ''' <summary>
        ''' Erzeugt den Task
        ''' </summary>
        ''' <param name="outputTask">Der Task der für die Teilmenge verwendet werden soll</param>
        Public Sub New(ByVal outputTask As App.Common.ChainTask.IChainTask(Of PageWithContent, TArg, TResult))
            MyBase.new(outputTask)
        End Sub

        Public Overrides Sub InitializePerform(ByVal allData As IEnumerable(Of IEnumerable(Of PageWithContent)))
            ' The inner task works per page, so it is announced the flattened pages.
            inner.InitializePerform(allData.SelectMany(Function(elem) elem))
        End Sub

        ''' <summary>
        ''' Führt jeden geangekündigen Inhalt mit dem inneren Task aus und gibt die Ergebnisse als Array zurück
        ''' </summary>
        ''' <param name="data">die Daten</param>
        ''' <param name="arg">die Argumente für den internen Task</param>
        ''' <returns>jeweils ein Ergebnis:Alle Daten mit einem Task</returns>
        Public Overrides Function Perform(ByVal data As IEnumerable(Of PageWithContent), ByVal arg As TArg) As IEnumerable(Of TResult)
            ' ToArray performs every page now, so all files are written before this returns.
            Return data.Select(Function(v) inner.Perform(v, arg)).ToArray
        End Function

    End Class

    ''' <summary>
    ''' Versieht die Ergebnisse des internen Tasks mit einer Funktion, die sie nach erfolgreichem Abschluss öffnet.
    ''' </summary>
    Public Class ExecuteResultOpener(Of TData)
        Inherits ChainTaskLink(Of TData, VoidValue, IEnumerable(Of FilePath))
        Dim ReadOnly informUser As Action(Of String, NotificationLevel)

        ''' <summary>
        ''' erzeugt den Task
        ''' </summary>
        ''' <param name="inner">Der interne Task</param>
        Public Sub New(ByVal inner As App.Common.ChainTask.IChainTask(Of TData, VoidValue, IEnumerable(Of FilePath)),
                       ByVal informUserInteraction As Action(Of String, NotificationLevel))
            MyBase.New(inner)
            If informUserInteraction Is Nothing Then _
                Throw New ArgumentNullException("informUserInteraction")
            Me.informUser = informUserInteraction
        End Sub

        ''' <summary>
        ''' This collects paths across all Perform calls, so every file of the run is opened in
        ''' Close, not just the last batch.
        ''' </summary>
        Dim allPaths As New List(Of FilePath)

        Public Overrides Function Perform(ByVal data As TData, ByVal arg As VoidValue) As IEnumerable(Of FilePath)
            Dim state = inner.Perform(data, arg)
            allPaths.AddRange(state)
            ' This returns the accumulated list, including paths from earlier calls.
            Return allPaths
        End Function

        Public Overrides Sub Close(ByVal performSucessfull As Boolean)
            MyBase.Close(performSucessfull)
            ' Files are opened only after a successful run, and only after the base Close has
            ' finished.
            If performSucessfull Then
                Me.ExecuteFilesWithErrHandling(allPaths)
            End If
        End Sub

        Private Sub ExecuteFilesWithErrHandling(ByVal paths As IEnumerable(Of FilePath))

            ' The first failing file stops the loop, so later files stay unopened and the user
            ' gets one message.
            Try
                For Each path In paths
                    ' Process.Start on a file path opens it with its associated program.
                    Process.Start(CStr(path))
                Next
            Catch ex As Exception
                informUser("Der Export war erfolgreich, das Ergebnis konnte jedoch nicht geöffnet werden.",
                           NotificationLevel.Normal)
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Versieht die Ergebnisse des internen Tasks mit einer Funktion, die sie nach erfolgreichem Abschluss im Explorer an-
    ''' zeigt.
    ''' </summary>
    Public Class ExplorerResultOpener(Of TData)
        Inherits ChainTaskLink(Of TData, VoidValue, IEnumerable(Of FilePath))
        ''' <summary>
        ''' erzeugt den Task
        ''' </summary>
        ''' <param name="inner">Der interne Task</param>
        Public Sub New(ByVal inner As App.Common.ChainTask.IChainTask(Of TData, VoidValue, IEnumerable(Of FilePath)))
            MyBase.New(inner)
        End Sub

        ''' <summary>
        ''' Paths are collected across all Perform calls and shown together in Close.
        ''' </summary>
        Dim allPaths As New List(Of FilePath)

        Public Overrides Function Perform(ByVal data As TData, ByVal arg As VoidValue) As IEnumerable(Of FilePath)
            Dim state = inner.Perform(data, arg)
            allPaths.AddRange(state)
            Return allPaths
        End Function

        Public Overrides Sub Close(ByVal performSucessfull As Boolean)
            MyBase.Close(performSucessfull)
            If performSucessfull Then
                ShowResultInExplorerWithErrHandling(allPaths)
            End If
        End Sub

        Private Shared Sub ShowResultInExplorerWithErrHandling(
            ByVal paths As IEnumerable(Of FilePath))

            Try
                Using es = New Common.Filesystem.ExplorerSelectItems()
                    ' The folder is taken from the first path, and only file names are added.
                    ' Every path is therefore expected in that one folder. An empty list throws in
                    ' First and is swallowed like any other failure, so nothing is shown.
                    es.SetFolder(System.IO.Path.GetDirectoryName(CStr(paths.First)))
                    For Each path As String In paths
                        es.AddFile(System.IO.Path.GetFileName(path))
                    Next
                    es.Commit()
                End Using
            Catch ex As Exception

            End Try
        End Sub
    End Class
End Namespace
