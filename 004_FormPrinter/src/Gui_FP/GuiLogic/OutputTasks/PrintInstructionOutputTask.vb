' Sits in a print task chain and shows the print-instruction dialog before handing pages to the
' inner task. InitializePerform collects the distinct pages of all data, so each page can be
' reported as its position in that list. Perform then loops: it fills the context with the next
' job, shows the dialog, and forwards either one page or the whole rest of the queue. Cancelling
' the dialog throws AbortException. The per-page setting is read before each dialog opens, so a
' change made in the dialog takes effect from the next turn.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.FPWindows

Namespace Gui_FP.GuiLogic.OutputTasks
    Public Class PrintInstructionOutputTask
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue)

        ''' <summary>
        ''' Distinct pages in order of first appearance, because GroupBy keeps that order. A page's
        ''' position here is its index for the context.
        ''' </summary>
        Private pages As List(Of AppWorkspace.AppWorkspace.AppWorkspacePage)

        Private ReadOnly instructionContext As IModifyablePrintInstructionContext

        Public Sub New(ByVal inner As IChainTask(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue), _
                       ByVal instructionContext As IModifyablePrintInstructionContext)
            MyBase.New(inner)
            If instructionContext Is Nothing Then Throw New ArgumentNullException("instructionContext")
            Me.instructionContext = instructionContext
        End Sub

        Public Overrides Sub InitializePerform(ByVal allData As IEnumerable(Of IEnumerable(Of PageWithContent)))
            ' Die "ausgewählten Seiten" speichern:
            pages = allData.Flatten() _
                .GroupBy(Function(d) d.Page) _
                .Select(Function(f) f.Key).ToList
            MyBase.InitializePerform(allData)
        End Sub

        Public Overrides Function Perform(ByVal data As IEnumerable(Of PageWithContent), _
                ByVal document As PrintDocument) As VoidValue
            ' The number of distinct pages over all data becomes the per-record page count. This
            ' needs InitializePerform to have run first.
            instructionContext.SetPrintDocument(document, pages.Count)

            ' A queue, so per-page mode can remove one entry per turn.
            Dim queue = New Queue(Of PageWithContent)(data)

            Using window = New PrintInstructions(instructionContext)
                Do
                    Dim everyPage = instructionContext.ShowPrintInstructionsForEveryPage
                    SetCurrentPrintJob(queue)
                    If window.ShowDialog <> DialogResult.OK Then
                        Throw New AbortException()
                    End If
                    If everyPage Then
                        ' Per-page mode prints only the head entry; the loop then repeats the
                        ' dialog for the next one.
                        Me.inner.Perform(New PageWithContent() {queue.Dequeue()}, document)
                    Else
                        ' The queue object itself is passed on and cleared only afterwards, which
                        ' ends the loop.
                        Me.inner.Perform(queue, document)
                        queue.Clear()
                    End If
                Loop While queue.Any
            End Using
        End Function

        Private Sub SetCurrentPrintJob(ByVal allDataToProcess As IEnumerable(Of PageWithContent))
            Dim allPages = allDataToProcess.Select(Function(d) d.Page)
            If instructionContext.ShowPrintInstructionsForEveryPage Then
                'Ausgabe für jede Seite einzeln => Wir wollen immer nur eine Seite
                Dim recordTitle = GetRecordTitle(allDataToProcess.First.Content)

                ' Only the first remaining entry is reported: its record title and its page index.
                instructionContext.SetCurrentPrintJob(GetPageIndexes(allPages.Take(1)), recordTitle)
            Else
                'Ausgabe mehrerer Seiten => "records" ermitteln
                Dim recordGroups = allDataToProcess.GroupBy(Function(d) d.Content)

                Dim recordTitle As String = Nothing
                ' A title is given only when every remaining entry belongs to the same record; for
                ' mixed records it stays Nothing.
                If recordGroups.Count = 1 Then
                    recordTitle = GetRecordTitle(recordGroups.First.Key)
                End If

                instructionContext.SetCurrentPrintJob(GetPageIndexes(allPages), recordTitle)
            End If
        End Sub
        Private Function GetPageIndexes(ByVal data As IEnumerable(Of AppWorkspace.AppWorkspace.AppWorkspacePage)) As IEnumerable(Of Integer)
            ' Any page not registered in InitializePerform is rejected instead of getting index
            ' -1.
            If data.Any(Function(d) Not Me.pages.Contains(d)) Then
                Throw New InvalidOperationException("Es soll eine Seite gedruckt werden, welche nicht zuvor in InitializePerform angemeldet wurde")
            Else
                Return data.Select(Function(d) Me.pages.IndexOf(d))
            End If
        End Function
        Private Shared Function GetRecordTitle(ByVal record As IRecord) As String
            If record Is Nothing Then
                Return Nothing
            Else
                Return record.Title
            End If
        End Function
    End Class
End Namespace
