' A rectangle in hundredths of an inch, stored as four mutable Single fields: X, Y, Width and
' Height. Edges, centre, corners, location and size are all computed from those four on every
' read, so changing Width moves Right and changing Height moves Bottom. Conversion to RectangleF
' and the constructor taking a RectangleF copy the numbers unchanged, so any mapping to pixels
' (for example through Zoll100ToPixel) has to happen outside this type. Equality compares the four
' numbers exactly.
Imports System.ComponentModel

Namespace App.Common.Utils
   ''' <summary>
   ''' Rectangle in units of 1/100 inch (Zoll/100), like USizeF and UPointF.
   ''' </summary>
   <Serializable>
   Public Structure URectangleF
      ''' <summary>
      ''' IsEmpty is true for this all-zero value, but also for any rectangle whose width or height
      ''' is zero or negative, so checking IsEmpty is not the same as comparing with Empty.
      ''' </summary>
      Public Shared ReadOnly Empty As New URectangleF()

      Public Sub New(location As UPointF, size As USizeF)
         Me.New(location.X, location.Y, size.Width, size.Height)
      End Sub

      ''' <summary> Takes the values as unit values. No pixel conversion happens here. </summary>
      Public Sub New(r As RectangleF)
         Me.New(r.X, r.Y, r.Width, r.Height)
      End Sub

      ''' <summary>
      ''' No checks are made: a negative width or height is kept as given, which makes Right smaller
      ''' than Left and IsEmpty true.
      ''' </summary>
      Public Sub New(x As Single, y As Single, width As Single, height As Single)
         Me.X = x
         Me.Y = y
         Me.Width = width
         Me.Height = height
      End Sub

      ''' <summary>
      ''' These are settable properties on a structure, so setting one on a copy (such as a value
      ''' returned from another property) leaves the original unchanged.
      ''' </summary>
      Public Property X As Single
      Public Property Y As Single
      Public Property Width As Single
      Public Property Height As Single

      <Browsable(False)>
      Public ReadOnly Property Left As Single
         Get
            Return X
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property Top As Single
         Get
            Return Y
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property Right As Single
         Get
            ' Derived on every read: X=10 and Width=30 give 40.
            Return X + Width
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property Bottom As Single
         Get
            Return Y + Height
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property VerticalCenter As Single
         Get
            ' Y=20 and Height=50 give 45.
            Return Y + Height / 2
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property Location As UPointF
         Get
            Return New UPointF(X, Y)
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property Size As USizeF
         Get
            Return New USizeF(Width, Height)
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property TopLeft As UPointF
         Get
            Return New UPointF(Left, Top)
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property TopRight As UPointF
         Get
            Return New UPointF(Right, Top)
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property BottomLeft As UPointF
         Get
            Return New UPointF(Left, Bottom)
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property BottomRight As UPointF
         Get
            Return New UPointF(Right, Bottom)
         End Get
      End Property

      <Browsable(False)>
      Public ReadOnly Property IsEmpty As Boolean
         Get
            Return Width <= 0 OrElse Height <= 0
         End Get
      End Property

      Public Function Contains(pt As UPointF) As Boolean
         ' The test is half-open: the left and top edges count as inside, the right and bottom
         ' edges do not. With X=0 and Width=10, a point at X=0 is inside and one at X=10 is not.
         ' An empty rectangle contains no point.
         Return pt.X >= Left AndAlso pt.X < Right AndAlso pt.Y >= Top AndAlso pt.Y < Bottom
      End Function

      ''' <summary> Enlarged by amount on every side (a negative amount shrinks it). </summary>
      Public Function Widen(amount As Single) As URectangleF
         ' Widen(5) on (10,10,20,20) gives (5,5,30,30), and Widen(-10) gives a width of 0. Called
         ' as r.Widen(x), this instance method takes precedence over the extension method of the
         ' same shape.
         Return New URectangleF(X - amount, Y - amount, Width + 2 * amount, Height + 2 * amount)
      End Function

      Public Function IntersectsWith(other As URectangleF) As Boolean
         ' The comparisons are strict, so rectangles that only touch do not intersect: for
         ' (0,0,10,10) and (10,0,5,5), 10 < 10 fails.
         Return other.Left < Right AndAlso Left < other.Right AndAlso other.Top < Bottom AndAlso Top < other.Bottom
      End Function

      ''' <summary> Copies the numbers without DPI conversion. </summary>
      Public Shared Widening Operator CType(r As URectangleF) As RectangleF
         Return New RectangleF(r.X, r.Y, r.Width, r.Height)
      End Operator

      Public Shared Operator *(r As URectangleF, factor As Single) As URectangleF
         ' Scales about the origin, so position and size both change: (5,5,10,10) * 2 gives
         ' (10,10,20,20).
         Return New URectangleF(r.X * factor, r.Y * factor, r.Width * factor, r.Height * factor)
      End Operator

      Public Shared Operator /(r As URectangleF, factor As Single) As URectangleF
         ' Division by zero raises no error for Single; it yields infinity or NaN in all four
         ' fields.
         Return New URectangleF(r.X / factor, r.Y / factor, r.Width / factor, r.Height / factor)
      End Operator

      Public Shared Operator =(a As URectangleF, b As URectangleF) As Boolean
         Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Width = b.Width AndAlso a.Height = b.Height
      End Operator

      Public Shared Operator <>(a As URectangleF, b As URectangleF) As Boolean
         Return Not a = b
      End Operator

      Public Overrides Function Equals(obj As Object) As Boolean
         Return TypeOf obj Is URectangleF AndAlso DirectCast(obj, URectangleF) = Me
      End Function

      Public Overrides Function GetHashCode() As Integer
         ' XOR does not depend on order, so (1,2,3,4) and (2,1,4,3) get the same hash even though
         ' they are not equal.
         Return X.GetHashCode() Xor Y.GetHashCode() Xor Width.GetHashCode() Xor Height.GetHashCode()
      End Function

      Public Overrides Function ToString() As String
         ' Numbers are formatted with the current culture, so the decimal separator depends on the
         ' user's settings.
         Return String.Format(Globalization.CultureInfo.CurrentCulture, "{{X={0}, Y={1}, Width={2}, Height={3}}} [Zoll/100]", X, Y, Width, Height)
      End Function
   End Structure
End Namespace
