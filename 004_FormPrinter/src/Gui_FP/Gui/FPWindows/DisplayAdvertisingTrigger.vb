Imports FormPrinter.App.Core.Advertising

Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Hands the closing of the main window to the advertising service, which then shows the campaign
''' it loaded in the background (AdvertisingTriggerMoment.AppClosing). Created once at start; it
''' lives as long as the window's events reference it.
''' </summary>
Public Class DisplayAdvertisingTrigger
    Private ReadOnly _advertisingService As IAdvertisingService

    Public Sub New(advertisingService As IAdvertisingService, form As Form)
        _advertisingService = advertisingService
        AddHandler form.FormClosing, AddressOf Form_FormClosing
        AddHandler form.FormClosed, AddressOf Form_FormClosed
    End Sub

    Private Sub Form_FormClosing(sender As Object, e As FormClosingEventArgs)
        ' Closing may have been cancelled (unsaved changes); then no campaign is shown.
        If e.Cancel Then Return
        _advertisingService.HandleAdvertising(AdvertisingTriggerMoment.AppClosing)
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs)
        _advertisingService.Dispose()
    End Sub
End Class
End Namespace
