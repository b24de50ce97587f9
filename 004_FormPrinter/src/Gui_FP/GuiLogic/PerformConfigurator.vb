' Fluent step returned by GuideManager.OnAction: each method registers one outcome for that action
' through the callbacks captured at construction, either a page, a decide function or the final
' setup page.
Imports FormPrinter.App.Common
Imports FormPrinter.Gui_FP.Gui.Controls

Namespace Gui_FP.GuiLogic
    Public Class PerformConfigurator
        Inherits FlowBase

        Private ReadOnly registerShowPage As Action(Of PageData)
        Private ReadOnly registerDecideAction As Action(Of Func(Of ActionKey))

        Friend Sub New(registerShowPage As Action(Of PageData), registerDecideAction As Action(Of Func(Of ActionKey)))
            Me.registerShowPage = registerShowPage
            Me.registerDecideAction = registerDecideAction
        End Sub

        Public Function GotoPage(page As SetupPage) As PerformPagesConfigurator

            Dim pageData As New PageData() With {.Page = page}
            ' The new PageData is registered with the manager before PerformPagesConfigurator
            ' receives it for further page settings.
            Me.registerShowPage.Invoke(pageData)

            Return New PerformPagesConfigurator(pageData)
        End Function

        Public Sub DecideNextAction(nextActionSelector As Func(Of ActionKey))
            Me.registerDecideAction.Invoke(nextActionSelector)
        End Sub

        Public Sub CompleteSetup()
            ' Registers the ready-made completion page and returns nothing, which ends the chain
            ' for this action.
            Me.registerShowPage.Invoke(PageData.CompleteSetup())
        End Sub

    End Class

End Namespace
