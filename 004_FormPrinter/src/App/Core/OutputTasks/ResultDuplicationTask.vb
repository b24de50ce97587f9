Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel
Imports MoreLinq

Namespace App.Core.OutputTasks
''' <summary>
''' Has a single option; its only job is to copy the project's current copy count into the
''' duplication task before each call.
''' </summary>
Public Class ResultDuplicationDelegator(Of TData, TArg, TResult)
    Inherits DelegatorBaseTask(Of IEnumerable(Of TData), TArg, IEnumerable(Of TResult))

#Region "Fields"

    Private ReadOnly _resultDuplicationTask As ResultDuplicationTask(Of TData, TArg, TResult)
    Private ReadOnly _formular As FormularProject

#End Region


#Region "Constructors"

    Public Sub New(inner As IChainTask( _
        Of IEnumerable(Of TData), TArg, IEnumerable(Of TResult)), formular As FormularProject)
        MyBase.New(inner)
        _formular = formular
        _resultDuplicationTask = New ResultDuplicationTask(Of TData, TArg, TResult)(lockableInner)
        RegisterDelegatorOptions({_resultDuplicationTask})
    End Sub

#End Region


#Region "Methods"

    ''' <summary>
    '''   Die Duplikations-Aufgabe ist dafür zuständig, die Daten so oft weiterzugeben, wie Kopien gedruckt werden.
    '''   Diese Aufgabe setzt nur die Anzahl der Kopien und gibt die Duplikations-Aufgabe zurück.
    ''' </summary>
    Protected Overrides Function SelectOptionForPerform(data As IEnumerable(Of TData),
        arg As TArg) As IChainTask( _
        Of IEnumerable(Of TData), TArg, IEnumerable(Of TResult))
        ' Read on every call, so a later change to PrintCopyCount takes effect; the one shared
        ' task instance is changed in place.
        _resultDuplicationTask.Copies = _formular.PrintCopyCount
        Return _resultDuplicationTask
    End Function

#End Region
End Class


Public Class ResultDuplicationTask(Of TData, TArg, TResult)
    Inherits ChainTaskLink(Of IEnumerable(Of TData), TArg, IEnumerable(Of TResult))

#Region "Propertys"

    ''' <summary>
    '''   Die Informationen über die Anzahl der Kopien.
    ''' </summary>
    Public Property Copies As Integer = 1

#End Region


#Region "Constructors"

    Public Sub New(outputTask As IChainTask( _
        Of IEnumerable(Of TData), TArg, IEnumerable(Of TResult)))
        MyBase.New(outputTask)
    End Sub

#End Region


#Region "Methods"

    ''' <summary>
    '''   formt die Daten der zu bearbeitenden PageWithContent.
    '''   Die Daten werden n-fach kopiert, weil das dann für
    '''   das Verbinden im ResultTask hilfreich ist.
    '''   [1,2] => [[1,2],[1,2],...]
    ''' </summary>
    Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of TData)))
        ' Repeats the whole outer sequence: [[1,2],[3]] with Copies = 2 becomes
        ' [[1,2],[3],[1,2],[3]].
        MyBase.InitializePerform(allData.Repeat(Copies))
    End Sub


    ''' <summary>
    '''   Wiederholt die Daten entsprechend der Anzahl der Kopien
    '''   und übergibt sie an die innere Aufgabe.
    ''' </summary>
    Public Overrides Function Perform(data As IEnumerable(Of TData), arg As TArg) As IEnumerable(Of TResult)
        ' The inner task is called once with the copies joined: [1,2] with Copies = 3 gives
        ' [1,2,1,2,1,2].
        Return MyBase.inner.Perform(data.Repeat(Copies), arg)
    End Function

#End Region
End Class
End Namespace
