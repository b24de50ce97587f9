Imports System.Drawing.Drawing2D

Namespace Objects
    Partial Public MustInherit Class SelectableFigure
        Inherits SelectableObjUndoable
        Public MustInherit Class CoreFigure
            Inherits SelectableObject.CoreBase

            Private _Rect As RectangleF
            Private _BorderPen As Pen = Pens.Black

            ''' <summary>
            ''' Reservierte Cache-Einträge für die Geometriewerte
            ''' </summary>
            Protected Shared CachedItemRect As Integer = CoreBase.ReserveCacheItem(GetType(CoreFigure))
            Protected Shared CachedItemRotatedOutlineObjRectBounds As Integer = CoreBase.ReserveCacheItem(GetType(CoreFigure))

            ''' <summary>
            ''' Das Rechteck, in dem das Element gezeichnet wird
            ''' </summary>
            ''' <remarks>Die Größe des Rechtecks entspricht der Zeichenfläche, nicht nur dem Rand. Das bedeutet auch das die Linienstärke größer sein kann, 
            ''' als das Rechteck.</remarks>
            Overridable Property Rect() As RectangleF
                Get
                    Return _Rect
                End Get
                Set(ByVal value As RectangleF)
                    ' Equal rectangles return here, so no change notification or event fires for
                    ' them.
                    If value <> Rect Then
                        'Prüfen, ob die Größe im Erlaubten Bereich liegt 
                        If (SelectableObject.CoreBase.IsInvalidSingle(value.Left) OrElse _
                            SelectableObject.CoreBase.IsInvalidSingle(value.Top) OrElse _
                            SelectableObject.CoreBase.IsInvalidSingle(value.Width) OrElse _
                            SelectableObject.CoreBase.IsInvalidSingle(value.Height)) Then
                            ' Any NaN or infinite component is rejected before the start
                            ' notification, so _Rect and the listeners stay untouched.
                            Throw New OverflowException(String.Format(
                                "Die RectangleF-Struktur enthält ungültige Werte: {0} " & _
                                "Aktuelles Rect: {1}", value.ToString, Rect.ToString))
                        End If

                        ' Both flags are taken before _Rect is overwritten. Afterwards Rect
                        ' already returns the new value, and both flags would read False.
                        Dim SizeChanged As Boolean = value.Size <> Rect.Size
                        Dim LocationChanged As Boolean = value.Location <> Rect.Location
                        RaiseStartPropertyChanged()
                        _Rect = value
                        Me.OnFinishPropertyChanged(True)
                        ' Size is reported before location. When both differ, both events fire,
                        ' each once.
                        If SizeChanged Then OnSizeChanged()
                        If LocationChanged Then OnLocationChanged()
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Stift, mit dem die Umrandung des Elements gezeichnet wird
            ''' </summary>
            ''' <remarks>Wenn kein Mindestens nicht leerer Pen definiert wurde, wird der Rand nicht gezeichnet.
            ''' Die Linienstärke des Stiftes muss mindestens 1 sein (Kleiner wird auf 1 gerundet)</remarks>
            Property BorderPen() As Pen
                Get
                    Return _BorderPen
                End Get
                Set(ByVal value As Pen)
                    RaiseStartPropertyChanged()
                    _BorderPen = value
                    Me.OnFinishPropertyChanged(True)
                    RaiseBorderPenChanged()
                End Set
            End Property


            ''' <summary>
            ''' Interface-Methode, die den zu zeichenden Pfad zurückgibt, der mit dem Rand des Elements übereinstimmen muss.
            ''' </summary>
            Public Overrides ReadOnly Property RotatedOutlineObjPath() As Drawing2D.GraphicsPath
                Get
                    If Not IsValidCachedVal(CacheItemWrappedRotatedOutlineRect) Then
                        'RotatedOutlineObjRectBounds wird geleert, wenn RotatedObjPath sich ändert - daher nur hier nötig
                        If BorderPen Is Nothing Then
                            'Wenn der Outline Path dem zeichnen Path entspricht
                            Me(CacheItemRotatedOutlineObjPath) = Me.RotatedObjPath
                        Else
                            'Outline Path muss erst ausgeweitet werden
                            Dim WidenedPath As System.Drawing.Drawing2D.GraphicsPath =
                                DirectCast(Me.RotatedObjPath.Clone, System.Drawing.Drawing2D.GraphicsPath)
                            ' Widen alters the path in place, so it works on a clone and
                            ' RotatedObjPath itself stays unwidened.
                            WidenedPath.Widen(BorderPen)
                            Me(CacheItemRotatedOutlineObjPath) = WidenedPath
                        End If
                    End If
                    Return DirectCast(Me(CacheItemRotatedOutlineObjPath), GraphicsPath)
                End Get
            End Property


            ''' <summary>
            ''' Definiert die Sichtbare Umrandung des Objektes
            ''' </summary>
            ''' <remarks>Wenn es kein Randstift gibt, wird das originale Rechteck zurückgegeben</remarks>
            Public Overridable ReadOnly Property RotatedOutlineObjRectBounds() As RectangleF
                Get
                    If Not IsValidCachedVal(CachedItemRotatedOutlineObjRectBounds) Then
                        'Pfad für den Outlierförmigen Rand des Objekts
                        Dim OutlinePath As New GraphicsPath
                        Dim RotateMatrix As New Matrix
                        RotateMatrix.RotateAt(Me.Angle, Me.RotatePoint)
                        OutlinePath.AddRectangle(Me.Rect)
                        OutlinePath.Transform(RotateMatrix)
                        If Not Me.BorderPen Is Nothing Then OutlinePath.Widen(Me.BorderPen)
                        ' Bounds of the rectangle rotated by Angle about RotatePoint, widened by
                        ' the pen when there is one. An unrotated (0,0,100,50) with a pen of width
                        ' 10 gives roughly (-5,-5,110,60).
                        Me(CachedItemRotatedOutlineObjRectBounds) = OutlinePath.GetBounds
                        OutlinePath.Dispose()
                        RotateMatrix.Dispose()
                    End If
                    Return DirectCast(Me(CachedItemRotatedOutlineObjRectBounds), RectangleF)
                End Get
            End Property

            ''' <summary>
            ''' Drehpunkt
            ''' </summary>
            ''' <remarks>Mögliche setz-Aktualisierung des Autosync-Wertes erfolgt durch drehen des Objektes</remarks>
            Public Overrides Property RotatePoint() As PointF
                Get
                    ' The rotation point is the rectangle centre: (10,20,100,50) gives (60,45).
                    Return New PointF(
                        Me.Rect.Left + Me.Rect.Width / 2, _
                        Me.Rect.Top + Me.Rect.Height / 2)
                End Get
                Set(ByVal value As PointF)
                    ' Moves the rectangle so that its centre lands on value. The size is kept.
                    Me.Rect = New RectangleF(
                        value.X - Me.Rect.Width / 2, _
                        value.Y - Me.Rect.Height / 2, _
                        Me.Rect.Width, Me.Rect.Height)
                End Set
            End Property

            ''' <summary>
            ''' Gibt ein entsprechendes drehbares Rechteck zurück
            ''' </summary>
            Public Function GetRotateableRect() As RotateableRect
                Return New RotateableRect(Me.Rect, Me.Angle)
            End Function

            Public Event BorderPenChanged(sender As Object, e As EventArgs)

            Protected Sub RaiseBorderPenChanged()
                RaiseEvent BorderPenChanged(Me, New EventArgs)
            End Sub

            Protected Overrides Sub CloneValuesInternal(ByVal Other As SelectableObject.CoreBase)
                With DirectCast(Other, CoreFigure)
                    ' A source without a border clears the border here as well, and no
                    ' BorderPenChanged is raised.
                    If .BorderPen Is Nothing Then
                        _BorderPen = Nothing
                    Else
                        'Prüfen, ob die Farbe des SourceObjekts gleich der Farbe des Clones ist
                        Dim ColorChangedInBorderPen As Boolean = Me.BorderPen Is Nothing OrElse Not (Me.BorderPen.Color.ToArgb = .BorderPen.Color.ToArgb AndAlso
                                Me.BorderPen.Width = .BorderPen.Width) OrElse Not (Me.BorderPen.DashStyle = .BorderPen.DashStyle)
                        ' The source pen is cloned, so later changes to one core's pen do not
                        ' reach the other core.
                        _BorderPen = DirectCast(.BorderPen.Clone, Pen)
                        If ColorChangedInBorderPen Then RaiseBorderPenChanged()
                    End If
                    ' Set through the property so that the size and location events run when the
                    ' copied rectangle differs.
                    Rect = .Rect
                End With
                MyBase.CloneValuesInternal(Other)
            End Sub

        End Class
    End Class
End Namespace
