' Chain link that narrows a page list to the range chosen in a PrintDocument's PrinterSettings,
' then starts a separate run of the inner chain with only those pages. Its own InitializePerform
' and Close do nothing, so the inner chain's setup and teardown happen inside each inner.Start
' call. Selection fails with an exception when the range is invalid or selects nothing.
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.ChainTask
Imports System.Drawing.Printing
Imports MoreLinq

Namespace App.Core.OutputTasks

    Public Class PrintDataSelectorWithNewPerformChainTask(Of TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), PrintDocument, TResult)

        Private ReadOnly dataPool As IPrintDataBag

        Public Sub New(inner As IChainTask(Of IEnumerable(Of PageWithContent), PrintDocument, TResult),
                       dataPool As IPrintDataBag)
            MyBase.New(inner)
            If dataPool Is Nothing Then Throw New ArgumentNullException(NameOf(dataPool))
            Me.dataPool = dataPool
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of PageWithContent)))
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), arg As PrintDocument) As TResult
            Dim actualData = SelectPagesFromPrintDocument(data, arg)

            ' The filtered pages are wrapped as the single data item, so Start yields one result,
            ' and First takes it.
            Return inner.Start({actualData}, arg).First
        End Function

        Public Overrides Sub Close(success As Boolean)
        End Sub

        Private Function SelectPagesFromPrintDocument(allPages As IEnumerable(Of PageWithContent), doc As PrintDocument) As IEnumerable(Of PageWithContent)

            Dim selectedPages As IEnumerable(Of PageWithContent)
            Select Case doc.PrinterSettings.PrintRange
                Case PrintRange.AllPages
                    selectedPages = allPages
                Case PrintRange.CurrentPage
                    ' CurrentPage needs an opened page in the data pool; entries are matched by
                    ' reference to its Page.
                    If dataPool.CurrentOpenedPage Is Nothing Then Throw New InvalidOperationException("Die selektierte Seite wurde nicht festgelegt.")
                    Dim selectedPage = dataPool.CurrentOpenedPage.Page
                    selectedPages = allPages.Where(Function(x) x.Page Is selectedPage).ToArray
                Case PrintRange.SomePages
                    ' FromPage and ToPage are 1-based and count application pages, not entries;
                    ' they become 0-based indices into the groups below.
                    Dim from = doc.PrinterSettings.FromPage - 1
                    Dim [to] = doc.PrinterSettings.ToPage - 1
                    ' GroupBy keeps the order of first appearance. Example: entries with pages A,
                    ' A, B, C, C give groups A, B, C; FromPage 2 and ToPage 3 give from 1 and to
                    ' 2, so B and C are kept with all three of their entries.
                    Dim pagesGroupedByAppPage = allPages.GroupBy(Function(v) v.Page).ToArray

                    If from < 0 OrElse [to] > pagesGroupedByAppPage.Length - 1 Then
                        Throw New ArgumentOutOfRangeException("Der benutzerdefinierte PrintRange ist ungültig")
                    Else
                        ' If from is greater than to, Take gets zero or less and yields no pages,
                        ' which the empty check below turns into an exception.
                        Dim pages = pagesGroupedByAppPage.Skip(from).Take([to] - from + 1).Select(Function(x) x.Key).ToHashSet
                        selectedPages = allPages.Where(Function(x) pages.Contains(x.Page)).ToArray
                    End If

                Case Else
                    Throw New InvalidOperationException("Ungültiger PrintRange")
            End Select

            ' Applies to every branch, including AllPages with an empty input.
            If Not selectedPages.Any Then
                Throw New InvalidOperationException(
                    $"Es wurde keine Seite zum Drucken ausgewählt. PrintRange: {doc.PrinterSettings.PrintRange.ToString}, Source-Count:{allPages.Count}, FromPage: {doc.PrinterSettings.FromPage}, ToPage: {doc.PrinterSettings.ToPage}")
            End If

            Return selectedPages
        End Function

    End Class

End Namespace
