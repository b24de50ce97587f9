Imports FormPrinter.App.Common.ChainTask
Imports System.Drawing.Printing

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Decorates a PrintTask with a PrintTitle
    ''' TData: Type of Data to print
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SimplePrintTitleDecorator(Of TOutputData)
        Inherits ChainTaskLink(Of IEnumerable(Of TOutputData), PrintDocument, VoidValue)

        ''' <summary>
        ''' All Print Tasks will have the same DocumentName for aggregate the same set of Printings in the WindowsSpooler
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly printTitle As String

        ''' <summary>
        ''' Creates a new Instance of a PrintTitleDecorator
        ''' </summary>
        ''' <param name="inner">next Link in Chain of responsibility</param>
        ''' <param name="printTitle">The documentname to set on the PrintDocuments Output</param>
        ''' <remarks></remarks>
        Public Sub New(inner As IChainTask(Of IEnumerable(Of TOutputData), PrintDocument, VoidValue),
                       printTitle As String)
            ' The same title is used for every call, so all jobs from this instance group under
            ' one name in the spooler.
            MyBase.New(inner)
            Me.printTitle = printTitle
        End Sub

        ''' <summary>
        ''' Set the Documentname in Queue for aggregation in Windows Spooler
        ''' </summary>
        ''' <param name="data">Data to Aggregate in Windows Queue</param>
        ''' <param name="document">the PrintDocument which should be modified</param>
        ''' <remarks></remarks>
        Public Overrides Function Perform(data As IEnumerable(Of TOutputData), document As PrintDocument) As VoidValue
            'Put AggregationString to Document for Easy organizing the Printings in Document-Queue
            document.DocumentName = printTitle
            ' The name is set before inner runs, because inner starts the print job that carries
            ' the DocumentName.
            inner.Perform(data, document)
            Return Nothing
        End Function

    End Class
End Namespace
