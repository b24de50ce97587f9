' Holds the data of one rendering session: form project, render context, printed pages and page
' alignment, as plain settable properties with no logic.
Imports FormPrinter.App.Core.DataModel
Imports AppWorkspace.AppWorkspace

Namespace App.Core.OutputTasks

    ''' <summary>
    ''' Log-Daten einer Rendering-Session
    ''' </summary>
    Public Class PrintLog
        Public Property Formular As FormularProject
        Public Property Context As PrintRenderContext
        Public Property PrintedPages As IEnumerable(Of AppWorkspacePage)

        Public Property PapeAlign As PageAlign
    End Class

End Namespace
