' Splits a page sequence into groups of one or two pages and runs the inner output task on each
' group, adding up all the results. Two neighbouring pages are paired only if the second stands
' later in _formularPages than the first. Otherwise the first page goes alone and the second page
' starts the next group.
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel

Namespace App.Core.OutputTasks
Public Class OneOutputPerTwoPagesFromFormularGrouping(Of TArg, TResult)
    Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), TArg, _
        IEnumerable(Of TResult), IEnumerable(Of PageWithContent), TArg,
        IEnumerable(Of TResult))

#Region "Fields"

    Private ReadOnly _formularPages As IReadOnlyList(Of AppWorkspace.AppWorkspace.AppWorkspacePage)

#End Region


#Region "Constructors"

    Public Sub New(outputTask As IChainTask( _
        Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult)),
        formularPages As IReadOnlyList(Of AppWorkspace.AppWorkspace.AppWorkspacePage))
        MyBase.New(outputTask)
        _formularPages = formularPages
    End Sub

#End Region


#Region "Methods"

    ''' <summary>
    '''   Fasst je zwei Seiten zusammen, sofern die zweite im Formular nach der ersten folgt,
    '''   und führt die innere Aufgabe für jede Gruppe aus.
    ''' </summary>
    ''' <param name="data">Die Daten.</param>
    ''' <param name="arg">Zusätzliches Argument.</param>
    Public Overrides Function Perform(data As IEnumerable(Of PageWithContent),
        arg As TArg) As IEnumerable(Of TResult)
        Dim results As New List(Of TResult)()

        Dim pages = data.ToArray()
        For i As Integer = 0 To pages.Count - 1 Step 2
            Dim pwcs As New List(Of PageWithContent)
            pwcs.Add(data.ElementAtOrDefault(i))
            ' The last page of an odd-length input always forms a group on its own.
            If i < pages.Count - 1 Then
                Dim idx1 = Me._formularPages.ToList().IndexOf(data.ElementAtOrDefault(i).Page)
                Dim idx2 = Me._formularPages.ToList().IndexOf(data.ElementAtOrDefault(i + 1).Page)
                ' A page missing from _formularPages gets index -1, so it never counts as
                ' following another page. Example: form positions 1, 0, 1 give the groups [first]
                ' and [second, third].
                If idx2 > idx1 Then
                    pwcs.Add(data.ElementAtOrDefault(i + 1))
                Else
                    ' Stepping back by one makes the Step 2 advance by only one, so the unpaired
                    ' page at i+1 opens the next group.
                    i -= 1
                End If
            End If

            results.AddRange(Me.inner.Perform(pwcs, arg))
        Next
        Return results
    End Function

#End Region
End Class
End Namespace
