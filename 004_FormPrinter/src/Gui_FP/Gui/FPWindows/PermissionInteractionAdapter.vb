' Adapts the permission core's user-interaction interface to Windows Forms dialogs by forwarding
' each call to a shared LicenseForm method. The stored main form is passed as owner where the
' dialog takes one.
Imports FormPrinter.App.Core.Permission

Namespace Gui_FP.Gui.FPWindows
Public Class PermissionInteractionAdapter : Implements IPermissionUserInteraction

  ''' <summary>
  ''' Set once in the constructor and handed to the registration and demo-question dialogs;
  ''' TryGetNewerLicense does not use it.
  ''' </summary>
  Private ReadOnly mainForm As Form
  Public Sub New(ByVal mainForm As Form)
    Me.mainForm = mainForm
  End Sub

  Public Function ShowApplicationDemoNotification(ByVal remainingDemoDays As Integer, ByVal buyUrl As String, edition As Licensefile.Editionen) As Boolean Implements IPermissionUserInteraction.ShowApplicationDemoNotification
    Return LicenseForm.ShowRegistrierung(remainingDemoDays, buyUrl, edition, Me.mainForm)
  End Function

  Public Function TryGetNewerLicense(key As String, remainingDays As Integer) As Boolean Implements IPermissionUserInteraction.TryGetNewerLicense
    Return LicenseForm.TryGetNewerLicense(key, remainingDays)
  End Function

  Public Function UseFeatureAsDemo(neededEdition As Licensefile.Editionen) As UseFeatureResult Implements IPermissionUserInteraction.UseFeatureAsDemo
    ' Yes means run the feature as a demo, Retry means reload the license and decide again, and
    ' any other result declines.
    Select Case LicenseForm.ShowAskForDemo(neededEdition, Me.mainForm)
      Case DialogResult.Yes : Return UseFeatureResult.UseAsDemo
      Case DialogResult.Retry : Return UseFeatureResult.ReloadLicenseAndDecideNew
      Case Else : Return UseFeatureResult.DontUseAsDemo
    End Select
  End Function

End Class
End Namespace
