' Defines four settable value types for sizes and points, in integer and Single variants, measured
' in hundredths of a Zoll. Each converts from pixels axis by axis using the X or Y DPI of a
' Resolution, and back to pixels via AsPixelSize or AsPixelPoint; both directions delegate to
' UUnitMethods. Operators work component by component. Conversions link the integer types to their
' Single counterparts and to System.Drawing types, and Round goes from Single back to integer.
' Sizes and points convert into each other by treating Width and Height as X and Y.
Imports System.ComponentModel

Namespace App.Common.Utils
''' <summary>
''' Represents size and position in DTP units, whereas 1 unit equals 1/100 Zoll.
''' </summary>
<Serializable>
Public Structure USize


#Region "Constructors"

	''' <summary>
	''' Default structure with both components zero, so Empty.IsEmpty is True and Empty equals any
	''' USize built from (0, 0).
	''' </summary>
	Public Shared ReadOnly Empty As New USize()

	''' <summary>
	''' Converts a pixel size using the horizontal DPI for Width and the vertical DPI for Height, so
	''' non-square resolutions are handled per axis.
	''' </summary>
	Sub New(s As Size, res As Resolution)
		Width = UUnitMethods.PixelToZoll100(s.Width, res.DpiX)
		Height = UUnitMethods.PixelToZoll100(s.Height, res.DpiY)
	End Sub

	''' <summary>
	''' Copies the values without any unit conversion; the Size must already hold hundredths of a
	''' Zoll, not pixels.
	''' </summary>
	Sub New(s As Size)
		Width = s.Width
		Height = s.Height
	End Sub

	Sub New(uWidth As Integer, uHeight As Integer)
		Width = uWidth
		Height = uHeight
	End Sub

#End Region


#Region "Implicit & Explicit conversations"

	''' <summary>
	''' Widening to Size and SizeF copies the raw unit values, so the result is not in pixels;
	''' AsPixelSize does that conversion.
	''' </summary>
	Public Shared Widening Operator CType(size As USize) As System.Drawing.Size
		Return New System.Drawing.Size(size.Width, size.Height)
	End Operator

	Public Shared Widening Operator CType(size As USize) As System.Drawing.SizeF
		Return New System.Drawing.SizeF(size.Width, size.Height)
	End Operator


	Public Shared Widening Operator CType(size As USize) As USizeF
		Return New USizeF(size.Width, size.Height)
	End Operator

	''' <summary>
	''' Declared Narrowing, so under Option Strict it needs an explicit CType, whereas UPoint
	''' converts to USize implicitly.
	''' </summary>
	Public Shared Narrowing Operator CType(size As USize) As UPoint
		Return New UPoint(size.Width, size.Height)
	End Operator


	''' <summary>
	''' Math.Round without a mode rounds midpoints to the nearest even number, so 2.5 becomes 2 and
	''' 3.5 becomes 4; CInt then throws OverflowException for values beyond the Integer range.
	''' </summary>
	Public Shared Function Round(pt As USizeF) As USize
		Return New USize(CInt(Math.Round(pt.Width)), CInt(Math.Round(pt.Height)))
	End Function

#End Region


#Region "Mathematical Operators"

	Public Shared Operator =(a As USize, b As USize) As Boolean
		Return (a.Width = b.Width AndAlso a.Height = b.Height)
	End Operator

	Public Shared Operator <>(a As USize, b As USize) As Boolean
		Return Not a = b
	End Operator


	Public Shared Operator +(a As USize, b As USize) As USize
		Return New USize(a.Width + b.Width, a.Height + b.Height)
	End Operator

	''' <summary>
	''' Negation reuses the Integer scaling operator with factor -1, so (3, -4) becomes (-3, 4).
	''' </summary>
	Public Shared Operator -(elem As USize) As USize
		Return elem * -1
	End Operator

	Public Shared Operator -(a As USize, b As USize) As USize
		Return New USize(a.Width - b.Width, a.Height - b.Height)
	End Operator


	''' <summary>
	''' Multiplies component by component rather than as vectors: (3, 4) * (2, 5) gives (6, 20).
	''' </summary>
	Public Shared Operator *(a As USize, b As USize) As USize
		Return New USize(a.Width * b.Width, a.Height * b.Height)
	End Operator

	Public Shared Operator *(a As USize, factor As Integer) As USize
		Return New USize(a.Width * factor, a.Height * factor)
	End Operator

	''' <summary>
	''' Scales Width by factors.X and Height by factors.Y, letting a UPoint carry two separate scale
	''' factors.
	''' </summary>
	Public Shared Operator *(a As USize, factors As UPoint) As USize
		Return New USize(a.Width * factors.X, a.Height * factors.Y)
	End Operator


	''' <summary>
	''' Integer operands of / are divided in floating point, so (3, 4) / (2, 8) gives (1.5, 0.5),
	''' and a zero divisor yields infinity or NaN instead of an exception.
	''' </summary>
	Public Shared Operator /(a As USize, b As USize) As USizeF
		Return New USizeF(
			a.Width / b.Width,
			a.Height / b.Height)
	End Operator

	''' <summary>
	''' Returns USizeF for the same reason: (5, 3) / 2 gives (2.5, 1.5), not a truncated result.
	''' </summary>
	Public Shared Operator /(a As USize, factor As Integer) As USizeF
		Return New USizeF(a.Width / factor, a.Height / factor)
	End Operator

