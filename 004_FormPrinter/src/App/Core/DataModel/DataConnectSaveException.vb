' Exception for a failed save through a data connection, with a KnownError flag that survives
' serialization. GetObjectData writes the flag under the key "KnownError" and the protected
' serialization constructor reads it back, so both keys must stay identical.
Imports System.Runtime.Serialization

Namespace App.Core.DataModel
	<Serializable()>
	Public Class DataConnectSaveException
		Inherits Exception

		''' <summary>
		''' Leaves KnownError at its default of False.
		''' </summary>
		Public Sub New()
		End Sub

		Public Sub New(message As String, Optional knownError As Boolean = False)
			MyBase.New(message)
			_KnownError = knownError
		End Sub

		Public Sub New(message As String, innerException As Exception, Optional knownError As Boolean = False)
			MyBase.New(message, innerException)
			_KnownError = knownError
		End Sub

		Protected Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
			_KnownError = info.GetBoolean("KnownError")
		End Sub

		Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
			MyBase.GetObjectData(info, context)
			info.AddValue("KnownError", _KnownError)
		End Sub

		Private ReadOnly _KnownError As Boolean = False

		Public ReadOnly Property KnownError() As Boolean
			Get
				Return _KnownError
			End Get
		End Property
	End Class
End Namespace
