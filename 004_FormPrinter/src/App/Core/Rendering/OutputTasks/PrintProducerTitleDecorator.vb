' Sets the print job's document name from the form name, the record and the pages being printed,
' then hands the job on unchanged. InitializePerform collects the distinct pages and records of
' the whole run, and Perform compares each call's pages against them, so a call that covers only
' some pages adds their numbers to the title. InitializePerform must therefore run before Perform.
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.ChainTask.SimpleTasks
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.DataConnect


Namespace App.Core.Rendering.OutputTasks

#Region "PrintProducerTitleDecorator"

    Public Class PrintProducerTitleDecorator
        Inherits Common.ChainTask.ChainTaskLink(Of IEnumerable(Of PageWithContent), Printing.PrintDocument, Common.ChainTask.VoidValue)


        ''' <summary>
        ''' Maps a page to the number shown in the title.
        ''' </summary>
        Private ReadOnly pageNumberProvider As Func(Of AppWorkspace.AppWorkspace.AppWorkspacePage, Integer)
        Private ReadOnly formularName As String

        ''' <summary>
        ''' Filled by InitializePerform; arrays, so later counts do not re-run the source sequences.
        ''' </summary>
        Private allPages As IEnumerable(Of AppWorkspace.AppWorkspace.AppWorkspacePage)
        Private allRecords As IEnumerable(Of IRecord)

        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of IEnumerable(Of PageWithContent), Printing.PrintDocument, Common.ChainTask.VoidValue), ByVal pageNumberProvider As Func(Of AppWorkspace.AppWorkspace.AppWorkspacePage, Integer), ByVal formularName As String)
            MyBase.New(inner)

            If formularName Is Nothing Then Throw New ArgumentNullException("formularName")
            If pageNumberProvider Is Nothing Then Throw New ArgumentNullException("pageNumberProvider")
            Me.formularName = formularName
            Me.pageNumberProvider = pageNumberProvider
        End Sub

        Public Overrides Sub InitializePerform(ByVal allData As IEnumerable(Of IEnumerable(Of PageWithContent)))
            ' Seiten und Daten sammeln (dürfen sich alle nur ein mal aufzählen lassen)
            Dim tmp = allData.Flatten().ToArray()
            ' Distinct pages and records are taken from the flattened run before the base call
            ' passes allData on.
            allPages = UniquePages(tmp).ToArray()
            allRecords = UniqueRecords(tmp).ToArray()

            MyBase.InitializePerform(allData)
        End Sub

        Public Overrides Function Perform(ByVal data As IEnumerable(Of PageWithContent), ByVal document As Printing.PrintDocument) As Common.ChainTask.VoidValue
            If document Is Nothing Then Throw New InvalidOperationException("Das PrintDocument wurde nicht festgelegt")

            ' Einen Titel für Ausdruck erzeugen
            Dim titleParts As New List(Of String)
            titleParts.Add(GenerateBaseTitle())

            ' Die hier angefragten Seiten und Daten können nur einen Teil aller Seiten darstellen!
            Dim curPages = UniquePages(data).ToArray()
            Dim curRecords As IRecord() = UniqueRecords(data).ToArray()

            ' Bei mehreren Datensätzen gibt es nur den Record des ersten Durchgangs zurück, wir wollen uns aber nicht darauf verlassen
            If curRecords.Count = 1 AndAlso curRecords.First IsNot Nothing AndAlso Not String.IsNullOrEmpty(curRecords.First.Title) Then
                titleParts.Add(GeneratePartRecordTitle(curRecords.First))
            End If

            ' Wenn nicht alle Seiten gedruckt werden, listen wir die aktuellen auf
            If curPages.Count < allPages.Count Then
                ' Printing every page adds no page part; one page adds for example S.3, several
                ' give for example (Seite 2-4).
                If curPages.Count = 1 Then
                    titleParts.Add(GeneratePartOnePage(curPages(0)))
                Else
                    titleParts.Add(GeneratePartPageRange(curPages))
                End If
            End If

            ' Parts are joined by spaces, for example FormPrinter - Antrag [R1] S.3 for one page
            ' of a single titled record.
            document.DocumentName = String.Join(" ", titleParts.ToArray())
            Inner.Perform(data, document)
        End Function


        ' Hilfsmethoden zum Erzeugen des Dokumententitels
        Private Function GenerateBaseTitle() As String
            Return String.Format("FormPrinter - {0}", formularName)
        End Function

        Private Function GeneratePartOnePage(ByVal p As AppWorkspace.AppWorkspace.AppWorkspacePage) As String
            Return String.Format("S.{0}", pageNumberProvider.Invoke(p))
        End Function

        Private Function GeneratePartPageRange(ByVal pages As IEnumerable(Of AppWorkspace.AppWorkspace.AppWorkspacePage)) As String
            ' Bounds are the numbers of the first and last page in data order, since Distinct
            ' keeps first-appearance order.
            Dim min = pageNumberProvider.Invoke(pages.First())
            Dim max = pageNumberProvider.Invoke(pages.Last())
            Return String.Format("(Seite {0}-{1})", min, max)
        End Function

        Private Shared Function GeneratePartRecordTitle(ByVal r As IRecord)
            Return String.Format("[{0}]", r.Title)
        End Function

        ' Hilfsmethoden: nur eindeutige Daten und Objekte aus einer Kollektion zurück geben
        Private Shared Function UniquePages(ByVal allData As IEnumerable(Of PageWithContent)) As IEnumerable(Of AppWorkspace.AppWorkspace.AppWorkspacePage)
            ' Distinct uses the default equality of the page objects; UniqueRecords does the same
            ' for records.
            Return allData.Select(Function(p) p.Page).Distinct()
        End Function

        Private Shared Function UniqueRecords(ByVal allData As IEnumerable(Of PageWithContent)) As IEnumerable(Of IRecord)
            Return allData.Select(Function(p) p.Content).Distinct()
        End Function

    End Class

#End Region

End Namespace
