' Holds three corner points of a marker layout (top-left, top-right and bottom-left) and derives
' the top and left edges as size values from them. The operators and Translated combine points
' corner by corner, so two groups can be subtracted to get per-corner offsets and added back
' again.
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
Public Structure MarkerGroup
    Public Property TopLeft As UPointF
    Public Property TopRight As UPointF
    Public Property BottomLeft As UPointF

    Public ReadOnly Property HorizontalDistanceBetweenMarkers As USizeF
        Get
            ' The top edge is read as the difference from TopLeft to TopRight, then converted to a
            ' size.
            Return CType(TopRight - TopLeft, USizeF)
        End Get
    End Property

    Public ReadOnly Property VerticalDistanceBetweenMarkers As USizeF
        Get
            ' The left edge is taken from TopLeft down to BottomLeft, so both edges share TopLeft
            ' as their origin.
            Return CType(BottomLeft - TopLeft, USizeF)
        End Get
    End Property

    ''' <summary>
    ''' Each corner is subtracted only from its own counterpart, so the result holds one offset per
    ''' corner rather than a single shared shift.
    ''' </summary>
    Public Shared Operator -(a As MarkerGroup, b As MarkerGroup) As MarkerGroup
        Return New MarkerGroup With {
            .TopLeft = a.TopLeft - b.TopLeft,
            .TopRight = a.TopRight - b.TopRight,
            .BottomLeft = a.BottomLeft - b.BottomLeft
        }
    End Operator

    Public Shared Operator +(a As MarkerGroup, b As MarkerGroup) As MarkerGroup
        Return New MarkerGroup With {
            .TopLeft = a.TopLeft + b.TopLeft,
            .TopRight = a.TopRight + b.TopRight,
            .BottomLeft = a.BottomLeft + b.BottomLeft
        }
    End Operator

    ''' <summary>
    ''' The rectangle's fourth corner is dropped, because the three kept corners already fix both
    ''' edges.
    ''' </summary>
    Public Shared Function FromRectangle(r As URectangleF) As MarkerGroup
        Return New MarkerGroup With {
            .TopLeft = r.TopLeft,
            .TopRight = r.TopRight,
            .BottomLeft = r.BottomLeft
        }
    End Function

    ''' <summary>
    ''' Moves all three corners by the same vector and returns a new group, leaving this one
    ''' unchanged.
    ''' </summary>
    Public Function Translated(translateVector As UPointF) As MarkerGroup
        Return New MarkerGroup With {
            .TopLeft = TopLeft + translateVector,
            .TopRight = TopRight + translateVector,
            .BottomLeft = BottomLeft + translateVector
        }
    End Function

    Public Overrides Function ToString() As String
        Return $"TopLeft: {TopLeft}, TopRight: {TopRight}, BottomLeft: {BottomLeft}"
    End Function
End Structure
End Namespace
