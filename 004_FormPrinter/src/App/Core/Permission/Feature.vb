Namespace App.Core.Permission
	''' <summary>
	''' Represents all product features that can be tested for their current permission.
	''' </summary>
	Public Enum Feature
		''' <summary>
		''' The TargetPage uses data based on a remote data connection.
		''' </summary>
		DataConnect
		''' <summary>
		''' Permission to export the content.
		''' </summary>
		Export
		''' <summary>
		''' MultiPages can be loaded.
		''' </summary>
		MultiPages
		''' <summary>
		''' The application can be controlled remotely.
		''' </summary>
		RemoteControl
		''' <summary>
		''' TargetPage permission to interact with the SelDateTime.
		''' </summary>
		SelDateTimePicker
		''' <summary>
		''' TargetPage permission to interact with the SelPictureBox.
		''' </summary>
		SelPictureBox
		''' <summary>
		''' Permission to comericially use the appplication to gain money using the created product.
		''' </summary>
		CommercialUse
		''' <summary>
		''' Permission to interact with auto recognition part of the application
		''' </summary>
		AutoRegognition
		''' <summary>
		''' TargetPage permission for professional features targetted to highly professional forms.
		''' </summary>
		ProfessionalFeature
	End Enum
End Namespace
