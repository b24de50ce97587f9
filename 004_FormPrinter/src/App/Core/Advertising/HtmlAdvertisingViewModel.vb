' Acts both as the display service that the advertising service calls and as a bindable view model
' for the HTML advertising window. PreloadUrl sets the URL early and notifies listeners on the
' owner form's thread. OpenAdvertising then applies the campaign's URL and size, runs the stored
' dialog function and blocks until it returns. While the dialog is open, link commands reach
' HandleApplicationEvent, which either opens a form or records the goal text that OpenAdvertising
' returns.
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.FPWindows

Namespace App.Core.Advertising
Public Class HtmlAdvertisingViewModel
    Implements IHtmlAdvertisingDisplayService, System.ComponentModel.INotifyPropertyChanged

    Private ReadOnly _openFormularService As IOpenFormularService
    Private ReadOnly _interactions As IUserInteractions
    Private _showDialogFunc As Func(Of DialogResult)
    Private ownerForm As Form

    ''' <summary>
    ''' Goal text returned by OpenAdvertising; it is cleared before each display and replaced when
    ''' an UpdateGoal command arrives.
    ''' </summary>
    Private _goals As String = ""

    Private _url As Uri
    ''' <summary>
    ''' Used until a campaign supplies its own width and height.
    ''' </summary>
    Private _advertisingSpaceSize As Size = New Size(360, 500)

    Public Sub New(openFormularService As IOpenFormularService, interactions As IUserInteractions)
        _openFormularService = openFormularService
        _interactions = interactions
    End Sub


#Region "Factory und Showdialog"
    ''' <summary>
    ''' Only this factory sets the owner form and dialog function. It creates the first view on
    ''' ownerWindow's thread through Invoke, so the view belongs to the GUI thread even when the
    ''' caller runs elsewhere.
    ''' </summary>
    Public Shared Function CreateWithDefaultView(openFormularService As IOpenFormularService, interactions As IUserInteractions, ownerWindow As Form) As HtmlAdvertisingViewModel
        Dim model = New HtmlAdvertisingViewModel(openFormularService, interactions)
        Dim view As HtmlAdvertisingView = Nothing

        ' Problem: erste HtmlAdvertisingView in eigener Task erzeugt => durch die Package-VDs nicht thread-safe möglich, die Gui-Instanz im Gui-Thread zu instantiieren.
        ' Es ist nicht möglich das alte View nach Erstellung erneut für den Gui-Thread zugänglich zu machen, obwohl zweites View-Objekt sauber initialisiert
        ' Daher übers Beenden von fp nochmal im selben Thread intialisieren
        ownerWindow.Invoke(Sub() view = New HtmlAdvertisingView(model, ownerWindow))

        ' Problem: zugriff auf das View zwingend nur aus Gui-Thread heraus
        model.SetShowDialogFunc(Function()
                                    Dim dlgRes = view.ShowDialog(ownerWindow)
                                    ' The closed view is disposed and a fresh one is assigned to
                                    ' the captured variable, so the next call shows a window that
                                    ' has not been disposed.
                                    view.Dispose()
                                    view = New HtmlAdvertisingView(model, ownerWindow)
                                    Return dlgRes
                                End Function)
        model.ownerForm = ownerWindow
        Return model
    End Function

    Public Sub SetShowDialogFunc(showDialogFunc As Func(Of DialogResult))
        _showDialogFunc = showDialogFunc
    End Sub
#End Region

#Region "ShowDisplayService (und Display)"
    Public Property IsReadyToShow As Boolean Implements IHtmlAdvertisingDisplayService.IsReadyToShow

    ''' <summary>
    ''' Any exception while showing, including a dialog function that was never set, returns "-1"
    ''' instead of goal text.
    ''' </summary>
    Public Function OpenAdvertising(campaign As CampaignData) As String Implements IHtmlAdvertisingDisplayService.OpenAdvertising
        Dim goals As String
        Try
            _goals = ""
            ' Sets the field directly, so, unlike PreloadUrl, no PropertyChanged for Url is raised
            ' here.
            _url = campaign.CampaignUrl
            AdvertisingSpaceSize = New Size(campaign.AdvertisingSpaceWidth, campaign.AdvertisingSpaceHeight)

            _showDialogFunc.Invoke()
            goals = _goals
        Catch ex As Exception
            goals = "-1"
        End Try

        Return goals
    End Function

    Public Sub PreloadUrl(newUrl As Uri) Implements IHtmlAdvertisingDisplayService.PreloadUrl
        Url = newUrl
    End Sub


    Public Property Url As Uri
        Get
            Return _url
        End Get
        Private Set(value As Uri)
            _url = value
            ' PreloadUrl is called from a task continuation in the advertising service, so the
            ' notification is sent to the owner form's thread.
            ownerForm.Invoke(Sub() RaisePropertyChanged(NameOf(Url)))
        End Set
    End Property

    Public ReadOnly Property DisableCloseWindowTimespan As TimeSpan
        Get
            Return TimeSpan.FromSeconds(3)
        End Get
    End Property

    Public Property AdvertisingSpaceSize As Size
        Get
            Return _advertisingSpaceSize
        End Get
        Private Set(value As Size)
            _advertisingSpaceSize = value
            ' Raised on the caller's thread, unlike the Url notification.
            RaisePropertyChanged(NameOf(AdvertisingSpaceSize))
        End Set
    End Property

    Public Function GetAdvertingSpaceSize(screen As Screen) As Size
        Dim screenSize = screen.WorkingArea.Size
        Return screenSize.Intersect(_advertisingSpaceSize)
    End Function
#End Region

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    Public Async Function HandleApplicationEvent(e As ApplicationLinkClickEventArgs) As Task
        Try
            Select Case e.CommandType
                Case ApplicationLinkClickCommandType.OpenFormular
                    Dim url = e.GetDataOrNull("url")
                    Await _openFormularService.OpenFormularFromWeb(url)

                Case ApplicationLinkClickCommandType.UpdateGoal
                    ' A command without a goal key stores Nothing, which OpenAdvertising then
                    ' returns.
                    Me._goals = e.GetDataOrNull("goal")
                Case Else
                    Throw New ArgumentException()
            End Select

        Catch ex As Exception
            ' Every failure here, including the ArgumentException for unknown command types, ends
            ' as an error notification and is not rethrown.
            _interactions.InformUser("Aktion konnte nicht erfolgreich ausgeführt werden", NotificationLevel.Error)
        End Try
    End Function
End Class
End Namespace
