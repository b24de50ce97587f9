Imports System.Collections.Generic
Imports AppWorkspace.AppWorkspace

Namespace Gui_FP.Gui.FPWindows.SetupWindow
	''' <summary>
	''' Represents a setup window that contains form templates.
	''' </summary>
	Public Interface ISetupWindow_ContainsFormularschablone
		''' <summary>
		''' The renderer containing the images of each form template.
		''' Plus, they contain needed data and supply an interface 
		''' to alter it.
		''' </summary>
		ReadOnly Property FormularSchablonen() As IList(Of TurboImageRenderer)
		''' <summary>
		''' true if the form(s) should be saved compressed,
		''' false if they should be saved as plain .fp file.
		''' </summary>
		Property SaveCompressed() As Boolean

		''' <summary>
		''' Gets a bool if the user can modify <see cref="SaveCompressed"/>.
		''' </summary>
		ReadOnly Property CanModifySaveCompressed() As Boolean

		''' <summary>
		''' The page format the form templates are made for.
		''' </summary>
		ReadOnly Property Format() As App.Common.Utils.USize
	End Interface
End Namespace
