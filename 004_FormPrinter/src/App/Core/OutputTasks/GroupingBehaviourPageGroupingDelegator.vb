' Picks one of three page-grouping tasks from the GroupingBehaviour given at construction and
' hands each page sequence to it. All three groupings wrap the same lockableInner, so only the way
' pages are split into output units differs. The constructor registers all of them with the base
' delegator, and SelectOptionForPerform maps the enum value to one grouping on each call.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.GuiLogic

Namespace App.Core.OutputTasks
Public Class GroupingBehaviourPageGroupingDelegator(Of TArg, TResult)
    Inherits DelegatorBaseTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult))

#Region "Fields"

    Private ReadOnly _oneOutputForAllGrouping As New OneOutputForAllGrouping(Of PageWithContent, TArg, TResult)(lockableInner)
    Private ReadOnly _oneOutputPerContentGrouping As New OneOutputPerContentGrouping(Of TArg, TResult)(lockableInner)
    Private ReadOnly _oneOutputPerPageGrouping As New OneOutputPerPageGrouping(Of TArg, TResult)(lockableInner)
    Private ReadOnly _grouping As GroupingBehaviour

#End Region


#Region "Constructors"

    Public Sub New(inner As IChainTask( _
    Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult)), grouping As GroupingBehaviour)
        MyBase.New(inner)
        Me._grouping = grouping
        ' All three are registered, although only the one matching _grouping is ever returned.
        RegisterDelegatorOptions(
            {_oneOutputForAllGrouping, _oneOutputPerContentGrouping, _oneOutputPerPageGrouping})
    End Sub

#End Region


#Region "Methods"

    Protected Overrides Function SelectOptionForPerform(data As IEnumerable(Of PageWithContent),
    arg As TArg) As IChainTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult))
        ' _grouping is read-only, so every call picks the same grouping, whatever data and arg
        ' hold.
        Select Case _grouping
            Case GroupingBehaviour.OneFileForAll
                Return _oneOutputForAllGrouping
            Case GroupingBehaviour.OneFileForEachRecord
                Return _oneOutputPerContentGrouping
            Case GroupingBehaviour.OneFileForEachPageAndRecord
                Return _oneOutputPerPageGrouping
        End Select
        ' A GroupingBehaviour value not listed above, such as an undefined integer cast to the
        ' enum, ends here instead of getting a default grouping.
        Throw New InvalidOperationException("Unbekanntes Grouping-Behaviour")
    End Function

#End Region
End Class
End Namespace