#End Region


#Region "Addtional functions"

	''' <summary>
	''' Strictly greater, so a square size is not horizontal.
	''' </summary>
	Public ReadOnly Property IsHorizontal() As Boolean
		Get
			Return Width > Height
		End Get
	End Property

	''' <summary>
	''' Defined as the negation of IsHorizontal, which makes a square size count as vertical.
	''' </summary>
	Public ReadOnly Property IsVertical() As Boolean
		Get
			Return Not IsHorizontal
		End Get
	End Property

	''' <summary>
	''' Returns the size with the longer side as Width: 200 x 300 becomes 300 x 200, while 300 x 200
	''' comes back unchanged.
	''' </summary>
	Public Function HorizontalLandscape() As USize
		If IsHorizontal Then
			Return Me
		Else
			Return GetFlipped()
		End If
	End Function

	''' <summary>
	''' Counterpart of HorizontalLandscape: 300 x 200 becomes 200 x 300; a square is returned as is
	''' because it already counts as vertical.
	''' </summary>
	Public Function VerticalLandscape() As USize
		If IsVertical Then
			Return Me
		Else
			Return GetFlipped()
		End If
	End Function

	Public Function GetFlipped() As USize
		Return New USize(Height, Width)
	End Function


	''' <summary>
	''' Converts each axis with its own DPI, Width with DpiX and Height with DpiY, mirroring the
	''' pixel constructor.
	''' </summary>
	Public Function AsPixelSize(res As Resolution) As Size
		Dim pixelWidth = UUnitMethods.Zoll100ToPixel(Me.Width, res.DpiX)
		Dim pixelHeight = UUnitMethods.Zoll100ToPixel(Me.Height, res.DpiY)
		Return New Size(pixelWidth, pixelHeight)
	End Function

#End Region


#Region "Common Functions"

	''' <summary>
	''' Matches the = operator, but returns False for an object of any other type, including a boxed
	''' USizeF or UPoint with the same numbers.
	''' </summary>
	Public Overrides Function Equals(obj As Object) As Boolean
		If TypeOf obj Is USize Then
			Dim Pt As USize = CType(obj, USize)

			Return (Pt.Width = Me.Width) AndAlso (Pt.Height = Me.Height)
		End If
		Return False
	End Function

	Public Overrides Function ToString() As String
		' Doubled braces are literal braces in String.Format, giving for example {Width=300,
		' Height=200} [Zoll/100].
		Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "{{Width={0}, Height={1}}} [Zoll/100]", Me.Width, Me.Height)
	End Function


#End Region


