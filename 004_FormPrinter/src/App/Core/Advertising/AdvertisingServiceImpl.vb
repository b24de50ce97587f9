Namespace App.Core.Advertising
''' <summary>
''' Shows the campaign loaded in the background when the program closes. It reloads whenever the
''' provider reports changed data or a refresh is requested.
''' </summary>
Public Class AdvertisingServiceImpl
    Implements IAdvertisingService

    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "AdvertisingService")

    Private ReadOnly _htmlAdvertisingProvider As IHtmlAdvertisingProvider
    Private ReadOnly _htmlAdvertisingDisplayService As IHtmlAdvertisingDisplayService
    Private ReadOnly _config As FormPrinter.App.Core.Configuration.Settings

    ''' <summary>
    ''' Every load replaces this task. The display path reads whichever task is current and never
    ''' waits for it, so a load still running at display time means no ad.
    ''' </summary>
    Private _campaignLoadTask As Task(Of CampaignData)

    Public Sub New(htmlAdvertisingProvider As IHtmlAdvertisingProvider, htmlAdvertisingDisplayService As IHtmlAdvertisingDisplayService, config As FormPrinter.App.Core.Configuration.Settings)
        _htmlAdvertisingProvider = htmlAdvertisingProvider
        _htmlAdvertisingDisplayService = htmlAdvertisingDisplayService
        _config = config
        AddHandler _htmlAdvertisingProvider.UnderlyingDataChanged, AddressOf Me.AdvertisingProvider_UnderlyingDataChanged

        InitializeCampaignData()
    End Sub

    Private Sub AdvertisingProvider_UnderlyingDataChanged(sender As Object, e As EventArgs)
        InitializeCampaignData()
    End Sub

    Private Sub InitializeCampaignData()
        ' Trims the history to its limit before each load, not only when a new entry is saved.
        CleanupOldCampaigns()

        ' Hinweis: Der ContinueWith kann u.U. überflüssig sein. Fehler, die im Task auftreten, sind immer noch mit verfügbar 
        _campaignLoadTask = _htmlAdvertisingProvider.GetCampaignAsync(_config)
        ' A faulted load skips the preload and leaves the previously preloaded URL in place.
        _campaignLoadTask.ContinueWith(Sub(t)
                                           If t.IsFaulted Then Return
                                           _htmlAdvertisingDisplayService.PreloadUrl(t.Result.CampaignUrl)
                                       End Sub)
    End Sub

    ''' <summary>
    ''' Only AppClosing is handled. Any other trigger throws to the caller, because the
    ''' exception is raised outside the try block below.
    ''' </summary>
    Public Sub HandleAdvertising(advertisingTriggerMoment As AdvertisingTriggerMoment) Implements IAdvertisingService.HandleAdvertising
        Select Case advertisingTriggerMoment
            Case AdvertisingTriggerMoment.AppClosing
                HandleAdvertisingInternal()
            Case Else
                Throw New InvalidOperationException("Unbekannter Trigger")
        End Select
    End Sub

    Public Sub RefreshAdvertisingData() Implements IAdvertisingService.RefreshAdvertisingData
        InitializeCampaignData()
    End Sub


    ''' <summary>
    ''' The update check is repeated in EnsureCampaignIsReadyToShow. Any exception from the display
    ''' path is only logged as a warning, so a failing ad never aborts the caller.
    ''' </summary>
    Private Sub HandleAdvertisingInternal()
        If Context.RunUpdate Then
            ' Während des Updates werden keine Werbekampagnen gestartet
            Return
        End If

        Try
            If EnsureCampaignIsReadyToShow() Then
                ' Result does not block here: the readiness check already required a completed,
                ' unfaulted, uncancelled task.
                Dim campaign = _campaignLoadTask.Result
                DisplayReadyToShowAdvertising(campaign)
            End If
        Catch e As Exception
            logger.Warn("Beim Anzeigen der Kampagne ist ein unerwarteter Fehler aufgetreten", e)
        End Try
    End Sub

    ''' <summary>
    ''' True only if the load finished successfully, the campaign is not empty, no update runs and
    ''' the display service reports ready.
    ''' </summary>
    Private Function EnsureCampaignIsReadyToShow() As Boolean
        Dim isReady = False


        ' A task still running or cancelled has no Exception, so it gets the second message.
        If Not _campaignLoadTask.IsCompleted Or _campaignLoadTask.IsCanceled Or _campaignLoadTask.IsFaulted Then
            If _campaignLoadTask.Exception IsNot Nothing Then
                logger.Info("Kampagne konnte nicht abgerufen werden (Fehler). Die Kampagne wird daher nicht angezeigt", _campaignLoadTask.Exception)
            Else
                logger.Info("Kampagne konnte bis zum Anzeigezeitpunkt nicht abgerufen werden. Sie wird daher nicht angezeigt")
            End If
        ElseIf _campaignLoadTask.Result.IsEmpty Then
            logger.Info("Keine Kampagne anzuzeigen.")
        ElseIf Context.RunUpdate Then
            logger.Info("Update läuft. Kampagne wird nicht angezeigt.")
        ElseIf Not _htmlAdvertisingDisplayService.IsReadyToShow Then
            logger.Info("Kampagne wird nicht angezeigt, da sie zum Anzeigezeitpunkt noch nicht fertig geladen ist.")
        Else
            isReady = True
        End If

        Return isReady
    End Function

    Private Sub DisplayReadyToShowAdvertising(data As CampaignData)
        logger.InfoFormat("Kampagne mit der Id {0} wird angezeigt.", data.CampaignId)

        ' The entry is stored with placeholder goals before the dialog opens. If the process ends
        ' during the dialog, the entry keeps "Goals are pending".
        Dim displayedAdvertising = SaveCampaignAdvertising(data)
        ' Blocks until the dialog closes. Returns the last goal set by a link, "" if none was set,
        ' or "-1" if showing failed.
        Dim reachedGoals = _htmlAdvertisingDisplayService.OpenAdvertising(data)
        UpdateCampaignImpression(displayedAdvertising, reachedGoals)

        ' Counted only after the dialog has closed.
        _htmlAdvertisingProvider.DisplayedAdvertisingsInSession += 1
    End Sub

    Private Function SaveCampaignAdvertising(data As CampaignData) As DisplayedAdvertising
        Dim displayedAdvertising As New DisplayedAdvertising With {
            .CampaignId = data.CampaignId,
            .DisplayDatetime = DateTime.Now,
            .Goals = "Goals are pending"
        }
        _config.DisplayedAdvertisings.Add(displayedAdvertising)
        CleanupOldCampaigns()
        _config.Save_async()
        Return displayedAdvertising
    End Function

    ''' <summary>
    ''' Ein Eintrag wird erst dann abgelegt, wenn eine Kampagne abgerufen wird.
    ''' (Es macht also keinen sinn, die Beibehaltung der Einträge versionsabhängig zu machen)
    ''' </summary>
    Private Sub CleanupOldCampaigns()
        ' Entries are appended, so index 0 is the oldest. Example: 12 entries lose the first 3,
        ' leaving the newest 9.
        While _config.DisplayedAdvertisings.Count > 9
            _config.DisplayedAdvertisings.RemoveAt(0)
        End While
    End Sub

    Private Sub UpdateCampaignImpression(advertising As DisplayedAdvertising, reachedGoals As String)
        ' This is the same object held in the settings list, so the save below writes the updated
        ' goals.
        advertising.Goals = reachedGoals
        _config.Save_async()
    End Sub

    ' So wird das Dispose-Pattern in VB.NET implementiert
#Region "IDisposable Support"
    Private disposedValue As Boolean ' So erkennen Sie überflüssige Aufrufe

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposing only unsubscribes. A load task already running keeps running.
        If Not Me.disposedValue Then
            If disposing Then
                RemoveHandler _htmlAdvertisingProvider.UnderlyingDataChanged, AddressOf Me.AdvertisingProvider_UnderlyingDataChanged
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das verwaltbare Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
