' Event arguments that carry the data connect manager from before and after a change. Both are set
' once in the constructor and are read-only afterwards.
Namespace App.Core.DataModel
	Public Class DataConnectChangedEventArgs
		Inherits EventArgs

		Public Sub New(oldValue As DataConnect.DataConnectManager, newValue As DataConnect.DataConnectManager)
			_OldValue = oldValue
			_NewValue = newValue
		End Sub

		Public ReadOnly Property OldValue As DataConnect.DataConnectManager

		Public ReadOnly Property NewValue As DataConnect.DataConnectManager
	End Class
End Namespace