#Region "Properties"

	''' <summary>
	''' Hidden from property grids; True only when both components are zero, so (0, 5) is not empty.
	''' </summary>
	<Browsable(False)>
	Public ReadOnly Property IsEmpty() As Boolean
		Get
			Return Width = 0 AndAlso Height = 0
		End Get
	End Property

	''' <summary>
	''' Both components are settable; because USize is a structure, changing a copy such as a
	''' returned value leaves the original untouched.
	''' </summary>
	Private _Width As Integer
	Public Property Width() As Integer
		Get
			Return _Width
		End Get
		Set(value As Integer)
			_Width = value
		End Set
	End Property

	Private _Height As Integer
	Public Property Height() As Integer
		Get
			Return _Height
		End Get
		Set(value As Integer)
			_Height = value
		End Set
	End Property

#End Region

End Structure


''' <summary>
''' Represents size and position in DTP units, whereas 1 unit equals 1/100 Zoll.
''' </summary>
<Serializable>
Public Structure USizeF


#Region "Constructors"

	Public Shared ReadOnly Empty As New USizeF()

	''' <summary>
	''' Same per-axis pixel conversion as USize, but the results stay fractional.
	''' </summary>
	Sub New(s As SizeF, res As Resolution)
		Width = UUnitMethods.PixelToZoll100(s.Width, res.DpiX)
		Height = UUnitMethods.PixelToZoll100(s.Height, res.DpiY)
	End Sub

	Sub New(s As SizeF)
		Width = s.Width
		Height = s.Height
	End Sub

	Sub New(uWidth As Single, uHeight As Single)
		Width = uWidth
		Height = uHeight
	End Sub

#End Region


#Region "Implicit & Explicit conversations"

	Public Shared Widening Operator CType(size As USizeF) As System.Drawing.SizeF
		Return New System.Drawing.SizeF(size.Width, size.Height)
	End Operator

	''' <summary>
	''' Narrowing like the USize-to-UPoint conversion; UPointF converts back to USizeF implicitly.
	''' </summary>
	Public Shared Narrowing Operator CType(size As USizeF) As UPointF
		Return New UPointF(size.Width, size.Height)
	End Operator

#End Region


#Region "Mathematical Operators"

	''' <summary>
	''' Compares Single values exactly, so sizes that differ only by rounding error from earlier
	''' arithmetic are unequal.
	''' </summary>
	Public Shared Operator =(a As USizeF, b As USizeF) As Boolean
		Return (a.Width = b.Width AndAlso a.Height = b.Height)
	End Operator

	Public Shared Operator <>(a As USizeF, b As USizeF) As Boolean
		Return Not a = b
	End Operator


	Public Shared Operator +(a As USizeF, b As USizeF) As USizeF
		Return New USizeF(a.Width + b.Width, a.Height + b.Height)
	End Operator

	Public Shared Operator -(a As USizeF, b As USizeF) As USizeF
		Return New USizeF(a.Width - b.Width, a.Height - b.Height)
	End Operator

	Public Shared Operator -(elem As USizeF) As USizeF
		Return elem * -1
	End Operator

	Public Shared Operator *(a As USizeF, b As USizeF) As USizeF
		Return New USizeF(a.Width * b.Width, a.Height * b.Height)
	End Operator

	Public Shared Operator *(a As USizeF, factor As Single) As USizeF
		Return New USizeF(a.Width * factor, a.Height * factor)
	End Operator

	Public Shared Operator *(a As USizeF, factors As UPointF) As USizeF
		Return New USizeF(a.Width * factors.X, a.Height * factors.Y)
	End Operator


	''' <summary>
	''' Single division: a zero divisor gives infinity or NaN rather than throwing.
	''' </summary>
	Public Shared Operator /(a As USizeF, b As USizeF) As USizeF
		Return New USizeF(a.Width / b.Width, a.Height / b.Height)
	End Operator

	Public Shared Operator /(a As USizeF, factor As Single) As USizeF
		Return New USizeF(a.Width / factor, a.Height / factor)
	End Operator

#End Region


#Region "Addtional functions"

	Public ReadOnly Property IsHorizontal() As Boolean
		Get
			Return Width > Height
		End Get
	End Property

	Public ReadOnly Property IsVertical() As Boolean
		Get
			Return Not IsHorizontal
		End Get
	End Property

	Public Function HorizontalLandscape() As USizeF
		If IsHorizontal Then
			Return Me
		Else
			Return GetFlipped()
		End If
	End Function

	Public Function VerticalLandscape() As USizeF
		If IsVertical Then
			Return Me
		Else
			Return GetFlipped()
		End If
	End Function

	Public Function GetFlipped() As USizeF
		Return New USizeF(Height, Width)
	End Function


	''' <summary>
	''' Uses DpiX for Width and DpiY for Height, like the integer variant.
	''' </summary>
	Public Function AsPixelSize(res As Resolution) As SizeF
		Dim pixelWidth = UUnitMethods.Zoll100ToPixel(Me.Width, res.DpiX)
		Dim pixelHeight = UUnitMethods.Zoll100ToPixel(Me.Height, res.DpiY)
		Return New SizeF(pixelWidth, pixelHeight)
	End Function

