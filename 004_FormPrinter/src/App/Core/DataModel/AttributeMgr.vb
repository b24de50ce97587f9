Imports AppWorkspace

Namespace App.Core.DataModel
	''' <summary>
	'''   Stores additional key values to the formular
	''' </summary>
	Public MustInherit Class AttributeMgr
		''' <summary>
		'''   Stores key values in a <see cref="Dictionary(Of String, Object)" /> that can be accessed through its key and
		'''   value.
		''' </summary>
		Protected _attributes As New Dictionary(Of String, Object)

		''' <summary>
		'''   Writes all data of this object into a <see cref="SerXMLFileFormat" />
		''' </summary>
		''' <param name="document">The document to write the data into</param>
		Public MustOverride Sub SaveToXml(document As SerXMLFileFormat)

		''' <summary>
		'''   Reads all data of this object from a <see cref="SerXMLFileFormat" />
		''' </summary>
		''' <param name="document">The document containing the data</param>
		Public MustOverride Sub LoadFromXml(document As SerXMLFileFormat)

		''' <summary>
		'''   Gets called when the current data was successfully written to the database
		''' </summary>
		Public Overridable Sub SaveCommitted()
		End Sub

		''' <summary>
		''' The Dictionary indexer throws KeyNotFoundException for a missing key. Check HasAttribute
		''' first.
		''' </summary>
		Public Overridable Function GetAttribute(key As String) As Object
			Return _attributes(key)
		End Function

		Public Overridable Sub SetAttribute(key As String, value As Object)
			' Adds the key or overwrites its value. Never throws for a new key.
			_attributes(key) = value
		End Sub

		Public Overridable Function GetAttributeKeys() As IEnumerable(Of String)
			' Returns the live key collection. Changing the dictionary while enumerating it throws
			' InvalidOperationException.
			Return _attributes.Keys
		End Function

		Public Overridable Function HasAttribute(key As String) As Boolean
			Return _attributes.ContainsKey(key)
		End Function
	End Class

	''' <summary>
	''' Loading and saving do nothing, so attributes set here live only in memory.
	''' </summary>
	Friend Class EmptyAttributeMgr
		Inherits AttributeMgr

		Public Overrides Sub LoadFromXml(document As SerXMLFileFormat)

		End Sub

		Public Overrides Sub SaveToXml(document As SerXMLFileFormat)

		End Sub
	End Class
End Namespace
