' Decides whether and how the files produced by the inner task are opened, based on the
' OpenBehaviour given at construction. Execute goes to ExecuteResultOpener, which gets the
' InformUser callback of the user interactions. OpenInExplorer goes to ExplorerResultOpener. Any
' other value returns the inner task itself, so the files are only produced.
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.app.common.utils
Imports FormPrinter.Gui_FP.GuiLogic

Namespace App.Core.OutputTasks
Public Class ResultOpenerDelegator(Of TData)
    Inherits DelegatorBaseTask(Of TData, VoidValue, IEnumerable(Of FilePath))

#Region "Fields"

    Private ReadOnly _executeResultOpener As ExecuteResultOpener(Of TData)
    Private ReadOnly _explorerResultOpener As ExplorerResultOpener(Of TData)
    Private ReadOnly _openAfterCreationBehavior As OpenBehaviour
    Private ReadOnly _interactions As IUserInteractions

#End Region


#Region "Methods"

    Public Sub New(inner As IChainTask(Of TData, VoidValue, IEnumerable(Of FilePath)),
                   openAfterCreationBehavior As OpenBehaviour,
                   interactions As IUserInteractions)
        MyBase.New(inner)
        ' The check is needed before the next lines, because AddressOf _interactions.InformUser
        ' binds to this instance.
        If interactions Is Nothing Then Throw New ArgumentNullException(NameOf(interactions))
        _openAfterCreationBehavior = openAfterCreationBehavior
        _interactions = interactions
        ' Both openers wrap lockableInner, so the files are written by the one inner task and
        ' opened once it has closed.
        _executeResultOpener = New ExecuteResultOpener(Of TData)(lockableInner, AddressOf _interactions.InformUser)
        _explorerResultOpener = New ExplorerResultOpener(Of TData)(lockableInner)
        RegisterDelegatorOptions(_executeResultOpener, _explorerResultOpener)
    End Sub

    Protected Overrides Function SelectOptionForPerform(data As TData, arg As VoidValue) _
        As IChainTask(Of TData, VoidValue, IEnumerable(Of FilePath))

        Select Case _openAfterCreationBehavior
            Case OpenBehaviour.Execute
                Return _executeResultOpener
            Case OpenBehaviour.OpenInExplorer
                Return _explorerResultOpener
        End Select
        ' With any other OpenBehaviour, both openers are bypassed and the inner task's file paths
        ' come back directly.
        Return inner
    End Function

#End Region
End Class
End Namespace
