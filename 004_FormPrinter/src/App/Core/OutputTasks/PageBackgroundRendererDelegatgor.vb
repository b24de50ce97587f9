' Decides on each call whether the page goes through a PageBackgroundRenderer, which happens when
' the formular in the print data bag has the PrintWithSchablone flag set. The renderer is built
' once around the base class's lockableInner and registered as the only delegator option.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel

Namespace App.Core.OutputTasks

Public Class PageBackgroundRendererDelegatgor
    Inherits DelegatorBaseTask(Of PageWithContent, IRenderable, VoidValue)

#Region "Konstruktor"

    Private ReadOnly _PageBackgroundRenderer As PageBackgroundRenderer
    Private ReadOnly _PrintDataBag As IPrintDataBag


    Public Sub New(inner As IChainTask(Of PageWithContent, IRenderable, VoidValue), printDataBag As IPrintDataBag)
        MyBase.New(inner)

        If printDataBag Is Nothing Then Throw New ArgumentNullException(NameOf(printDataBag))
        _PrintDataBag = printDataBag

        _PageBackgroundRenderer = New PageBackgroundRenderer(lockableInner)


        RegisterDelegatorOptions(_PageBackgroundRenderer)
    End Sub

#End Region

    Protected Overrides Function SelectOptionForPerform(data As PageWithContent, arg As IRenderable) As IChainTask(Of PageWithContent, IRenderable, VoidValue)

        ' The flag is read on every call, so changing the formular flags between pages takes
        ' effect on the next page.
        If _PrintDataBag.Formular.Flags(DataModel.FormularProject.FormularProjectFlags.PrintWithSchablone) Then
            Return _PageBackgroundRenderer
        Else
            Return Nothing
        End If

    End Function
End Class

End Namespace
