' Opens the upgrade dialog for a locked feature, choosing the lowest-keyed edition that unlocks it
' and showing it modally over OwnerWindow.
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.License

Namespace Gui_FP.Gui.FPWindows
Public Class TestFeatureInDemoModusAdapter
    Public Property OwnerWindow As System.Windows.Forms.IWin32Window

    Private ReadOnly _licenseActivationService As FplxLicenseActivationService

    Public Sub New(licenseActivationService As FplxLicenseActivationService)
        _licenseActivationService = licenseActivationService
    End Sub

    Public Sub ShowPromotionFor(feature As Feature, ByVal licenseManager As ILicenseManager)
        Dim neededEditions = licenseManager.NeededEditions(feature)
        ' With no needed editions, FirstOrDefault yields Nothing, so no dialog appears.
        Dim editionForUpgrade = neededEditions.OrderBy(Function(v) v.Key).FirstOrDefault()

        If editionForUpgrade IsNot Nothing Then
            ' Using disposes the form after the modal call returns.
            Using dialog As New TestFeatureInDemoModus(editionForUpgrade, _licenseActivationService, licenseManager)
                dialog.ShowDialog(OwnerWindow)
            End Using
        End If
    End Sub
End Class
End Namespace
