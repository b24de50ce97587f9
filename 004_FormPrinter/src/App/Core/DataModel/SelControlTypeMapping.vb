Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls

Namespace App.Core.DataModel
	''' <summary>
	'''   Provides data about which <see cref="SelControl" /> types are available
	''' </summary>
	Public Class SelControlTypeMapping
		''' <summary>
		''' All types of <see cref="SelControl"/>s
		''' </summary>
		Private ReadOnly _AvailableSelControlTypes As New List(Of Type) From {
			GetType(SelTextBox),
			GetType(SelLabel),
			GetType(SelCheckBox),
			GetType(SelDateTimePicker),
			GetType(SelPictureBox)
		}

		''' <summary>
		''' All allowed types of <see cref="SelControl"/>s
		''' </summary>
		Private _AllowedSelControlTypes As New HashSet(Of Type)

		''' <summary>
		'''   Creates a new mapping
		''' </summary>
		''' <param name="licenseManager">A <see cref="ILicenseManager" /> to check if a specific control type is allowed with its given functionality</param>
		Public Sub New(licenseManager As ILicenseManager)
			_licenseManager = licenseManager

			' The licence manager's event holds a reference to this mapping, so the mapping stays
			' reachable as long as the manager does.
			AddHandler _licenseManager.LicenseChanged, AddressOf UpdateAllowedSelControlTypes

			' This first fill runs before any caller can subscribe, so the change event reaches no
			' handler here.
			UpdateAllowedSelControlTypes()
		End Sub

		Private ReadOnly _licenseManager As ILicenseManager

		''' <summary>
		'''   All <see cref="SelControl"/> types
		''' </summary>
		Public ReadOnly Property AvailableSelControlTypes As IReadOnlyCollection(Of Type)
			Get
				Return _AvailableSelControlTypes
			End Get
		End Property

		''' <summary>
		'''   Permitted <see cref="SelControl"/> types with the currently active license
		''' </summary>
		Public ReadOnly Property AllowedSelControlTypes As IEnumerable(Of Type)
			Get
				Return _AllowedSelControlTypes
			End Get
		End Property

		''' <summary>
		'''   Gets the <see cref="SelControl"/> type by name or <c>null</c> if not existing in the type collection
		''' </summary>
		Public Function GetTypeByNameOrNull(name As String) As Type
			' Only Type.Name is compared, not the namespace. The first match wins, and an unknown
			' name gives Nothing.
			Return AvailableSelControlTypes.FirstOrDefault(Function(v) v.Name = name)
		End Function

		''' <summary>
		'''   Checks if a <see cref="System.Type"/> with a given name exists and is allowed to be used
		''' </summary>
		Public Function TypeIsAllowedByTypeName(name As String) As Boolean
			' Only types allowed under the current licence count, so an unknown name gives False.
			Return AllowedSelControlTypes.Any(Function(v) v.Name = name)
		End Function

		''' <summary>
		'''   Updates the internal mappings for <see cref="AllowedSelControlTypes"/>
		''' </summary>
		Private Sub UpdateAllowedSelControlTypes()
			' Text box, label and check box are always allowed. Only the two licensed types can be
			' removed.
			Dim allowed As New HashSet(Of Type)(AvailableSelControlTypes)

			If Not _licenseManager.HasPermission(Features.SelDateTimePicker) Then allowed.Remove(GetType(SelDateTimePicker))
			If Not _licenseManager.HasPermission(Features.SelPictureBox) Then allowed.Remove(GetType(SelPictureBox))

			' Only the counts are compared, so the event is raised when the number of allowed
			' types differs.
			Dim changed = Not _AllowedSelControlTypes.Count = allowed.Count

			' A new set replaces the old one instead of changing it. Sets handed out earlier keep
			' their previous content.
			_AllowedSelControlTypes = allowed

			If changed Then OnAllowedSelControlsChanged()
		End Sub

		''' <summary>
		'''   Gets raised when the collection of usable <see cref="SelControl"/>s has changed
		''' </summary>
		Public Event AllowedSelControlsChanged As EventHandler(Of EventArgs)

		''' <summary>
		'''   Invokes the <see cref="AllowedSelControlsChanged"/> event
		''' </summary>
		Protected Sub OnAllowedSelControlsChanged()
			RaiseEvent AllowedSelControlsChanged(Me, New EventArgs())
		End Sub
	End Class
End Namespace
