Imports System.Runtime.CompilerServices

Namespace App.Common.Utils
    ''' <summary>
    ''' Repräsentiert einen Wertebereich.
    ''' Wird durch den Wertebereichntyp <c>T</c> und der Min- und Max-Grenze
    ''' definiert.
    ''' Der Min+Max ist auch gleichzeitig Bestdandteil der benhaltenen Wertemenge
    ''' </summary>
    Public Class Range(Of T As IComparable(Of T))
        ''' <summary>
        ''' Both bounds belong to the range and cannot change after construction, so a range built
        ''' with equal bounds holds exactly one value.
        ''' </summary>
        Private ReadOnly _lowerBound As T
        Private ReadOnly _upperBound As T

        ''' <summary>
        ''' Friend, so code outside this assembly builds ranges through Range.Create. The Nothing
        ''' checks only matter for reference types, because value types are never Nothing.
        ''' </summary>
        Friend Sub New(ByVal lowerBound As T, ByVal upperBound As T)
            'Grenzen prüfen
            If lowerBound Is Nothing Then
                Throw New ArgumentNullException("lowerBound")
            ElseIf upperBound Is Nothing Then
                Throw New ArgumentNullException("upperBound")
            ElseIf lowerBound.CompareTo(upperBound) > 0 Then
                ' Equal bounds pass; only a lower bound that compares above the upper bound
                ' throws.
                Throw New ArgumentException("lowerBound muss kleiner sein als upperBound")
            End If

            'Werte ablegen
            _lowerBound = lowerBound
            _upperBound = upperBound
        End Sub

        ''' <summary>
        ''' Die Untergrenze
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LowerBound As T
            <DebuggerStepThrough()>
            Get
                Return _lowerBound
            End Get
        End Property

        ''' <summary>
        ''' Die Obergrenze
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property UpperBound As T
            <DebuggerStepThrough()>
            Get
                Return _upperBound
            End Get
        End Property

        ''' <summary>
        ''' Prüft ob ein Wert <paramref name="value" /> in der Wertemenge
        ''' des Wertebereichs enthalten ist
        ''' </summary>
        ''' <param name="value">Gibt den zu prüfenden Wert an</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function Contains(ByVal value As T) As Boolean
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Both ends are inclusive: the range 1..5 contains 1 and 5. And evaluates both
            ' comparisons even when the first is already False.
            Return value.CompareTo(LowerBound) >= 0 And value.CompareTo(UpperBound) <= 0
        End Function
    End Class

    ''' <summary>
    ''' Wrapped-Class, um auch ohne angabe des Namespaces Wertereichobjekte zu erstellen
    ''' </summary>
    ''' <remarks></remarks>
    Public Module Range

        ''' <summary>
        ''' Same checks as the constructor, but reported under the names from and to.
        ''' </summary>
        Function Create(Of T As IComparable(Of T))(ByVal from As T, ByVal [to] As T) As Range(Of T)
            If from Is Nothing Then Throw New ArgumentNullException("from")
            If [to] Is Nothing Then Throw New ArgumentNullException("to")
            Return New Range(Of T)(from, [to])
        End Function

        ''' <summary>
        ''' Gibt den nächstgroßen oder nächstkleineren Wert innerhalb des Wertebereichs
        ''' zurück, sofern <paramref name="value"/> kein Wert des Wertebereichs ist.
        ''' Ist <paramref name="value"/> kleiner als  <paramref name="range"/>.<see cref="Range.LowerBound"/>
        ''' wird <paramref name="range"/>.<see cref="Range.LowerBound"/> zurückgegeben,
        ''' ist <paramref name="value"/> größer als  <paramref name="range"/>.<see cref="Range.UpperBound"/>
        ''' wird  <paramref name="range"/>.<see cref="Range.UpperBound"/> zurückgegeben
        ''' </summary>
        ''' <typeparam name="T"> Wertebereichtyp </typeparam>
        ''' <param name="value"> Wert, der evt. korrigiert werden muss </param>
        ''' <param name="range"> Wertebereichd </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Function AssureValueInRange(Of T As IComparable(Of T))(ByVal value As T, ByVal range As Range(Of T)) As T
            'Nothing Check
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If range Is Nothing Then Throw New ArgumentNullException("range")

            'Prüfen, ob ein korrigieren nötig ist
            If value.CompareTo(range.LowerBound) < 0 Then Return range.LowerBound
            ' Clamps to the nearer bound: in 1..5, -3 gives 1, 7 gives 5 and 3 stays 3.
            If value.CompareTo(range.UpperBound) > 0 Then Return range.UpperBound

            Return value
        End Function

        ''' <summary>
        ''' Gibt die Länge des Wertebereichs zurück
        ''' </summary>
        ''' <param name="r"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Function Lenght(ByVal r As Range(Of Integer)) As Integer
            ' Counts both bounds, so 3..7 gives 5. With default overflow checking, a range
            ' spanning more than Integer.MaxValue values throws OverflowException.
            Return r.UpperBound - r.LowerBound + 1
        End Function

        ''' <summary>
        ''' Gibt die Länge des Wertebereichs zurück
        ''' </summary>
        ''' <param name="r"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Function Lenght(ByVal r As Range(Of Long)) As Long
            ' Same as the Integer version, e.g. 10..10 gives 1.
            Return r.UpperBound - r.LowerBound + 1
        End Function

    End Module

End Namespace
