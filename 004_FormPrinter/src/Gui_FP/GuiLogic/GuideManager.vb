' Runs a page-by-page setup guide as a small state machine keyed by ActionKey. OnAction and OnInit
' return a PerformConfigurator that registers either a page to show or a function that picks the
' next action key. Forward moves run the leaving page's and the entering page's hooks and push the
' old page onto a history stack, while moving back only pops the stack. GoToInitPage needs the
' init action to be registered first, since an unregistered key throws.
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.Controls

Namespace Gui_FP.GuiLogic
    Public Class GuideManager

#Region "private"


        ''' <summary>
        ''' MoveToGuideAction ignores this key, so a decide function can return it to keep the
        ''' current page.
        ''' </summary>
        Public Shared ReadOnly StayInCurrentPage As New ActionKey("_StayInCurrentPage")

        ''' <summary>
        ''' Starts as PageData.Empty(), so the first forward move pushes that empty entry to the
        ''' bottom of the history.
        ''' </summary>
        Private Property CurrentPageData As PageData = PageData.Empty()


        Private ReadOnly previouslyDisplayedPages As New Stack(Of PageData)
        Private ReadOnly actionPageDict As New Dictionary(Of ActionKey, PageData)
        Private ReadOnly decideActionDict As New Dictionary(Of ActionKey, Func(Of ActionKey))
        Private ReadOnly initActionKey As New ActionKey("_Init")

#End Region

#Region "public"


        Public ReadOnly Property CurrentPage As SetupPage
            Get
                Return Me.CurrentPageData.Page
            End Get
        End Property

        Public ReadOnly Property IsLastPage As Boolean
            Get
                Return Me.CurrentPageData.IsLastPage
            End Get
        End Property

        Public ReadOnly Property CanMoveBack As Boolean
            Get
                ' The history's bottom entry is the starting empty page: after GoToInitPage it is
                ' the only entry, and after one more forward move the stack holds the empty entry
                ' and the init page.
                Return (Me.CurrentPageData.CanGoBack And Me.previouslyDisplayedPages.MoreThanOne)
            End Get
        End Property

        Public ReadOnly Property CanMoveNext As Boolean
            Get
                Return (Me.CurrentPageData.NextPage IsNot Nothing Or Me.CurrentPageData.NextDecideAction IsNot Nothing)
            End Get
        End Property

        Public Sub MoveToGuideAction(guideAction As ActionKey)
            If guideAction = GuideManager.StayInCurrentPage Then
                ' Do nothing and stay in current page
            ElseIf decideActionDict.ContainsKey(guideAction) Then
                ' If is DecideAction just move to the next seleted GuideAction
                Dim nextGuideAction As ActionKey = Me.decideActionDict(guideAction).Invoke
                MoveToGuideAction(nextGuideAction)
            ElseIf Me.actionPageDict.ContainsKey(guideAction) Then
                ' If is Action, move forward to the matching page
                DisplayNextPage(Me.actionPageDict(guideAction))
            Else
                ' If but is not registered -> throw
                Throw New InvalidOperationException($"Die Guideaction ""{guideAction.ToString}"" ist nicht registiert")
            End If

        End Sub
        Private Sub DisplayNextPage(nextPage As PageData)
            ' A page flagged as last cannot be left forward; the message names both pages, with
            ' NULL for a missing one.
            If Me.CurrentPageData.IsLastPage Then Throw New InvalidOperationException($"Nach der LastPage darf keine weitere Page mehr folgen. CurrentPage: {If(Me.CurrentPage IsNot Nothing, Me.CurrentPage.Name, "NULL")}, NextPage: {If(nextPage IsNot Nothing AndAlso nextPage.Page IsNot Nothing, nextPage.Page.Name, "NULL")}")
            ' The leaving page's hook runs before history and current page change, and the new
            ' page's hook runs only after it has become current.
            Me.CurrentPageData.ExecuteAfterHideByGoOn.Invoke()

            Me.previouslyDisplayedPages.Push(Me.CurrentPageData)
            Me.CurrentPageData = nextPage

            nextPage.ExecuteAfterShownByGoOn.Invoke()
        End Sub

        Public Function TryMoveNext() As Boolean

            Dim nextPage As PageData = Me.CurrentPageData.NextPage
            If nextPage Is Nothing Then
                If Me.CurrentPageData.NextDecideAction Is Nothing Then
                    Return False ' Can't move next at this point
                Else
                    ' Returns True even when the decision is StayInCurrentPage and no page
                    ' changes.
                    Me.MoveToGuideAction(Me.CurrentPageData.NextDecideAction.Invoke)
                    Return True
                End If
            Else
                DisplayNextPage(nextPage)
                Return True
            End If
        End Function

        Public Function TryMovePrevious() As Boolean
            If Not Me.CanMoveBack Then Return False
            ' Going back restores the previous entry without running the hide or show hooks that
            ' forward moves run.
            Me.CurrentPageData = Me.previouslyDisplayedPages.Pop
            Return True
        End Function

        Public Sub GoToInitPage()
            Me.MoveToGuideAction(Me.initActionKey)
        End Sub

        Public Function OnInit() As PerformConfigurator
            Return Me.OnAction(Me.initActionKey)
        End Function

        Public Function OnAction(action As String) As PerformConfigurator
            Return Me.OnAction(New ActionKey(action))
        End Function

        Public Function OnAction(action As ActionKey) As PerformConfigurator
            ' Both closures are bound to this key; Dictionary.Add throws when the same key is
            ' registered twice in the same dictionary, and a key found in both is treated as a
            ' decide action.
            Return New PerformConfigurator(Me.AddToTableDict(action),
                                           Sub(decideAction) Me.decideActionDict.Add(action, decideAction))
        End Function

        Private Function AddToTableDict(action As ActionKey) As Action(Of PageData)
            Return Sub(pageData) Me.actionPageDict.Add(action, pageData)
        End Function

#End Region

    End Class
End Namespace