#End Region


#Region "Common Functions"

	''' <summary>
	''' Only a boxed USizeF matches; a USize with the same numbers returns False.
	''' </summary>
	Public Overrides Function Equals(obj As Object) As Boolean
		If TypeOf obj Is USizeF Then
			Dim Pt As USizeF = CType(obj, USizeF)

			Return (Pt.Width = Me.Width) AndAlso (Pt.Height = Me.Height)
		End If
		Return False
	End Function

	Public Overrides Function ToString() As String
		Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "{{Width={0}, Height={1}}} [Zoll/100]", Me.Width, Me.Height)
	End Function


#End Region


#Region "Properties"

	<Browsable(False)>
	Public ReadOnly Property IsEmpty() As Boolean
		Get
			Return Width = 0 AndAlso Height = 0
		End Get
	End Property

	Private _Width As Single
	Public Property Width() As Single
		Get
			Return _Width
		End Get
		Set(value As Single)
			_Width = value
		End Set
	End Property

	Private _Height As Single
	Public Property Height() As Single
		Get
			Return _Height
		End Get
		Set(value As Single)
			_Height = value
		End Set
	End Property

#End Region

End Structure


''' <summary>
''' Represents a point in DTP units, whereas 1 unit equals 1/100 Zoll.
''' </summary>
<Serializable>
Public Structure UPoint


#Region "Constructors"

	Public Shared ReadOnly Empty As New UPoint()

	''' <summary>
	''' Converts pixel coordinates per axis, X with DpiX and Y with DpiY.
	''' </summary>
	Sub New(pt As System.Drawing.Point, res As Resolution)
		X = UUnitMethods.PixelToZoll100(pt.X, res.DpiX)
		Y = UUnitMethods.PixelToZoll100(pt.Y, res.DpiY)
	End Sub

	Sub New(pt As System.Drawing.Point)
		X = pt.X
		Y = pt.Y
	End Sub

	Sub New(x As Integer, y As Integer)
		Me.X = x
		Me.Y = y
	End Sub

#End Region


#Region "Implicit & Explicit conversations"

	''' <summary>
	''' Implicit in this direction, so a UPoint can be passed where a USize is expected, with X as
	''' Width and Y as Height.
	''' </summary>
	Public Shared Widening Operator CType(pt As UPoint) As USize
		Return New USize(pt.X, pt.Y)
	End Operator


	Public Shared Widening Operator CType(pt As UPoint) As System.Drawing.Point
		Return New System.Drawing.Point(pt.X, pt.Y)
	End Operator

	Public Shared Widening Operator CType(pt As UPoint) As UPointF
		Return New UPointF(pt.X, pt.Y)
	End Operator

	Public Shared Widening Operator CType(pt As UPoint) As System.Drawing.PointF
		Return New System.Drawing.PointF(pt.X, pt.Y)
	End Operator


	''' <summary>
	''' Rounds each coordinate to even on midpoints, so (1.5, -2.5) becomes (2, -2).
	''' </summary>
	Public Shared Function Round(pt As UPointF) As UPoint
		Return New UPoint(CInt(Math.Round(pt.X)), CInt(Math.Round(pt.Y)))
	End Function

#End Region


