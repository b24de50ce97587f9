' Form attributes with defaults for zoom, saved zoom and last print log. Only the zoom factor is
' written to XML, as a Single.
Imports AppWorkspace

Namespace App.Core.DataModel
	Public Class FormularAttributes
		Inherits AttributeMgr

		Public Sub New()
			_attributes.Add(KEY_ZOOM_FACTOR, CDbl(1))
			_attributes.Add(KEY_SAVED_ZOOM_FACTOR, CDbl(1))
			_attributes.Add(KEY_LAST_PRINT_LOG, Nothing)
		End Sub

		Public Const KEY_ZOOM_FACTOR As String = "ZoomFactor"
		Public Const KEY_SAVED_ZOOM_FACTOR As String = "SavedZoomFactor"
		Public Const KEY_LAST_PRINT_LOG As String = "LastPrintLog"

		Public Overrides Sub LoadFromXml(document As SerXMLFileFormat)
			_attributes(KEY_ZOOM_FACTOR) = document.GetSingle(KEY_ZOOM_FACTOR)
			' After loading, the saved copy starts out equal to the loaded zoom value.
			_attributes(KEY_SAVED_ZOOM_FACTOR) = _attributes(KEY_ZOOM_FACTOR)
		End Sub

		Public Overrides Sub SaveToXml(document As SerXMLFileFormat)
			document.SetSingle(KEY_ZOOM_FACTOR, CType(_attributes(KEY_ZOOM_FACTOR), Single))
		End Sub

		Public Overrides Sub SaveCommitted()
			' Marks the current zoom as persisted once the database write has succeeded.
			_attributes(KEY_SAVED_ZOOM_FACTOR) = _attributes(KEY_ZOOM_FACTOR)

			MyBase.SaveCommitted()
		End Sub
	End Class
End Namespace
