Namespace App.Common.Utils
	Public Module Extensions
		''' <summary>
		''' Combines the elements of two sequences pairwise using the given function,
		''' until one of the sequences ends.
		''' </summary>
		Public Iterator Function Zip(Of TFirst, TSecond, TResult)(first As IEnumerable(Of TFirst), second As IEnumerable(Of TSecond), func As Func(Of TFirst, TSecond, TResult)) As IEnumerable(Of TResult)
			' As an iterator, these checks run at the first MoveNext, not when Zip is called.
			If first Is Nothing Then Throw New ArgumentNullException("first")
			If second Is Nothing Then Throw New ArgumentNullException("second")
			If func Is Nothing Then Throw New ArgumentNullException("func")
			Using firstEnumerator = first.GetEnumerator()
				Using secondEnumerator = second.GetEnumerator()
					' With AndAlso, second is not advanced once first ends; an empty side yields
					' nothing.
					While firstEnumerator.MoveNext() AndAlso secondEnumerator.MoveNext()
						Yield func(firstEnumerator.Current, secondEnumerator.Current)
					End While
				End Using
			End Using
		End Function
	End Module
End Namespace