#Region "Mathematical Operators"

	Public Shared Operator =(a As UPoint, b As UPoint) As Boolean
		Return (a.X = b.X AndAlso a.Y = b.Y)
	End Operator

	Public Shared Operator <>(a As UPoint, b As UPoint) As Boolean
		Return Not a = b
	End Operator


	Public Shared Operator +(a As UPoint, b As UPoint) As UPoint
		Return New UPoint(a.X + b.X, a.Y + b.Y)
	End Operator

	''' <summary>
	''' Offsets a point by a size: moving (10, 20) by 5 x 5 gives (15, 25).
	''' </summary>
	Public Shared Operator +(a As UPoint, b As USize) As UPoint
		Return New UPoint(a.X + b.Width, a.Y + b.Height)
	End Operator

	Public Shared Operator -(elem As UPoint) As UPoint
		Return elem * -1
	End Operator

	Public Shared Operator -(a As UPoint, b As UPoint) As UPoint
		Return New UPoint(a.X - b.X, a.Y - b.Y)
	End Operator

	Public Shared Operator -(a As UPoint, b As USize) As UPoint
		Return New UPoint(a.X - b.Width, a.Y - b.Height)
	End Operator


	Public Shared Operator *(a As UPoint, b As UPoint) As UPoint
		Return New UPoint(a.X * b.X, a.Y * b.Y)
	End Operator

	Public Shared Operator *(a As UPoint, factor As Integer) As UPoint
		Return New UPoint(a.X * factor, a.Y * factor)
	End Operator

	''' <summary>
	''' Divides in floating point per coordinate, so (3, 4) / (2, 8) gives (1.5, 0.5).
	''' </summary>
	Public Shared Operator /(a As UPoint, b As UPoint) As UPointF
		Return New UPointF(
			a.X / b.X,
			a.Y / b.Y
			)
	End Operator

	Public Shared Operator /(a As UPoint, factor As Integer) As UPointF
		Return New UPointF(a.X / factor, a.Y / factor)
	End Operator

#End Region


#Region "Addtional functions"

	''' <summary>
	''' Converts each coordinate to pixels with the DPI of its own axis.
	''' </summary>
	Public Function AsPixelPoint(res As Resolution) As Drawing.Point
		Dim pixelX = UUnitMethods.Zoll100ToPixel(X, res.DpiX)
		Dim pixelY = UUnitMethods.Zoll100ToPixel(Y, res.DpiY)
		Return New Drawing.Point(pixelX, pixelY)
	End Function

#End Region


#Region "Common Functions"

	''' <summary>
	''' True only for a boxed UPoint with equal X and Y; a USize holding the same numbers is not
	''' equal.
	''' </summary>
	Public Overrides Function Equals(obj As Object) As Boolean
		If TypeOf obj Is UPoint Then
			Dim pt As UPoint = CType(obj, UPoint)

			Return (pt.X = Me.X) AndAlso (pt.Y = Me.Y)
		End If
		Return False
	End Function

	Public Overrides Function ToString() As String
		Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "{{X={0}, Y={1}}} [Zoll/100]", Me.X, Me.Y)
	End Function

#End Region


#Region "Properties"

	''' <summary>
	''' Hidden from property grids; a point is empty only at the origin.
	''' </summary>
	<Browsable(False)>
	Public ReadOnly Property IsEmpty() As Boolean
		Get
			Return X = 0 AndAlso Y = 0
		End Get
	End Property

	Private _X As Integer
	Public Property X() As Integer
		Get
			Return _X
		End Get
		Set(value As Integer)
			_X = value
		End Set
	End Property

	Private _Y As Integer
	Public Property Y() As Integer
		Get
			Return _Y
		End Get
		Set(value As Integer)
			_Y = value
		End Set
	End Property

#End Region

End Structure


''' <summary>
''' Represents a point in DTP units, whereas 1 unit equals 1/100 Zoll.
''' </summary>
<Serializable>
Public Structure UPointF


#Region "Constructors"

	Public Shared ReadOnly Empty As New UPointF()

	''' <summary>
	''' Pixel constructor for fractional coordinates, converting X with DpiX and Y with DpiY.
	''' </summary>
	Sub New(pt As PointF, res As Resolution)
		X = UUnitMethods.PixelToZoll100(pt.X, res.DpiX)
		Y = UUnitMethods.PixelToZoll100(pt.Y, res.DpiY)
	End Sub

	Sub New(pt As PointF)
		X = pt.X
		Y = pt.Y
	End Sub

	Sub New(x As Single, y As Single)
		Me.X = x
		Me.Y = y
	End Sub

#End Region


