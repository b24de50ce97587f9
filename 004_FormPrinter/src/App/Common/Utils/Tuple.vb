Imports System.Globalization

Namespace App.Common.Utils
''' <summary>
''' Die intendierte Anwendung sind Dictionaries mit zusammengesetzten KEYS.
''' </summary>
Public NotInheritable Class Tuple

	''' <summary>
	''' Private, so the class only holds Create, which infers both type arguments.
	''' </summary>
	Private Sub New()
	End Sub

	Public Shared Function Create(Of T1, T2)(ByVal item1 As T1, ByVal item2 As T2) As Tuple(Of T1, T2)
		Return New Tuple(Of T1, T2)(item1, item2)
	End Function

End Class

''' <summary>
''' Provides a base type to represent a tuple with two values.
''' </summary>
''' <typeparam name="T1">Type of the first value.</typeparam>
''' <typeparam name="T2">Type of the second value.</typeparam>
<DebuggerDisplay("Item1={Item1};Item2={Item2}")>
Public Class Tuple(Of T1, T2)
	Implements System.IFormattable

	''' <summary>
	''' The default comparers use IEquatable where the item type has it and treat two null items as
	''' equal.
	''' </summary>
	Private ReadOnly Shared Item1Comparer As IEqualityComparer(Of T1) = EqualityComparer(Of T1).Default
	Private ReadOnly Shared Item2Comparer As IEqualityComparer(Of T2) = EqualityComparer(Of T2).Default

	''' <summary>
	''' Creates an instance of Tuple
	''' </summary>
	''' <param name="item1">The first value of the tuple</param>
	''' <param name="item2">The second value of the tuple</param>
	Public Sub New(ByVal item1 As T1, ByVal item2 As T2)
		Me.Item1 = item1
		Me.Item2 = item2
	End Sub

	Private _Item1 As T1
	''' <summary>
	''' Gets the first value of the tuple
	''' </summary>
	Public Property Item1 As T1
		Get
			Return _Item1
		End Get
		Private Set(value As T1)
			_Item1 = value
		End Set
	End Property

	Private _Item2 As T2
	''' <summary>
	''' Gets the second value of the tuple
	''' </summary>
	Public Property Item2 As T2
		Get
			Return _Item2
		End Get
		Private Set(value As T2)
			_Item2 = value
		End Set
	End Property

	''' <summary>
	''' Returns a value that indicates whether this instance is equal to a specified object.
	''' </summary>
	''' <param name="obj">An object to compare with this instance.</param>
	''' <returns>true if obj is a Tuple with the same value as this instance; otherwise, false.</returns>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		Dim objAsTuple As Tuple(Of T1, T2) = TryCast(obj, Tuple(Of T1, T2))
		' Only a tuple with exactly the same type arguments can be equal. A Tuple(Of Object,
		' Object) holding the same values is not.
		Return objAsTuple IsNot Nothing AndAlso Tuple(Of T1, T2).Item1Comparer.[Equals](Me.Item1, objAsTuple.Item1) AndAlso Tuple(Of T1, T2).Item2Comparer.[Equals](Me.Item2, objAsTuple.Item2)
	End Function

	''' <summary>
	''' Calculates the hash code for the current Tuple object.
	''' </summary>
	''' <returns>The hash code for the current Tuple object.</returns>
	Public Overrides Function GetHashCode() As Integer
		Dim h = 0
		' A null item adds nothing. Example: item hashes 5 and 2 give (5 << 3) Xor 2 = 42.
		If Not ReferenceEquals(Me.Item1, Nothing) Then h = Tuple(Of T1, T2).Item1Comparer.GetHashCode(Me.Item1)
		If Not ReferenceEquals(Me.Item2, Nothing) Then h = (h << 3) Xor Tuple(Of T1, T2).Item2Comparer.GetHashCode(Me.Item2)
		Return h
	End Function

	''' <summary>
	''' Returns a String that represents this instance.
	''' </summary>
	''' <returns>The string representation.</returns>
	Public Overrides Function ToString() As String
		Return Me.ToString(Nothing, CultureInfo.CurrentCulture)
	End Function

	''' <summary>
	''' Returns a String that represents this instance.
	''' </summary>
	''' <param name="format">Specifies the format.</param>
	''' <param name="formatProvider">Provides information to format the return value.</param>
	''' <returns>The string representation.</returns>
	Public Overloads Function ToString(ByVal format As String, ByVal formatProvider As IFormatProvider) As String Implements System.IFormattable.ToString
		' A custom format is a composite string with Item1 at {0} and Item2 at {1}. "{0}/{1}"
		' gives "3/4" for items 3 and 4.
		Return String.Format(formatProvider, If(format, "{0},{1}"), Me.Item1, Me.Item2)
	End Function

End Class
End Namespace
