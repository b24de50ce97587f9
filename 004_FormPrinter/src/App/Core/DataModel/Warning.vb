' Warning with a reason and optional data, where Nothing data becomes an empty array.
Namespace App.Core.DataModel
	Public Class Warning
		Public ReadOnly Property Data As Object()
		Public ReadOnly Property Reason As WarningReason

		Public Sub New(reason As WarningReason, Optional data As Object() = Nothing)
			Me.Reason = reason
			Me.Data = If(data, {})
		End Sub
	End Class
End Namespace
