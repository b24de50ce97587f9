Imports System
Imports System.Collections.Generic

Namespace App.Core.DataConnect.Provider
	''' <summary>
	''' Represents an access of a selected source.
	''' </summary>
	Public Interface IConnectionProperties
		Inherits IDisposable
		''' <summary>
		''' The SQL conform constant id useable for queries.
		''' </summary>
		ReadOnly Property Id() As Integer

		''' <summary>
		''' If true, the source can't be modified.
		''' </summary>
		ReadOnly Property IsReadOnly() As Boolean

		''' <summary>
		''' True if successfully initialized.
		''' </summary>
		ReadOnly Property IsConnected() As Boolean

		''' <summary>
		''' Gets the worksheets.
		''' </summary>
		Function GetWorksheets() As IEnumerable(Of String)

		''' <summary>
		''' Bring the data to front.
		''' </summary>
		Sub BringToFront()
	End Interface
End Namespace
