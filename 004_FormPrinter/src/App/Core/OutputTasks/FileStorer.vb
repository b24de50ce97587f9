Imports FormPrinter.App.Common.Utils
Imports System.IO
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Common.ChainTask

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Save Data to a Specified File in FilePath
    ''' </summary>
    ''' <typeparam name="TOutputData">Type of Data</typeparam>
    ''' <remarks></remarks>
    Public Class FileStorer(Of TOutputData)
        Inherits ChainTaskLink(Of TOutputData, FilePath, VoidValue, TOutputData, Stream, VoidValue)

        Public Sub New(inner As IChainTask(Of TOutputData, Stream, VoidValue))
            MyBase.New(inner)
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of TOutputData))
            inner.InitializePerform(allData)
        End Sub

        ''' <summary>
        ''' Save Data to stream and use the file-Stream for saving it.
        ''' </summary>
        ''' <param name="data">Data to save</param>
        ''' <param name="path">the path of the file</param>
        Public Overrides Function Perform(data As TOutputData, path As FilePath) As VoidValue
            ' Each call writes exactly one file, at the given path.
            If path Is Nothing Then Throw New InvalidOperationException("Der Pfad wurde noch nicht festgelegt")
            'Create a new File and deliver FileStream to Underlying Tasks
            Using stream As FileStream = IoUtils.OpenFileStreamWithMultipleAttempts(CStr(path), FileMode.Create, FileAccess.Write, TimeSpan.FromMilliseconds(200))
                inner.Perform(data, stream)
            End Using

            Return Nothing
        End Function
    End Class

End Namespace
