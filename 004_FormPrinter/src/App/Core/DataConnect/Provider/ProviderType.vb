Namespace App.Core.DataConnect.Provider
    ''' <summary>
    ''' Objekt, das einen Provider für einen Tabellenkalkullationen-Typ repräsentiert 
    ''' </summary>
    <DebuggerDisplay("ProviderType {Name}, Accessible={IsAccessible}")>
    Public Class ProviderType
        Private ReadOnly _Id As Integer
        Private ReadOnly _isAcessibleFunc As Func(Of [Boolean])
        Private ReadOnly _Name As String

        Private ReadOnly _ProviderClass As Type

        ''' <summary>
        ''' Die Id des Providers
        ''' </summary>
        Public ReadOnly Property Id As Integer
            Get
                Return _Id
            End Get
        End Property

        ''' <summary>
        ''' Gibt an, ob der jeweilige Provider (noch) auf dem System installiert ist
        ''' </summary>
        ''' <returns></returns>
        Public Function IsAccessible() As Boolean
            ' The delegate runs on every call with no caching, so the answer can change between
            ' calls.
            Return _isAcessibleFunc.Invoke()
        End Function

        ''' <summary>
        ''' Der Name des Tabellenkalkulations-Typs
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Return _Name
            End Get
        End Property

        ''' <summary>
        ''' Der Providertyp der die Tabellenkalkulation kapselt
        ''' </summary>
        Friend ReadOnly Property ProviderClass As Type
            Get
                Return _ProviderClass
            End Get
        End Property

        ''' <summary>
        ''' The class given here is instantiated through Activator by the factory and must implement
        ''' IDataProvider.
        ''' </summary>
        Public Sub New(id As Integer, typ As Type, name As String, isAcessibleFunc As Func(Of Boolean))
            _Id = id
            _ProviderClass = typ
            _Name = name
            _isAcessibleFunc = isAcessibleFunc
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, ProviderType)
            ' Two instances with the same Id are equal even if their names or classes differ.
            Return other IsNot Nothing AndAlso other.Id = Id
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _Id.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
End Namespace
