' Pairs a workspace page with the record that fills it and reports the page's canvas size as its
' dimensions.
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Common.Utils

Namespace App.Core.DataModel
    Public Class PageWithContent
        Implements IDimensions

        Public Sub New(page As AppWorkspace.AppWorkspace.AppWorkspacePage, content As IRecord)
            ' Only the page is required; content may be Nothing.
            If page Is Nothing Then Throw New ArgumentNullException(NameOf(page))

            _Page = page
            _Content = content
        End Sub

        Public ReadOnly Property Page As AppWorkspace.AppWorkspace.AppWorkspacePage

        Public ReadOnly Property Content As IRecord

        Public ReadOnly Property Dimensions As USizeF Implements IDimensions.Dimensions
            Get
                ' Recomputed on every read from the page's current canvas size.
                Return New USizeF(CType(Page.CanvasSize, SizeF))
            End Get
        End Property
    End Class
End Namespace