#Region "Implicit & Explicit conversations"

	Public Shared Widening Operator CType(pt As UPointF) As USizeF
		Return New USizeF(pt.X, pt.Y)
	End Operator

	Public Shared Widening Operator CType(pt As UPointF) As System.Drawing.PointF
		Return New System.Drawing.PointF(pt.X, pt.Y)
	End Operator

#End Region


#Region "Mathematical Operators"

	''' <summary>
	''' Compares coordinates exactly, so results reached by different float arithmetic paths may not
	''' be equal.
	''' </summary>
	Public Shared Operator =(a As UPointF, b As UPointF) As Boolean
		Return (a.X = b.X AndAlso a.Y = b.Y)
	End Operator

	Public Shared Operator <>(a As UPointF, b As UPointF) As Boolean
		Return Not a = b
	End Operator


	Public Shared Operator +(a As UPointF, b As UPointF) As UPointF
		Return New UPointF(a.X + b.X, a.Y + b.Y)
	End Operator

	''' <summary>
	''' Offsets the point by a fractional size: (1.5, 2) plus 0.5 x 1 gives (2, 3).
	''' </summary>
	Public Shared Operator +(a As UPointF, b As USizeF) As UPointF
		Return New UPointF(a.X + b.Width, a.Y + b.Height)
	End Operator

	Public Shared Operator -(elem As UPointF) As UPointF
		Return elem * -1
	End Operator

	Public Shared Operator -(a As UPointF, b As UPointF) As UPointF
		Return New UPointF(a.X - b.X, a.Y - b.Y)
	End Operator

	Public Shared Operator -(a As UPointF, b As USizeF) As UPointF
		Return New UPointF(a.X - b.Width, a.Y - b.Height)
	End Operator


	Public Shared Operator *(a As UPointF, b As UPointF) As UPointF
		Return New UPointF(a.X * b.X, a.Y * b.Y)
	End Operator

	Public Shared Operator *(a As UPointF, factor As Single) As UPointF
		Return New UPointF(a.X * factor, a.Y * factor)
	End Operator

	''' <summary>
	''' Per-coordinate division; a zero in b yields infinity or NaN for that coordinate.
	''' </summary>
	Public Shared Operator /(a As UPointF, b As UPointF) As UPointF
		Return New UPointF(a.X / b.X, a.Y / b.Y)
	End Operator

	Public Shared Operator /(a As UPointF, factor As Single) As UPointF
		Return New UPointF(a.X / factor, a.Y / factor)
	End Operator

#End Region


#Region "Addtional functions"

	Public Function AsPixelPoint(res As Resolution) As Drawing.PointF
		Dim pixelX = UUnitMethods.Zoll100ToPixel(X, res.DpiX)
		Dim pixelY = UUnitMethods.Zoll100ToPixel(Y, res.DpiY)
		Return New PointF(pixelX, pixelY)
	End Function

#End Region


#Region "Common Functions"

	Public Overrides Function Equals(obj As Object) As Boolean
		If TypeOf obj Is UPointF Then
			Dim pt As UPointF = CType(obj, UPointF)

			Return (pt.X = Me.X) AndAlso (pt.Y = Me.Y)
		End If
		Return False
	End Function

	Public Overrides Function ToString() As String
		' Formats with the current culture, so the decimal separator follows the user's settings,
		' for example 1,5 under a German culture.
		Return String.Format(System.Globalization.CultureInfo.CurrentCulture, "{{X={0}, Y={1}}} [Zoll/100]", Me.X, Me.Y)
	End Function

#End Region


#Region "Properties"

	''' <summary>
	''' True only when both coordinates are exactly zero; a tiny nonzero value left by arithmetic
	''' makes the point non-empty.
	''' </summary>
	<Browsable(False)>
	Public ReadOnly Property IsEmpty() As Boolean
		Get
			Return X = 0 AndAlso Y = 0
		End Get
	End Property

	Private _X As Single
	Public Property X() As Single
		Get
			Return _X
		End Get
		Set(value As Single)
			_X = value
		End Set
	End Property

	Private _Y As Single
	Public Property Y() As Single
		Get
			Return _Y
		End Get
		Set(value As Single)
			_Y = value
		End Set
	End Property

#End Region

End Structure

End Namespace
