' Assigns a target file path to every page before output starts, then hands each batch of pages to
' the inner task together with its path. InitializePerform must run first because it sees all
' batches. It builds path parts from each page's content title and page number, lets the path
' builder turn them into paths, and optionally asks the user whether existing files may be
' overwritten. It then stores one path per page. Perform looks up the path by the batch's first
' page, passes it on and returns it.
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel

Namespace App.Core.OutputTasks
    Public Class PathGenerator
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), VoidValue, FilePath, IEnumerable(Of PageWithContent), FilePath, VoidValue)

        Private ReadOnly pageNumberProvider As Func(Of AppWorkspace.AppWorkspace.AppWorkspacePage, Integer)
        Private ReadOnly _pathBuilder As IPathBuilder
        Private ReadOnly askUser As Func(Of String, NotificationLevel, Boolean)

        ''' <summary>
        ''' Filled by FindAppropriatePaths and replaced on every InitializePerform; keys are matched
        ''' with PageWithContent's own equality.
        ''' </summary>
        Private targetPaths As New Dictionary(Of PageWithContent, FilePath)

        Public Property AskForOverrides As OverrideAskBehaviour = OverrideAskBehaviour.AskIfFileExists

        ''' <summary>
        ''' AskIfFileExists asks when any built path already exists. The custom variant additionally
        ''' requires that not all paths match the path pattern.
        ''' </summary>
        Private ReadOnly Property ShouldAskForOverrides As Boolean
            Get
                Select Case AskForOverrides
                    Case OverrideAskBehaviour.AskIfFileExists
                        Return Not _pathBuilder.NoFileExists

                    Case OverrideAskBehaviour.AskIfFileExistsAndPathIsCustom
                        Return Not _pathBuilder.NoFileExists And Not _pathBuilder.AllPathEqualWithPathPattern

                    Case OverrideAskBehaviour.DontAsk
                        Return False

                    Case Else
                        Throw New InvalidOperationException("Unbekantes OverrideAskBehaviour")
                End Select
            End Get
        End Property

        Public Sub New(inner As IChainTask(Of IEnumerable(Of PageWithContent), FilePath, VoidValue),
            pageNumberProvider As Func(Of AppWorkspace.AppWorkspace.AppWorkspacePage, Integer),
            pathBuilder As IPathBuilder,
            askUserInteraction As Func(Of String, NotificationLevel, Boolean))
            MyBase.New(inner)
            If pageNumberProvider Is Nothing Then Throw New ArgumentNullException("pageNumberProvider")
            If pathBuilder Is Nothing Then Throw New ArgumentNullException("pathBuilder")
            If askUserInteraction Is Nothing Then Throw New ArgumentNullException("askUserInteraction")

            Me.pageNumberProvider = pageNumberProvider
            _pathBuilder = pathBuilder
            Me.askUser = askUserInteraction
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of PageWithContent)))
            FindAppropriatePaths(allData.Flatten())

            inner.InitializePerform(allData)
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), arg As VoidValue) As FilePath
            If data.Any() Then
                ' Only the first page decides the path, so every page in a batch goes to one file;
                ' a page not seen in InitializePerform throws.
                If Not targetPaths.ContainsKey(data.First) Then Throw New InvalidOperationException("Die PageWithContent wurde in InitializePerform nicht angekündigt.")

                Dim path As FilePath = targetPaths(data.First)
                inner.Perform(data, path)
                Return path
            End If
            ' An empty batch never reaches the inner task and yields Nothing.
            Return Nothing
        End Function

        Private Sub FindAppropriatePaths(data As IEnumerable(Of PageWithContent))

            Dim contentTitles = data.Select(Function(v) v.Content).GroupBy(Function(e) e)

            Dim pathPartsPerPage As IEnumerable(Of IEnumerable(Of String))

            ' A single group with a Nothing key means no page has content. Each page then gets an
            ' empty title part, so page 3 gives the parts "" and "3".
            If contentTitles.Count = 1 AndAlso contentTitles.First.Key Is Nothing Then
                ' es gibt keine Records
                pathPartsPerPage = data.Select(Function(v) {"", CStr(pageNumberProvider(v.Page))}.AsEnumerable).ToList()
            Else
                ' es gibt Records

                Dim validPathParts = PathBuilder.GetUniqueValidIndexes(contentTitles.Select(Function(r)
                    ' Titles are made unique and valid as one set; the content-less group, if any,
                    ' takes part with an empty title.
                    If r.Key Is Nothing Then Return ""
                    Return r.Key.Title
                End Function))

                ' Groups and parts are paired by position, which relies on GetUniqueValidIndexes
                ' returning one part per title in input order.
                Dim pairedParts = contentTitles.Zip(validPathParts).ToList()
                Dim grouping = pairedParts.Where(Function(t) t.Item1.Key IsNot Nothing).ToDictionary(Function(t) t.Item1.Key, Function(t) t.Item2)
                Dim noContentPart = pairedParts.Where(Function(t) t.Item1.Key Is Nothing).Select(Function(t) t.Item2).FirstOrDefault()

                pathPartsPerPage = data.Select(Function(v) {If(v.Content Is Nothing, noContentPart, grouping(v.Content)), CStr(pageNumberProvider(v.Page))}.AsEnumerable)
            End If

            _pathBuilder.BuildPaths(pathPartsPerPage)

            If ShouldAskForOverrides Then
                If Not askUser(
                "Mindestens eine Datei ist mit den Namen bereits vorhanden. " &
                "Sollen die betroffenden Dateien überschrieben werden? " &
                "Ansonnsten werden neu erzeugten Dateien umbenannt.", NotificationLevel.Question) Then
                    ' On refusal, the builder is told to use paths where no file exists yet,
                    ' matching the renaming promised in the message.
                    _pathBuilder.SetPathsWithNoFileExists()
                End If
            End If

            ' Pages and built paths are paired by position, so Paths must follow the order of the
            ' parts given to BuildPaths. ToDictionary throws if the same page appears twice.
            targetPaths = data.Zip(_pathBuilder.Paths).ToDictionary(Function(t) t.Item1, Function(t) t.Item2)
        End Sub

    End Class

End Namespace
