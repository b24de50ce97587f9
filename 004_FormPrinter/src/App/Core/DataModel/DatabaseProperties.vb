' Immutable database binding of a form that round-trips through a SerXMLFileFormat under fixed
' keys. It creates a MySQL provider from the connection string registered under its connection
' name.
Imports FormPrinter.App.Core.Database

Namespace App.Core.DataModel
	Public Class DatabaseProperties
		''' <summary>
		''' Returns one shared instance whose properties are all Nothing or zero, so its
		''' HasDatabaseConnection is False.
		''' </summary>
		Public Shared Function Empty() As DatabaseProperties
			Static emptyInstance As New DatabaseProperties()
			Return emptyInstance
		End Function

		Private Sub New()

		End Sub

		Public Sub New(ByVal connectionName As String, ByVal tableName As String, ByVal providerType As Integer, ByVal titleColumnName As String)
			Me.New()
			_ConnectionName = connectionName
			_TableName = tableName
			_ProviderType = providerType
			_TitleColumnName = titleColumnName
		End Sub

		Public ReadOnly Property ConnectionName As String

		Public ReadOnly Property TableName As String

		Public ReadOnly Property ProviderType As Integer

		Public ReadOnly Property TitleColumnName As String

		Public ReadOnly Property HasDatabaseConnection As Boolean
			Get
				' Both names are required, while TitleColumnName and ProviderType play no part in
				' this check.
				Return ConnectionName IsNot Nothing AndAlso TableName IsNot Nothing
			End Get
		End Property

		Public Shared Function LoadFromXml(source As AppWorkspace.SerXMLFileFormat) As DatabaseProperties
			With source
				Return New DatabaseProperties(
					.GetString("ConnectionName"),
					.GetString("TableName"),
					.GetInteger("ProviderType"),
					.GetString("TitleColumnName"))
			End With
		End Function

		Public Sub SaveToXml(target As AppWorkspace.SerXMLFileFormat)
			With target
				.SetString("ConnectionName", ConnectionName)
				.SetString("TableName", TableName)
				.SetInteger("ProviderType", ProviderType)
				.SetString("TitleColumnName", TitleColumnName)
			End With
		End Sub

		Public Function CreateProvider() As IDatabaseProvider
			' The connection string is looked up by ConnectionName. ProviderType is not consulted,
			' and the provider is always MySQL.
			Return New MySqlDatabaseProvider(Context.Config.DbConnectionStrings(ConnectionName))
		End Function

		Public Function AddEmptyConnectionStringIfNotExists() As Boolean
			' Returns True only when it registered an empty string for a previously unknown
			' connection name.
			If Not Context.Config.DbConnectionStrings.ContainsKey(ConnectionName) Then
				Context.Config.DbConnectionStrings.Add(ConnectionName, "")
				Return True
			End If

			Return False
		End Function
	End Class
End Namespace
