' Shows an HTML advertisement in an embedded browser inside a form sized around the advertising
' area that the view model computes for the owner window's screen. View-model changes to Url and
' AdvertisingSpaceSize are pushed into the browser and the form size. IsReadyToShow is set from
' those changes and from completed page loads. The close button stays disabled with a seconds
' countdown until DisableCloseWindowTimespan has passed, and closing is cancelled meanwhile unless
' forced. Links prefixed "Application:" become application events for the view model, while
' new-window and _blank http(s) links open through Dialogs.OpenUrl.
Imports System.ComponentModel
Imports FormPrinter.App.Core.Advertising
Imports FormPrinter.Gui_FP.Gui.Dialogs

Namespace Gui_FP.Gui.FPWindows
Public Class HtmlAdvertisingView

    Private Shared ReadOnly Logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "HtmlAdvertisingView")

    Private ReadOnly _viewModel As HtmlAdvertisingViewModel
    Private ReadOnly _ownerWindow As Form

    ''' <summary>
    ''' Set only by ForceClose, so an application link can close the window even while the countdown
    ''' still blocks closing.
    ''' </summary>
    Private _forceClose As Boolean = False

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Public Sub New(viewModel As HtmlAdvertisingViewModel, ownerWindow As Form)
        Me.New
        _ownerWindow = ownerWindow
        _viewModel = viewModel

        WB_AdvertisingBrowser.ScriptErrorsSuppressed = True

        UpdateHtml()
        UpdateAdvertisingSize()
        Dim lTimespan As TimeSpan = viewModel.DisableCloseWindowTimespan
        UpdateCloseButton(CInt(lTimespan.TotalSeconds))

        AddHandler viewModel.PropertyChanged, AddressOf HandlePropertyChanged
    End Sub

    Private Sub UpdateHtml()
        ' Readiness is true here only if the browser already shows this URL; otherwise
        ' DocumentCompleted sets it once the page has loaded.
        _viewModel.IsReadyToShow = WB_AdvertisingBrowser.Url = _viewModel.Url AndAlso _viewModel.Url IsNot Nothing
        ' No URL yet (before PreloadUrl): the browser stays empty (Mono's browser fails on Nothing).
        If _viewModel.Url IsNot Nothing Then WB_AdvertisingBrowser.Navigate(_viewModel.Url)
    End Sub

    Private Sub UpdateAdvertisingSize()
        Dim lOwnerWindowScreen = Screen.FromControl(_ownerWindow)
        Dim lDesiredSize = _viewModel.GetAdvertingSpaceSize(lOwnerWindowScreen)
        ' The form grows or shrinks by the gap between the desired and current browser size, e.g.
        ' desired 600x400 with browser 580x350 adds 20x50 to the form.
        Dim lDiff = lDesiredSize - WB_AdvertisingBrowser.Size
        Me.Size += lDiff
    End Sub

    Private Sub HandlePropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Notifications that arrive after the form is disposed are ignored instead of touching
        ' disposed controls.
        If IsDisposed Then
            Return
        End If
        Select Case e.PropertyName
            Case NameOf(_viewModel.AdvertisingSpaceSize)
                UpdateAdvertisingSize()
            Case NameOf(_viewModel.Url)
                UpdateHtml()
        End Select
    End Sub

    Private Sub HtmlAdvertisingView_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Not awaited, so the countdown runs on the UI thread while the script call continues; any
        ' script failure is swallowed.
        CountDownCloseButtonDelayAsync()
        Try
            WB_AdvertisingBrowser.Document.InvokeScript("LoadGoogleAnalytics")
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        ' Closing is cancelled while the close button is disabled, unless ForceClose requested it.
        e.Cancel = Not B_Close.Enabled And Not _forceClose
        MyBase.OnClosing(e)
    End Sub

    Private Sub ForceClose()
        _forceClose = True
        Close()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        ' Keeps the close button centred, e.g. Width 500 and button width 100 give Left 200.
        B_Close.Left = CInt((Width - B_Close.Width) / 2)
        MyBase.OnResize(e)
    End Sub

    Private Sub B_Close_Click(sender As Object, e As EventArgs) Handles B_Close.Click
        Close()
    End Sub

    Private Sub WB_AdvertisingBrowser_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WB_AdvertisingBrowser.DocumentCompleted
        ' Or keeps earlier readiness, so a completion event for a different URL does not reset it.
        _viewModel.IsReadyToShow = _viewModel.IsReadyToShow Or e.Url = _viewModel.Url
        If _viewModel.IsReadyToShow AndAlso _viewModel.Url.ToString() <> "" Then
            Logger.Debug($"Advertising ist bereit zur anzeige ({_viewModel.Url})")
        End If
    End Sub

    Private Sub UpdateCloseButton(remainingDisableSecconds As Integer)
        If remainingDisableSecconds > 0 Then
            B_Close.Text = $"Schließen ({remainingDisableSecconds})"
        Else
            B_Close.Text = "Schließen"
        End If
        B_Close.Enabled = remainingDisableSecconds <= 0
        B_Close.Update()
    End Sub

    Private Sub B_Refresh_Click(sender As Object, e As EventArgs) Handles B_Refresh.Click
        WB_AdvertisingBrowser.Document.InvokeScript("LoadGoogleAnalytics")
    End Sub

    Private Sub WB_AdvertisingBrowser_NewWindow(sender As Object, e As CancelEventArgs) Handles WB_AdvertisingBrowser.NewWindow
        e.Cancel = True
        ' The browser's current status text is used as the URL to open.
        Dialogs.Dialogs.OpenUrl(WB_AdvertisingBrowser.StatusText)
    End Sub

    Private Async Sub WB_AdvertisingBrowser_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WB_AdvertisingBrowser.Navigating
        Dim lUrlString As String = e.Url.OriginalString

        If lUrlString.StartsWith("Application:", StringComparison.CurrentCultureIgnoreCase) Then
            ' Cancel must be set before the Await, because the event returns to the browser at the
            ' first Await.
            e.Cancel = True
            ' Only the text after the case-insensitive prefix is parsed, e.g. "Application:abc"
            ' yields "abc".
            Dim lEvent As ApplicationLinkClickEventArgs = ApplicationLinkClickEventArgs.Parse(New String(lUrlString.Skip("Application:".Length).ToArray()))
            Await _viewModel.HandleApplicationEvent(lEvent)
            If lEvent.CloseAdvertisingWindow Then
                ForceClose()
            End If
        ElseIf (e.Url.Scheme = Uri.UriSchemeHttp Or e.Url.Scheme = Uri.UriSchemeHttps) And e.TargetFrameName.Trim().ToLower() = "_blank" Then
            e.Cancel = True
            Dialogs.Dialogs.OpenUrl(e.Url.ToString())
        End If
    End Sub

    Private Async Sub CountDownCloseButtonDelayAsync()
        ' The deadline uses the wall clock; each tick recomputes the remaining seconds, e.g. 9.6 s
        ' shows as 10.
        Dim lTimeOut As Date = Date.Now + _viewModel.DisableCloseWindowTimespan

        While lTimeOut > Date.Now
            UpdateCloseButton(CInt((lTimeOut - Date.Now).TotalSeconds))
            Await Task.Delay(1000)
        End While

        ' The loop can end with a positive value displayed, so this final call enables the button
        ' and removes the count.
        UpdateCloseButton(0)
    End Sub

End Class
End Namespace
