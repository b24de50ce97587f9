' Names the print job after the pages and records it prints, then passes the same data and
' document on to the inner link. InitializePerform must run before Perform: it flattens all
' batches once and caches the distinct pages and records of the whole run. Perform compares its
' own batch against that cache. The name always starts with the form name. It gains a bracketed
' record title when the batch holds one titled record, and a page part when the batch covers fewer
' pages than the run.
Imports FormPrinter.App.Common.ChainTask
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.DataConnect
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
    Public Class PrintProducerTitleDecorator
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue)

        ''' <summary>
        ''' Maps a page to the number shown in the title.
        ''' </summary>
        Private ReadOnly pageNumberProvider As Func(Of AppWorkspacePage, Integer)
        Private ReadOnly formularName As String

        'Caching
        Private allPages As IEnumerable(Of AppWorkspacePage)
        ''' <summary>
        ''' Both caches are filled by InitializePerform; Perform reads allPages.Count, so it depends
        ''' on that call having happened first.
        ''' </summary>
        Private allRecords As IEnumerable(Of IRecord)

        Public Sub New(inner As IChainTask(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue),
                       pageNumberProvider As Func(Of AppWorkspacePage, Integer),
                       formularName As String)
            MyBase.New(inner)
            If formularName Is Nothing Then Throw New ArgumentNullException(NameOf(formularName))
            If pageNumberProvider Is Nothing Then Throw New ArgumentNullException(NameOf(pageNumberProvider))
            Me.formularName = formularName
            Me.pageNumberProvider = pageNumberProvider
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of PageWithContent)))
            'We cache all unique Data for spead up :PageCount, Record Count etc
            Dim allDataFlat = allData.Flatten.ToArray
            ' ToArray evaluates the Distinct query once, so the later Count calls do not repeat
            ' it.
            allPages = UniquePages(allDataFlat).ToArray
            allRecords = UniqueRecords(allDataFlat).ToArray
            MyBase.InitializePerform(allData)
        End Sub

        ''' <summary>
        ''' Generate the print title and decorate the output
        ''' </summary>
        ''' <param name="data">the data to print</param>
        ''' <param name="document">the document to be decorated</param>
        ''' <remarks></remarks>
        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), document As PrintDocument) As VoidValue
            If document Is Nothing Then Throw New InvalidOperationException("Das PrintDocument wurde nicht festgelegt")

            Dim title As New List(Of String)
            title.Add(GenerateBaseTitle())

            'Get Pages and Records for current month
            Dim pages = UniquePages(data).ToArray
            Dim records = UniqueRecords(data).ToArray

            ' For example, three entries that share one record titled "A" give one distinct record
            ' and add "[A]". Two different records add nothing.
            If records.Count = 1 AndAlso records.First IsNot Nothing AndAlso Not String.IsNullOrEmpty(records.First.Title) Then
                title.Add(GeneratePartRecordTitle(records.First))
            End If

            'If is not all Pages
            If allPages.Count > pages.Count Then
                'Print only one Page
                If pages.Count = 1 Then
                    title.Add(GeneratePartOnePage(pages.First))
                Else
                    title.Add(GeneratePartPageRange(pages))
                End If
            End If

            ' Parts are joined with single spaces, e.g. "FormPrinter - X [A] S.3".
            document.DocumentName = String.Join(" ", title.ToArray)

            inner.Perform(data, document)

            Return Nothing
        End Function

        Private Function GenerateBaseTitle() As String
            Return $"FormPrinter - {formularName}"
        End Function

        Private Function GeneratePartOnePage(p As AppWorkspacePage) As String
            Return $"S.{pageNumberProvider.Invoke(p)}"
        End Function

        Private Function GeneratePartPageRange(pages As IEnumerable(Of AppWorkspacePage)) As String
            ' First and last follow the batch's enumeration order; they are not sorted by page
            ' number.
            Dim first = pageNumberProvider.Invoke(pages.First)
            Dim last = pageNumberProvider.Invoke(pages.Last)
            Return $"(Seite {first}-{last})"
        End Function


        Private Shared Function GeneratePartRecordTitle(r As IRecord)
            Return $"[{r.Title}]"
        End Function

        ''' <summary>
        ''' Distinct relies on the page type's default equality.
        ''' </summary>
        Private Shared Function UniquePages(allData As IEnumerable(Of PageWithContent)) As IEnumerable(Of AppWorkspacePage)
            Return (From p As PageWithContent In allData
                    Select p.Page).Distinct
        End Function

        Private Shared Function UniqueRecords(allData As IEnumerable(Of PageWithContent)) As IEnumerable(Of IRecord)
            Return (From p As PageWithContent In allData
                    Select p.Content).Distinct
        End Function

    End Class
End Namespace
