' Holds the state of a multi-page setup wizard: the ordered setup pages, the current page index
' and the final dialog result. Assigning SetupWindow rebuilds the page list from the subclass's
' GetSetupPages and then calls the SetupWindowChanged hook, so the pages exist only after a window
' has been set. MoveNext and MovePrevious step the index and throw IndexOutOfRangeException at
' either end. CompleteSetup and AbortSetup set the result that callers read through DialogResult.
Namespace Gui_FP.Gui.SetupWindow
Public MustInherit Class SetupWindowFile
    Private _SetupWindow As SetupWindowBase
    Public MustOverride ReadOnly Property SetupWindowClass As Type

    Public Property SetupWindow As SetupWindowBase
        Set(value As SetupWindowBase)
            ' Assigning the same window again returns early, so the pages are not rebuilt and the
            ' hook does not fire twice.
            If value Is SetupWindow Then Exit Property

            _SetupWindow = value
            ' ToList reads the subclass's pages once per window assignment; the current index is
            ' left unchanged.
            SetupPages = GetSetupPages.ToList

            SetupWindowChanged()
        End Set
        Get
            Return _SetupWindow
        End Get
    End Property

    Protected Overridable Sub SetupWindowChanged()

    End Sub

    Protected MustOverride Function GetSetupPages() As IEnumerable(Of Controls.SetupPage)

    Private _Title As String

    Public Sub New(title As String)
        _Title = title
    End Sub

    Protected Property SetupPages As New List(Of Gui_FP.Gui.Controls.SetupPage)

    Protected Overridable Property CurrentSetupPageIndex As Integer = 0

    Public Function GetCurrentSetupPageIndex() As Integer
        Return CurrentSetupPageIndex
    End Function


    Public Overridable ReadOnly Property IsLastPage As Boolean
        Get
            ' With three pages only index 2 counts as last; with no pages Count - 1 is -1, so
            ' index 0 is not last.
            Return CurrentSetupPageIndex = (SetupPages.Count - 1)
        End Get
    End Property

    Public Overridable ReadOnly Property CurrentSetupPage As Gui_FP.Gui.Controls.SetupPage
        Get
            ' Only a negative index yields Nothing; any other index is read directly from the
            ' list.
            If CurrentSetupPageIndex > -1 Then
                Return SetupPages.Item(CurrentSetupPageIndex)
            Else
                Return Nothing
            End If
        End Get
    End Property


    Public Overridable Sub MoveNext()
        If IsLastPage Then
            Throw New IndexOutOfRangeException("Die letzte Seite wurde bereits erreicht")
        End If

        CurrentSetupPageIndex += 1
    End Sub

    Public Overridable Sub MovePrevious()
        If Not CanGoBack Then
            Throw New IndexOutOfRangeException("Es kann nicht zurückgegangen werden")
        End If

        CurrentSetupPageIndex -= 1
    End Sub


    Public Overridable ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property

    Public Overridable ReadOnly Property CanGoBack As Boolean
        Get
            ' Back is allowed from index 1 upward, so stepping back from a valid index stops at 0.
            Return CurrentSetupPageIndex > 0
        End Get
    End Property

    Public Overridable ReadOnly Property CanGoOn As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property CanGoOnButtonVisible As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overridable ReadOnly Property GoOnButtonTitle As String
        Get
            ' With three pages, indexes 0 and 1 show "Weiter" and index 2 shows "Fertig stellen".
            If IsLastPage Then
                Return "Fertig stellen"
            Else
                Return "Weiter"
            End If
        End Get
    End Property

    Public Overridable ReadOnly Property ShowNavigationFooter As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property CompleteSetupByCloseButtonClick As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Stays None until CompleteSetup sets OK or AbortSetup sets Abort.
    ''' </summary>
    Private _dialogResult As DialogResult = DialogResult.None
    Public ReadOnly Property DialogResult As DialogResult
        Get
            Return _dialogResult
        End Get
    End Property

    Public Overridable Sub CompleteSetup()
        _dialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Public Overridable Sub AbortSetup()
        _dialogResult = Windows.Forms.DialogResult.Abort
    End Sub

End Class
End Namespace
