Namespace App.Core.Permission
	''' <summary>
	''' Provides interaction methods to interact with the user.
	''' </summary>
	Public Interface IPermissionUserInteraction
		''' <summary>
		''' Shows the application demo registration dialog that can be used to
		''' interact with the demo application version.
		''' </summary>
		''' <param name="remainingDemoDays">The days the user can use the application in demo mode, therefore not
		''' needed to buy.</param>
		''' <param name="buyUrl">The url the user can find edition, enterprise and buy information for.</param>
		''' <param name="edition">The current <paramref name="edition"/> edition to promote.</param>
		''' <returns>True if the user does not want to buy. In this case demo mode will proceed.</returns>
		Function ShowApplicationDemoNotification(remainingDemoDays As Integer, buyUrl As String, edition As Licensefile.Editionen) As Boolean
		''' <summary>
		''' Asks the user if he wants to use the feature as a demo.
		''' </summary>
		Function UseFeatureAsDemo(neededEdition As Licensefile.Editionen) As UseFeatureResult
		''' <summary>
		''' Pops up an error message box stating that the license file is invalid!
		''' Asks the user if he wants to select a new licensefile!
		''' </summary>
		Function TryGetNewerLicense(key As String, remainingDays As Integer) As Boolean
	End Interface

	''' <summary>
	''' Represents the <see cref="Feature"/> Demo answer.
	''' </summary>
	Public Enum UseFeatureResult
		''' <summary>
		''' UseAsDemo is 0, so an unset result means using the feature as a demo, not declining it.
		''' </summary>
		UseAsDemo
		''' <summary>
		''' New answers belong at the end, because inserting one earlier shifts the numeric value of
		''' every later member.
		''' </summary>
		DontUseAsDemo
		ReloadLicenseAndDecideNew
	End Enum
End Namespace
