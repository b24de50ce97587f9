' Models a rectangle turned by an angle in degrees, storing only the turned position of its four
' corners and deriving everything else from them. Each Eckpunkt maps between its stored turned
' point and an unturned point by rotating about the owner's RotatePoint, the centre of the
' axis-aligned box around the turned corners. The corner collection keeps the corners in a fixed
' cyclic order and finds which corner is the turned extreme on each side. Changing Angle, Rect,
' Location or a single corner goes through these helpers. Each rotation step relies on the stored
' angle still holding the old value while the corners are recomputed.
Namespace Objects
    Public Class RotateableRect
        Implements ICloneable
        'Das Rechteck ist um diesen Wert rotiert (in Grad)
        Private _angle As Single
        ''' <summary>
        ''' Holds the four corners at indexes 0 to 3, named by the Seite values Top, Right, Bottom
        ''' and Left; the Rect setter places them at top-left, top-right, bottom-right and
        ''' bottom-left, a clockwise order in screen coordinates.
        ''' </summary>
        Private ReadOnly _Eckpunkte As RotateableRectCollection

        ''' <summary>
        ''' Every corner starts with a turned point of (0,0) and the angle at 0, so the other
        ''' constructors can fill them in by setting Rect or by adding offsets.
        ''' </summary>
        Public Sub New()
            'Erstelle die 4 Eckpunkte
            Dim Punkte(3) As Eckpunkt
            For a As Integer = 0 To 3
                Punkte(a) = New Eckpunkt(Me)

            Next
            _Eckpunkte = New RotateableRectCollection(Me, Punkte)
        End Sub

        ''' <summary>
        ''' Rect is placed while the angle is still 0, then setting Angle turns the corners about
        ''' the new rectangle's centre.
        ''' </summary>
        Public Sub New(ByVal Rect As RectangleF, ByVal Angle As Single)
            Me.New()
            Me.Rect = Rect
            Me.Angle = Angle
        End Sub
        ''' <summary>
        ''' Because the fresh corners all sit at (0,0), adding the other rectangle's turned
        ''' coordinates as offsets copies them exactly; the angle field is written directly so no
        ''' rotation is applied on top.
        ''' </summary>
        Public Sub New(ByVal Other As RotateableRect)
            Me.New()
            'Kopiert den Rotationswinkel
            _angle = Other.Angle
            'Bestimmt die 4 Eckpunkte
            For a As Integer = 0 To 3
                'Das neue Item wird bestimmt
                Me.Eckpunkte(a).SetRotatedPointfDifferenzInternal(Other.Eckpunkte(a).RotatedX, Other.Eckpunkte(a).RotatedY)
            Next
        End Sub

        ''' <summary>
        ''' Returns a copy whose corners belong to the new instance, built through the copy
        ''' constructor.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return New RotateableRect(Me)
        End Function

        ''' <summary>
        ''' Gibt die äußersten Punkte des rotierten Rechtecks zurück
        ''' </summary>
        Public Function GetWrappedRotatedRect(ByVal RotatePoint As PointF, ByVal Angle As Single) As RectangleF
            ' Turns every corner from the current angle to the requested one about the given
            ' point, so the box read next is the one the rectangle would have at that angle.
            For Each Eckpunkt As Eckpunkt In Me.Eckpunkte
                Eckpunkt.UpdateWinkel(Angle, RotatePoint)
            Next
            Dim result = WrappedRotatedRect
            ' The restore pass needs the field set to the temporary angle, because UpdateWinkel
            ' un-turns by Owner.Angle; after turning back to oldAngle the field is restored as
            ' well.
            Dim oldAngle As Single = _angle
            _angle = Angle
            For Each Eckpunkt As Eckpunkt In Me.Eckpunkte
                Eckpunkt.UpdateWinkel(oldAngle, RotatePoint)
            Next
            _angle = oldAngle
            Return result
        End Function


        ''' <summary>
        ''' A single corner; it stores only its turned point and computes the unturned Point from
        ''' it, so every read depends on the owner's current Angle and RotatePoint.
        ''' </summary>
        Public Class Eckpunkt
            Private ReadOnly _Owner As RotateableRect
            'Der Rotierte Punkt des Eckpunkts
            Private _RotatedPoint As PointF

            'Konstruktor welcher den Owner festlegt
            Public Sub New(ByVal Owner As RotateableRect)
                ' An owner is required because every conversion reads the owner's angle, centre
                ' and corner list.
                If Owner Is Nothing Then Throw New ArgumentException("Owner darf nicht Nothing sein")
                _Owner = Owner
            End Sub
            'Konstruktor welcher den Owner festlegt, sowie den Punkt
            Public Sub New(ByVal Owner As RotateableRect, ByVal RotatedPoint As PointF)
                Me.New(Owner)
                _RotatedPoint = RotatedPoint
            End Sub

            ReadOnly Property Owner As RotateableRect
                Get
                    Return _Owner
                End Get
            End Property

            'Der Abstand zwischen Eckpunkt und RotatePoint
            Public Property MinRotatePointDistance() As Single
                Get
                    ' Gives the perpendicular distance from the centre to the line through this
                    ' corner and the next: r times the sine of the angle between the two
                    ' directions. Example: this (0,0), next (10,0), centre (5,5) gives r ≈ 7.07, t
                    ' = π/4 and a distance of 5.
                    Dim rp As PointF = Owner.RotatePoint
                    'Der nächste Punkt
                    Dim np As PointF = NextPoint.RotatedPoint
                    'Die distanz zwischen rp und this
                    Dim r As Double = Math.Sqrt(Math.Pow(Me.RotatedX - rp.X, 2) + Math.Pow(Me.RotatedY - rp.Y, 2))
                    'Der Winkel zwischen der Kante zu np und rp
                    Dim t As Double = Math.Atan2(rp.Y - Me.RotatedY, rp.X - Me.RotatedX) - Math.Atan2(np.Y - Me.RotatedY, np.X - Me.RotatedX)
                    Return Math.Abs(Math.Sin(t) * r)
                End Get
                'Passt die Breite des Rechtecks an, damit der gewünschte Abstand herrscht
                Set(ByVal value As Single)
                    ' Moves this corner by the missing distance d along the normal of the edge to
                    ' the next corner (edge direction plus 90°); going through the RotatedPoint
                    ' setter makes the neighbouring corners follow so the shape stays a rectangle.
                    Dim d As Single = value - MinRotatePointDistance
                    'Winkel zum nächsten Punkt
                    Dim t As Double = Math.Atan2(Me.RotatedY - NextPoint.RotatedY, Me.RotatedX - NextPoint.RotatedX) + Math.PI / 2
                    Me.RotatedPoint = New PointF(Me.RotatedPoint.X + Math.Cos(t) * d, Me.RotatedPoint.Y + Math.Sin(t) * d)
                End Set
            End Property
            'Diese werte rotierne nicht mit
            Public Property Point() As PointF
                Get
                    ' Un-turns the stored point about the current centre by minus Angle; at Angle
                    ' 0 this is the stored point itself.
                    Return TransformedPoint(Me.RotatedPoint, Owner.RotatePoint, -Owner.Angle)
                End Get
                Set(ByVal value As PointF)
                    ' The centre is read once before any corner moves, because it is derived from
                    ' the corners and would shift during the updates below.
                    Dim RotatePoint As PointF = Me.Owner.RotatePoint
                    ' Diff is measured in the unturned frame, so the corners move along the
                    ' rectangle's own sides.
                    Dim Diff As PointF = New PointF(value.X - Me.Point.X, value.Y - Me.Point.Y)
                    SetPointDifferenzInternal(Diff.X, Diff.Y, RotatePoint)
                    'Den punkt an der seite halten
                    'Horizontal
                    Dim Seite As RotateableRectCollection.Seite = Owner.Eckpunkte.GetSeite(Me)
                    If Seite = RotateableRectCollection.Seite.Left OrElse Seite = RotateableRectCollection.Seite.Right Then
                        Me.NextPoint.SetPointDifferenzInternal(Diff.X, 0, RotatePoint)
                    Else
                        Me.PreviousPoint.SetPointDifferenzInternal(Diff.X, 0, RotatePoint)
                    End If
                    'Vertikal
                    If Seite = 0 OrElse Seite = RotateableRectCollection.Seite.Bottom Then
                        Me.NextPoint.SetPointDifferenzInternal(0, Diff.Y, RotatePoint)

                    Else
                        Me.PreviousPoint.SetPointDifferenzInternal(0, Diff.Y, RotatePoint)
                    End If

                End Set
            End Property

            ''' <summary>
            ''' Setting X or Y goes through Point, so the neighbouring corners move with it.
            ''' </summary>
            Public Property X() As Single
                Get
                    Return Me.Point.X
                End Get
                Set(ByVal value As Single)
                    Me.Point = New PointF(value, Me.Point.Y)
                End Set
            End Property

            Public Property Y() As Single
                Get
                    Return Me.Point.Y
                End Get
                Set(ByVal value As Single)
                    Me.Point = New PointF(Me.Point.X, value)
                End Set
            End Property

            Public Property RotatedPoint As PointF
                Get
                    Return _RotatedPoint
                End Get
                Set(ByVal value As PointF)
                    ' A new turned position is turned back to the unturned frame and applied
                    ' through Point, so the neighbours are adjusted too rather than only this
                    ' corner changing.
                    Me.Point = TransformedPoint(value, Owner.RotatePoint, -Owner.Angle)
                End Set
            End Property


            ''' <summary>
            ''' Setting RotatedX or RotatedY goes through RotatedPoint, so the neighbours also
            ''' follow.
            ''' </summary>
            Public Property RotatedX() As Single
                Get
                    Return Me.RotatedPoint.X
                End Get
                Set(ByVal value As Single)
                    Me.RotatedPoint = New PointF(value, Me.RotatedPoint.Y)
                End Set
            End Property

            Public Property RotatedY() As Single
                Get
                    Return Me.RotatedPoint.Y
                End Get
                Set(ByVal value As Single)
                    Me.RotatedPoint = New PointF(Me.RotatedPoint.X, value)
                End Set
            End Property

            'Gibt den nächsten Punkt in der Collection zurück
            Public Function NextPoint() As Eckpunkt
                ' Neighbours wrap around the four corners, so Left's next is Top and Top's
                ' previous is Left.
                Return Owner.Eckpunkte.NextPoint(Me)
            End Function
            'Gibt den vorhergehenden Punkt in der Collection zurück
            Public Function PreviousPoint() As Eckpunkt
                Return Owner.Eckpunkte.PreviousPoint(Me)
            End Function

            'Setzt den Punk ohne Rücksicht auf den Rotationswinkel
            Friend Sub SetPointInternal(ByVal X As Single, ByVal y As Single, ByVal RotatePoint As PointF)
                ' Rotates the given unturned coordinate by the owner's Angle about the supplied
                ' pivot and stores it, leaving the neighbours alone.
                Me.setRotatePointInternal(TransformedPoint(New PointF(X, y), RotatePoint, Owner.Angle))
            End Sub
            'Setzt den Punkt relativ zum aktuellen Punkt
            Friend Sub SetPointDifferenzInternal(ByVal X As Single, ByVal y As Single, ByVal RotatePoint As PointF)
                'Zuerst den Punk zurückberechnen
                Dim Prev As PointF = TransformedPoint(RotatedPoint, RotatePoint, -Owner.Angle)
                ' The current point is un-turned about the given pivot, not the owner's live
                ' centre, so callers moving several corners can pass one pivot captured before the
                ' first move.
                Me.SetPointInternal(Prev.X + X, Prev.Y + y, RotatePoint)
            End Sub
            Friend Sub SetRotatedPointfDifferenzInternal(ByVal DiffX As Single, ByVal DiffY As Single)
                ' Shifts the stored turned point directly; a plain translation with no rotation
                ' involved.
                Me.setRotatePointInternal(New PointF(RotatedPoint.X + DiffX, RotatedPoint.Y + DiffY))
            End Sub

            'Passt den Winkel des Eckpunkts an, ohne Rücksicht auf die Drehung
            Friend Sub UpdateWinkel(ByVal NewAngle As Single, ByVal RotatePoint As PointF)
                'Ohne updateWinkel
                Dim NoRotatePoint As PointF = TransformedPoint(RotatedPoint, RotatePoint, -Owner.Angle)
                ' Un-turns by the owner's current Angle and turns by NewAngle, so it must run
                ' before the owner stores NewAngle, or the corner would be un-turned by the wrong
                ' angle.
                Me.setRotatePointInternal(TransformedPoint(NoRotatePoint, RotatePoint, NewAngle))
            End Sub

            ''' <summary>
            ''' The only place that writes _RotatedPoint; NaN or infinite coordinates raise
            ''' ArgumentException and leave the corner unchanged.
            ''' </summary>
            Private Sub setRotatePointInternal(ByVal newPoint As PointF)
                If Single.IsNaN(newPoint.X) Or Single.IsInfinity(newPoint.X) Or Single.IsNaN(newPoint.Y) Or Single.IsInfinity(newPoint.Y) Then Throw New ArgumentException(String.Format("Der neue Wert für den Eckpunkt ist ungültig. Neuer Wert: {0}, Aktueller Wert: {1}, Rect: {2}", newPoint, _RotatedPoint, Me.Owner.Rect.ToString))
                _RotatedPoint = newPoint

            End Sub

            'Setzt eine Linie vom vorhergehenden Punkt zu diesem hin
            Public Sub SetLine(ByVal PosDiff As PointF)
                'Winkel zum vorhergehenden Punkt
                Dim t As Single = Math.Atan2(Me.RotatedY - PreviousPoint.RotatedY, Me.RotatedX - PreviousPoint.RotatedX)

                'Die tatsächliche distanz welche verrechnet werden muss
                Dim d As Single = Math.Cos(t - Math.Atan2(PosDiff.Y, PosDiff.X)) * Math.Sqrt(Math.Pow(PosDiff.X, 2) + Math.Pow(PosDiff.Y, 2))
                ' Projects PosDiff onto the edge direction from the previous corner and moves this
                ' corner that far along the edge, so the edge changes length without turning.
                ' Example: previous (0,0), this (10,0), PosDiff (3,4) gives t = 0, length 5,
                ' cosine 0.6 and d = 3, moving this corner to (13,0).
                Me.RotatedPoint = New PointF(Me.RotatedPoint.X + Math.Cos(t) * d, Me.RotatedPoint.Y + Math.Sin(t) * d)
            End Sub

            Public Overrides Function ToString() As String
                ' Shows the unturned and turned points plus the corner's index as a Seite name.
                Return "Eckpunkt " & Me.Point.ToString & " , Rotated " & Me.RotatedPoint.ToString & " [" & Owner.Eckpunkte.GetSeite(Me).ToString & "]"
            End Function

            'Berechnet auf Grundlage eines RefPoints, einem RotatePoint sowie einem Winkel den Transformierten Punkt
            Protected Friend Shared Function TransformedPoint(ByVal RefPoint As PointF, ByVal RotatePoint As PointF, ByVal Angle As Single) As PointF
                'Der Abstand zwischen Eckpunkt und RotatePoint
                Dim RotateDiff As PointF = New PointF(RefPoint.X - RotatePoint.X, RefPoint.Y - RotatePoint.Y)

                'Der rotationswinkel zwischen RotatePoint und RefPoint in Radiant
                Dim Theta As Double = Math.Atan2(RotateDiff.Y, RotateDiff.X)
                'Der Abstand zwischen RotatePoint und This
                Dim R As Double = Math.Sqrt(Math.Pow(RotateDiff.X, 2) + Math.Pow(RotateDiff.Y, 2))
                'Die neue Situation
                Dim _angle As Single = Angle
                ' 0.017453292519943295 is π/180, turning the degree angle into radians. Example:
                ' RefPoint (10,0) about (0,0) by 90 gives Theta π/2 and R 10, so roughly (0,10).
                Theta += 0.017453292519943295 * _angle
                'Den Wert für point berechnen
                Return New PointF(RotatePoint.X + CType(Math.Cos(Theta) * R, Single), RotatePoint.Y + CType(Math.Sin(Theta) * R, Single))
            End Function

            'Wandelt den Eckpunk in ein Pointf um
            Public Shared Widening Operator CType(ByVal Eckpunkt As Eckpunkt) As PointF
                ' Converts implicitly to the stored turned point, not to the unturned Point.
                Return Eckpunkt.RotatedPoint
            End Operator

        End Class

        ''' <summary>
        ''' Fixed list of the owner's four corners in construction order; index positions double as
        ''' the Seite values 0 to 3.
        ''' </summary>
        Public Class RotateableRectCollection
            Implements IEnumerable
            Private ReadOnly _Owner As RotateableRect
            Private InnerList As New List(Of Eckpunkt)
            ''' <summary>
            ''' Ermöglicht es von einem anderen Objekt aus zu sehen, welches Rechteck die Position beinhaltet
            ''' </summary>
            Public ReadOnly Property Owner() As RotateableRect
                Get
                    Return _Owner
                End Get
            End Property
            'Gibt die 4 Seiten an
            Public Enum Seite
                Top
                Right
                Bottom
                Left
                RotatedTop
                RotatedRight
                RotatedBottom
                RotatedLeft
            End Enum
            'Gibt den Eckpunkt an der jeweiligen Position zurück
            Default Public ReadOnly Property Item(ByVal Seite As Seite) As Eckpunkt
                Get
                    ' Values 0 to 3 return the corner at that index; the Rotated values search for
                    ' the outermost corner in turned coordinates: least Y for RotatedTop, greatest
                    ' X for RotatedRight, greatest Y for RotatedBottom, least X for RotatedLeft.
                    If CInt(Seite) > 3 Then
                        Dim result As Eckpunkt = Me(Seite.Top)
                        ' True when all four corners share one turned X (below, one Y), so the
                        ' shape has collapsed to a line; ties are then broken by the other
                        ' coordinate.
                        Dim AreStaticRotatedX As Boolean = Me.GetItem(0).RotatedX = Me.GetItem(1).RotatedX AndAlso
                            Me.GetItem(0).RotatedX = Me.GetItem(2).RotatedX AndAlso Me.GetItem(0).RotatedX = Me.GetItem(3).RotatedX
                        Dim AreStaticRotatedY As Boolean = Me.GetItem(0).RotatedY = Me.GetItem(1).RotatedY AndAlso
                            Me.GetItem(0).RotatedY = Me.GetItem(2).RotatedY AndAlso Me.GetItem(0).RotatedY = Me.GetItem(3).RotatedY
                        For Each curEckpunkt In InnerList
                            ' Only the corner at index 3 (Left) can take over an equal extreme,
                            ' and only at the exact angles checked below; this changes which
                            ' corner is returned, not the coordinate the bounding box reads from
                            ' it.
                            Dim isLast As Boolean = InnerList.IndexOf(curEckpunkt) = InnerList.Count - 1
                            ' Mod keeps the sign, so 450 becomes 90 while -270 stays -270 and does
                            ' not match the 90 check.
                            Dim Angle As Single = Owner.Angle Mod 360
                            Select Case Seite
                                'Winkel ist zwischen 270 und 359
                                Case Seite.RotatedTop
                                    If curEckpunkt.RotatedPoint.Y < result.RotatedPoint.Y OrElse
                                    (isLast = True AndAlso Angle = 90 AndAlso curEckpunkt.RotatedPoint.Y <= result.RotatedPoint.Y) OrElse
                                   (AreStaticRotatedY AndAlso (curEckpunkt.RotatedPoint.X < result.RotatedPoint.X)) Then result = curEckpunkt
                                    'Winkel ist zwischen 0 und 89
                                Case Seite.RotatedRight
                                    If curEckpunkt.RotatedPoint.X > result.RotatedPoint.X OrElse
                                        (isLast = True AndAlso Angle = 180 AndAlso curEckpunkt.RotatedPoint.X >= result.RotatedPoint.X) OrElse
                                        (AreStaticRotatedX AndAlso (curEckpunkt.RotatedPoint.Y > result.RotatedPoint.Y)) Then result = curEckpunkt
                                    'Winkel ist zwischen 90 und 179
                                Case Seite.RotatedBottom
                                    If curEckpunkt.RotatedPoint.Y > result.RotatedPoint.Y OrElse
                                        (isLast = True AndAlso Angle = 270 AndAlso curEckpunkt.RotatedPoint.Y >= result.RotatedPoint.Y) OrElse
                                        (AreStaticRotatedY AndAlso (curEckpunkt.RotatedPoint.X > result.RotatedPoint.X)) Then result = curEckpunkt
                                    'Winkel ist zwischen 180 und 269
                                Case Seite.RotatedLeft
                                    If curEckpunkt.RotatedPoint.X < result.RotatedPoint.X OrElse
                                        (isLast = True AndAlso Angle = 0 AndAlso curEckpunkt.RotatedPoint.X <= result.RotatedPoint.X) OrElse
                                        (AreStaticRotatedX AndAlso (curEckpunkt.RotatedPoint.Y < result.RotatedPoint.Y)) Then result = curEckpunkt
                            End Select
                        Next
                        Return result
                    Else
                        Return GetItem(Seite)
                    End If
                End Get
            End Property

            Public Sub New(ByVal Owner As RotateableRect, ByVal Eckpunkte As Eckpunkt())
                If Owner Is Nothing Then Throw New ArgumentException("Der Owner darf nicht nothing sein")
                _Owner = Owner

                InnerList.AddRange(Eckpunkte)
            End Sub

            Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
                Return InnerList.GetEnumerator
            End Function

            'Gibt die aktuelle Seite des Punktes zurück
            Public Function GetSeite(ByVal Item As Eckpunkt) As Seite
                ' The index is converted straight to Seite, so it names the corner's fixed
                ' position; a corner not in the list yields -1.
                Return InnerList.IndexOf(Item)
            End Function

            Public Function GetItem(ByVal Index As Integer) As Eckpunkt
                Return InnerList.Item(Index)
            End Function


            Public Function NextPoint(ByRef RefPoint As Eckpunkt) As Eckpunkt
                Dim index As Integer = InnerList.IndexOf(RefPoint)
                If index = -1 Then Throw New ArgumentException("Der Übergebene Punkt ist kein Bestandteil dieser Liste")
                ' The last index wraps to 0, and below index 0 wraps to the last.
                If index = InnerList.Count - 1 Then Return InnerList.Item(0)
                Return InnerList.Item(index + 1)
            End Function

            Public Function PreviousPoint(ByRef RefPoint As Eckpunkt) As Eckpunkt
                Dim index As Integer = InnerList.IndexOf(RefPoint)
                If index = -1 Then Throw New ArgumentException("Der Übergebene Punkt ist kein Bestandteil dieser Liste")
                If index = 0 Then Return InnerList.Item(InnerList.Count - 1)
                Return InnerList.Item(index - 1)
            End Function
        End Class
        'Der Winkel in Degrees
        Public Property Angle() As Single
            Get
                Return _angle
            End Get
            Set(ByVal value As Single)
                ' Turns about the current centre, which is the rectangle's own centre, so repeated
                ' angle changes keep the rectangle in place.
                Rotate(value, RotatePoint)
            End Set
        End Property

        'Der Punkt um den das Rechteck gedreht wird
        Public Property RotatePoint() As PointF
            Get
                'Ermittelt das Rotationszentrum des rotierten Rechtecks
                Dim wrappedRotatedRect As RectangleF = Me.WrappedRotatedRect
                ' The centre of the box around the turned corners; for a rectangle this matches
                ' its own centre at any angle, so it stays fixed when the rectangle turns about
                ' it.
                Return New PointF(wrappedRotatedRect.Left + wrappedRotatedRect.Width / 2, wrappedRotatedRect.Top + wrappedRotatedRect.Height / 2)
            End Get
            Set(ByVal value As PointF)
                'Wenn das Rechteck transparent wäre, dann entsteht ein gewisser Effekt.
                'Das Verhalten welches sich als intuitivste gezeigt hat ist es, das Rechteck so zu verschieben, die Winkel zum Drehpunkt gleich bleiben 
                Me.MoveWrappedRect(value.X - Me.RotatePoint.X, value.Y - Me.RotatePoint.Y)
            End Set
        End Property

        Public Property RotatePointX() As Single
            Get
                Return Me.RotatePoint.X
            End Get
            Set(ByVal value As Single)
                Me.RotatePoint = New PointF(value, RotatePoint.Y)
            End Set
        End Property

        Public Property RotatePointY() As Single
            Get
                Return Me.RotatePoint.Y
            End Get
            Set(ByVal value As Single)
                Me.RotatePoint = New PointF(RotatePoint.X, value)
            End Set
        End Property
        'Der Punkt oben links des Rechtecks
        Public Property Location() As PointF
            Get
                ' The unturned top-left corner, stored at the Top index.
                Return Eckpunkte(RotateableRectCollection.Seite.Top).Point
            End Get
            Set(ByVal value As PointF)
                ' Location is read for both components before MoveRect runs.
                MoveRect(value.X - Location.X, value.Y - Location.Y)
            End Set
        End Property

        'Die 4 Eckpunkte
        ReadOnly Property Eckpunkte() As RotateableRectCollection
            Get
                Return _Eckpunkte
            End Get
        End Property

        'Die Rotierte Situation des Rechtecks
        Public ReadOnly Property WrappedRotatedRect() As RectangleF
            Get
                ' Example: a 10 by 10 square at 45° about (5,5) has its turned corners about 7.07
                ' from the centre, so the box runs from about -2.07 to 12.07 on both axes.
                Return RectangleF.FromLTRB(Me.Eckpunkte(RotateableRectCollection.Seite.RotatedLeft).RotatedX, _
                                           Me.Eckpunkte(RotateableRectCollection.Seite.RotatedTop).RotatedY, _
                                           Me.Eckpunkte(RotateableRectCollection.Seite.RotatedRight).RotatedX, _
                                           Me.Eckpunkte(RotateableRectCollection.Seite.RotatedBottom).RotatedY)
            End Get
        End Property

        'Die ursprüngliche Positon mit unrotierten Eckpunkten (Um den Rotationswinkel bereinigt)
        Public Property Rect() As RectangleF
            Get
                ' Each edge comes from a corner on it in the unturned frame: left from the
                ' bottom-left corner's X, top from the top-left corner's Y, right from the
                ' top-right's X, bottom from the bottom-right's Y.
                Return RectangleF.FromLTRB(Eckpunkte(RotateableRectCollection.Seite.Left).X, Eckpunkte(RotateableRectCollection.Seite.Top).Y, Eckpunkte(RotateableRectCollection.Seite.Right).X, Eckpunkte(RotateableRectCollection.Seite.Bottom).Y)
            End Get
            Set(ByVal value As RectangleF)
                'Der Winkel wird auf 0 gesetzt, weil die Positionen der Eckpunkt sich sonst durch die Struktur verändern
                Dim _Angle As Single = Angle
                ' Setting Angle to 0 turns the corners upright about the old centre, so
                ' SetPointInternal then stores the given coordinates unturned.
                Angle = 0
                'An der ursprünglichen Stelle einlesen
                Dim RotatPoint As PointF = New PointF(value.Left + value.Width / 2, value.Top + value.Height / 2)
                ' Corners are written in index order top-left, top-right, bottom-right,
                ' bottom-left, the layout the Rect getter and the Point setter rely on. Restoring
                ' the angle afterwards turns them about the new centre: for (0,0,10,20) at 90° the
                ' centre is (5,10) and top-left moves to (15,5).
                Me.Eckpunkte(RotateableRectCollection.Seite.Top).SetPointInternal(value.Left, value.Top, RotatPoint)
                Me.Eckpunkte(RotateableRectCollection.Seite.Right).SetPointInternal(value.Right, value.Top, RotatPoint)
                Me.Eckpunkte(RotateableRectCollection.Seite.Bottom).SetPointInternal(value.Right, value.Bottom, RotatPoint)
                Me.Eckpunkte(RotateableRectCollection.Seite.Left).SetPointInternal(value.Left, value.Bottom, RotatPoint)
                'Winkel wieder zurücksetzen
                Angle = _Angle
            End Set
        End Property
        'Bewegt das gesamte Rechteck (inklusive Rotationszentrum) inkl. Recalculation des Rotationszentrums
        Private Sub MoveRect(ByVal DiffX As Single, ByVal DiffY As Single)
            'Die Rotation muss mit bewegt werden
            Dim RotatPoint As PointF = RotatePoint
            ' Every corner is shifted by the same unturned offset around one centre captured
            ' beforehand, so the shape is translated by the offset turned through Angle; at Angle
            ' 0 that is the offset itself.
            For Each Eckpunkt As Eckpunkt In Eckpunkte
                Eckpunkt.SetPointDifferenzInternal(DiffX, DiffY, RotatPoint)
            Next
        End Sub
        'Bewegt das gesamte Rechteck (inklusive Rotationszentrum) inkl. Recalculation des rotierten Rechtecks
        Private Sub MoveWrappedRect(ByVal DiffX As Single, ByVal DiffY As Single)
            'Die Rotation muss mit bewegt werden
            Dim RotatPoint As PointF = RotatePoint
            ' Shifts turned coordinates directly, so the shape moves by exactly the offset
            ' whatever the angle.
            For Each Eckpunkt As Eckpunkt In Eckpunkte
                Eckpunkt.SetRotatedPointfDifferenzInternal(DiffX, DiffY)
            Next
        End Sub

        Public Sub Rotate(ByVal NewAngle As Single, ByVal RotatePoint As PointF)
            ' Turns every corner from the stored angle to NewAngle about the given pivot; the
            ' pivot is a fixed argument, so it does not drift as corners move, and _angle is
            ' written only after the loop because UpdateWinkel reads the old angle.
            For Each eckpunkt As Eckpunkt In Eckpunkte
                eckpunkt.UpdateWinkel(NewAngle, RotatePoint)
            Next
            _angle = NewAngle
        End Sub

    End Class
End Namespace
