' Builds a forward-linked chain of PageData nodes that describe a sequence of setup pages, through
' a fluent interface. PerformPagesConfigurator wraps one node: ContinueWith(page) appends a new
' node and moves on to it, while ContinueWith(action) and ContinueWithDecision store a selector
' that yields the next ActionKey. Configure hands the same node to a PageConfigurator, which sets
' its flags and callbacks in place. Once a node is marked as last page, any further ContinueWith
' call on it throws, so AsLastPage belongs at the end of a chain.
Option Explicit On
Imports FormPrinter.Gui_FP.Gui.Controls

Namespace Gui_FP.GuiLogic
Public Class PerformPagesConfigurator : Inherits FlowBase
    Private ReadOnly pageData As PageData
    Friend Sub New(pageData As PageData)
        Me.pageData = pageData
    End Sub

    ''' <summary>
    ''' Returns a configurator for the new node, so chained calls move forward. Calling this twice
    ''' on one configurator overwrites NextPage and drops the earlier branch.
    ''' </summary>
    Public Function ContinueWith(page As SetupPage) As PerformPagesConfigurator
        If pageData.IsLastPage Then Throw New InvalidOperationException("Nach der LastPage darf keine weitere Page mehr folgen")
        pageData.NextPage = New PageData With {.Page = page}
        Return New PerformPagesConfigurator(pageData.NextPage)
    End Function

    Public Sub ContinueWith(action As String)
        ' The lambda captures the string and converts it through the narrowing CType on every
        ' invocation, giving a new but equal ActionKey each time.
        ContinueWithDecision(Function() CType(action, ActionKey)) 'contextaction
    End Sub

    Public Sub ContinueWithDecision(nextActionSelector As Func(Of ActionKey))
        If pageData.IsLastPage Then Throw New InvalidOperationException("Nach der LastPage darf keine weitere Page mehr folgen")
        ' This sets only the selector and leaves NextPage as it was, so a node can hold both.
        pageData.NextDecideAction = nextActionSelector
    End Sub

    Public Function Configure(configuration As Action(Of PageConfigurator)) As PerformPagesConfigurator
        Dim configurator = New PageConfigurator(pageData)
        configuration(configurator)
        ' This returns Me rather than a new configurator, so later calls still target the current
        ' node.
        Return Me
    End Function

    Public Function AsLastPage() As PerformPagesConfigurator
        Return Configure(Function(c) c.IsLastPage(True))
    End Function
End Class

''' <summary>
''' Every setter writes straight into the PageData it was given, which is shared with the creating
''' PerformPagesConfigurator, and returns Me for chaining.
''' </summary>
Public Class PageConfigurator : Inherits FlowBase
    Private ReadOnly pageData As PageData
    Friend Sub New(pageData As PageData)
        Me.pageData = pageData
    End Sub

    Public Function IsLastPage(lastPage As Boolean) As PageConfigurator
        pageData.IsLastPage = lastPage
        Return Me
    End Function

    Public Function CanGoBack(allowed As Boolean) As PageConfigurator
        pageData.CanGoBack = allowed
        Return Me
    End Function

    Public Function ExecuteAfterShownByGoOn(action As Action) As PageConfigurator
        pageData.ExecuteAfterShownByGoOn = action
        Return Me
    End Function

    Public Function ExecuteAfterHidedByGoOn(action As Action) As PageConfigurator
        pageData.ExecuteAfterHideByGoOn = action
        Return Me
    End Function

End Class

Friend Class PageData
    ''' <summary>
    ''' The getters below fall back to this shared no-op, so callers can invoke either callback
    ''' without checking for Nothing.
    ''' </summary>
    Private Shared ReadOnly emptyAction As Action = Sub()
                                                    End Sub

    Public Sub New()
    End Sub

    Public Shared Function Empty() As PageData
        ' This differs from a plain New PageData only in CanGoBack, which is False here instead of
        ' the default True. CompleteSetup returns exactly this.
        Return New PageData With {.CanGoBack = False}
    End Function

    Public Shared Function CompleteSetup() As PageData
        Return Empty()
    End Function

    Public Property Page As SetupPage
    Public Property NextPage As PageData

    Public Property NextDecideAction As Func(Of ActionKey)
    Public Property IsLastPage As Boolean = False
    Public Property ExecuteAfterShownByGoOn As Action
        Get
            Return If(_ExecuteAfterShownByGoOn, emptyAction)
        End Get
        Set(value As Action)
            _ExecuteAfterShownByGoOn = value
        End Set
    End Property
    Private _ExecuteAfterShownByGoOn As Action

    Public Property ExecuteAfterHideByGoOn As Action
        Get
            Return If(_ExecuteAfterHideByGoOn, emptyAction)
        End Get
        Set(value As Action)
            _ExecuteAfterHideByGoOn = value
        End Set
    End Property
    Private _ExecuteAfterHideByGoOn As Action

    Public Property CanGoBack As Boolean = True
End Class

''' <summary>
''' Wraps a string with value equality, so two keys built from the same text are equal, including as
''' dictionary keys.
''' </summary>
Public Class ActionKey
    Private ReadOnly _Value As String

    Public Sub New(stringAcction As String)
        _Value = stringAcction
    End Sub

    Public Overloads Shared Narrowing Operator CType(actionValue As String) As ActionKey
        Return New ActionKey(actionValue)
    End Operator

    Public Overloads Shared Widening Operator CType(actionValue As ActionKey) As String
        Return actionValue.Value
    End Operator

    Public ReadOnly Property Value As String
        Get
            Return _Value
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Value
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' A Nothing value hashes to 0, which matches String.Equals treating two Nothing values as
        ' equal.
        Return If(_Value Is Nothing, 0, _Value.GetHashCode())
    End Function

    Protected Overloads Function Equals(other As ActionKey) As Boolean
        ' This expects a non-Nothing argument and is reached only after the checks in
        ' Equals(Object).
        Return String.Equals(_Value, other._Value)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If ReferenceEquals(Nothing, obj) Then Return False
        If ReferenceEquals(Me, obj) Then Return True
        ' An exact type match is required, so an instance of a derived type never equals a plain
        ' ActionKey.
        If Not obj.GetType() Is [GetType]() Then Return False
        Return Equals(DirectCast(obj, ActionKey))
    End Function

    Public Shared Operator =(a As ActionKey, b As ActionKey)
        ' Object.Equals returns True when both are Nothing and False when only one is. Otherwise
        ' it defers to the overridden Equals.
        Return Object.Equals(a, b)
    End Operator

    Public Shared Operator <>(a As ActionKey, b As ActionKey)
        Return Not (a = b)
    End Operator
End Class

End Namespace
