Imports System.Drawing.Drawing2D
Imports Action = AppWorkspace.AppWorkspace.Action

Namespace Objects
''' <summary>
''' Eine Figur, die durch eine Pen-Linie gezeichnet wird (z.B. Rechteck, Elipse,...)
''' </summary>
    Partial Public MustInherit Class SelectableFigure
        Inherits SelectableObjUndoable

        Private _FillColor As Brush = Brushes.DeepSkyBlue

        Protected Const URNameLocation As String = "Objekt verschieben"
        Protected Const URNameSize As String = "Objektgröße ändern"

#Region "Konstanten für Rich-CooperatedPropertyChangedEventInfos"
        Protected Const DiffInfoKey_Size As String = "Size"
#End Region


#Region "Undo/Redo"

#Region "Undo/Redo-Items"
        Protected URItemBorderColor As UndoRedo.IUndoItem(Of Pen)
        Protected URItemFillColor As UndoRedo.IUndoItem(Of Brush)
        Protected URItemMinimumSize As UndoRedo.IUndoItem(Of SizeF)
        Protected URItemMaximumSize As UndoRedo.IUndoItem(Of SizeF)
        Protected URItemRect As UndoRedo.IUndoItem(Of RectangleF)
#End Region
#End Region

        Protected Sub New()
            ' Objektabhängige Methoden, wie InitializeComponents können erst nach dem Erstellen des Objektes aufgerufen werden
            MyBase.New(False)
        End Sub

        Protected Overrides Sub InitializeComponents(ByVal Owner As AppWorkspacePage, ByVal CoreData As SelectableObject.CoreBase, ByVal DrawLevel As DrawPriority)

            SnapingAngles.AddRange({0, 45, 90, 135, 180, 225, 270, 315})

            MyBase.InitializeComponents(Owner, CoreData, DrawLevel)
        End Sub

        ''' <summary>
        ''' Gibt die eigentliche Form zurück
        ''' </summary>
        Public Shadows ReadOnly Property CoreData() As CoreFigure
            Get
                Return DirectCast(MyBase.CoreData, CoreFigure)
            End Get
        End Property

        ''' <summary>
        ''' Das Rechteck, in dem das Element gezeichnet wird
        ''' </summary>
        ''' <remarks>Die Größe des Rechtecks entspricht der Zeichenfläche, nicht nur dem Rand. Das bedeutet auch das die Linienstärke größer sein kann, 
        ''' als das Rechteck.</remarks>
        Public Property Rect() As RectangleF
            Get
                Return Me.CoreData.Rect
            End Get
            Set(ByVal value As RectangleF)
                ' The size is clamped to the limits, and the location is kept. With minimum 5,5
                ' and no maximum, a requested (2,300) becomes (5,300).
                Me.CoreData.Rect = New RectangleF(value.Location, MergeSizeToMinMaxSize(value.Size, Me.MinimumSize, Me.MaximumSize))
            End Set
        End Property

        ''' <summary>
        ''' Der obere linke Punkt des Elements (Shortcut für Me.Rect.Location)
        ''' </summary>
        Public Property Location() As PointF
            Get
                Return Me.Rect.Location
            End Get
            Set(ByVal value As PointF)
                Me.Rect = New RectangleF(value, Me.Rect.Size)
            End Set
        End Property

        ''' <summary>
        ''' Die Größe des Rechtecks (Shortcut für Me.Rect.Size)
        ''' </summary>
        Public Property Size() As SizeF
            Get
                Return Me.Rect.Size
            End Get
            Set(ByVal value As SizeF)
                Me.Rect = New RectangleF(Me.Rect.Location, value)
            End Set
        End Property


        ''' <summary>
        ''' Der linke Rand des Elements  (Shortcut für Me.Rect.Left)
        ''' </summary>
        Public Property Left() As Single
            Get
                Return Me.Rect.Left
            End Get
            Set(ByVal value As Single)
                ' Like the other shortcut setters, this goes through Rect, so clamping and undo
                ' recording apply.
                Me.Rect = New RectangleF(value, Me.Rect.Top, Me.Rect.Width, Me.Rect.Height)
            End Set
        End Property

        ''' <summary>
        ''' Der Obere Rand des Elements  (Shortcut für Me.Rect.Top)
        ''' </summary>
        Public Property Top() As Single
            Get
                Return Me.Rect.Top
            End Get
            Set(ByVal value As Single)
                Me.Rect = New RectangleF(Me.Rect.Left, value, Me.Rect.Width, Me.Rect.Height)
            End Set
        End Property

        ''' <summary>
        ''' Die Breite des Elements (Shortcut für Me.Rect.Width)
        ''' </summary>
        Public Property Width() As Single
            Get
                Return Me.Rect.Width
            End Get
            Set(ByVal value As Single)
                Me.Rect = New RectangleF(Me.Rect.Left, Me.Rect.Top, value, Me.Rect.Height)
            End Set
        End Property


        ''' <summary>
        ''' Die Höhe des Elements (Shortcut für Me.Rect.Height)
        ''' </summary>
        Public Property Height() As Single
            Get
                Return Me.Rect.Height
            End Get
            Set(ByVal value As Single)
                Me.Rect = New RectangleF(Me.Rect.Left, Me.Rect.Top, Me.Rect.Width, value)
            End Set
        End Property

        ''' <summary>
        ''' Stift, mit dem die Umrandung des Elements gezeichnet wird
        ''' </summary>
        ''' <remarks>Wenn kein Mindestens nicht leerer Pen definiert wurde, wird der Rand nicht gezeichnet.
        ''' Die Linienstärke des Stiftes muss mindestens 1 sein (Kleiner wird auf 1 gerundet)</remarks>
        Public Property BorderColor() As Pen
            Get
                Return Me.CoreData.BorderPen
            End Get
            Set(ByVal value As Pen)
                Me.CoreData.BorderPen = value
            End Set
        End Property

        ''' <summary>
        ''' Rechteck, in dem das Objekt gezeichnet wird
        ''' </summary>
        Public Overrides ReadOnly Property DrawRect() As RedrawRect
            Get
                'Die Grabbox-Rechtecke sind kleiner als der Sizing ROtateRechteck -> nur das größere muss durch die Paddings berücksichtigt werden
                Dim Paddings As New System.Windows.Forms.Padding(
                                    If(Me.AllowRotation, Math.Max(Me.GrabSize, Me.RotateGrabPaddingTop + Me.RotateGrabRectSize), Me.GrabSize) + 2)
                ' The padding on all sides is the larger of the handle size and the rotate handle
                ' extent, plus 2. With GrabSize 8, RotateGrabPaddingTop 20 and RotateGrabRectSize
                ' 10, the padding is 32.
                Return New RedrawRect(Me.CoreData.RotatedOutlineObjRectBounds, Paddings)
            End Get
        End Property


        ''' <summary>
        ''' Fläche, mit der das Element gefüllt wird
        ''' </summary>
        ''' <remarks>Wird Nothing oder Transparent gesetzt, ist das Element nicht gefüllt</remarks>
        Public Property FillColor() As Brush
            Get
                Return Me._FillColor
            End Get
            Set(ByVal value As Brush)
                ' Nothing is stored as Transparent, so FillColor never returns Nothing and
                ' RenderObject can always fill.
                If value Is Nothing Then value = Brushes.Transparent
                If Me.FillColor.Equals(value) = False Then
                    Me._FillColor = value
                    ' The redraw happens before the undo recording, and only when the brush
                    ' differs.
                    Me.Redraw(True)
                    Me.CheckForChanges(URItemFillColor, value)
                End If
            End Set
        End Property


        Private _maximumSize As SizeF
        ''' <summary>
        ''' Maximalgröße des Objektes (Nur Ganze Zahlen). Wenn mit 0 oder 0 belegt wird kein Grenzwert verwendet.
        ''' </summary>
        Overridable Property MaximumSize() As SizeF
            Get
                Return Me._maximumSize
            End Get
            Set(ByVal value As SizeF)
                If value <> Me.MaximumSize Then
                    ' Negative sizes are rejected before anything changes. 0 in a dimension means
                    ' no maximum there.
                    If value.Width < 0 OrElse value.Height < 0 Then Throw New ArgumentException("Negative Werte sind nicht erlaubt")
                    Me._maximumSize = value
                    OpenUndoContainer(Nothing)
                    Me.CheckForChanges(URItemMaximumSize, value)
                    ' Reassigning Rect re-applies the clamp, so an existing rectangle is fitted to
                    ' the new limit. The open container records the limit change and the resize as
                    ' one step.
                    Me.Rect = Me.Rect
                    CloseUndoContainer()
                End If
            End Set
        End Property

        ''' <summary>
        ''' The default of 5,5 matches the DefaultValue attribute.
        ''' </summary>
        Private _minimumSize As SizeF = New SizeF(5, 5)
        ''' <summary>
        ''' Mindestgröße des Objektes (Nur Ganze Zahlen). Wenn mit 0 oder 0 belegt wird kein Grenzwert verwendet.
        ''' </summary>
        <ComponentModel.DefaultValue(GetType(SizeF), "5,5")>
        Overridable Property MinimumSize() As SizeF
            Get
                Return Me._minimumSize
            End Get
            Set(ByVal value As SizeF)
                If value <> Me.MinimumSize Then
                    ' Negative sizes are rejected before anything changes.
                    If value.Width < 0 OrElse value.Height < 0 Then Throw New ArgumentException("Negative Werte sind nicht erlaubt")
                    Me._minimumSize = value
                    Me.OpenUndoContainer(Nothing)
                    Me.CheckForChanges(URItemMinimumSize, value)
                    ' Reassigning Rect re-applies the clamp, so an existing rectangle grows to the
                    ' new minimum inside the same undo step.
                    Me.Rect = Me.Rect
                    Me.CloseUndoContainer()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Rechteck, das auf den Inhalt skaliert wurde
        ''' </summary>
        Protected ReadOnly Property ScaledRect() As RectangleF
            Get
                ' With ScaleFactor 2, the rectangle (10,10,50,20) becomes (20,20,100,40).
                Dim ScaleFactor As Single = Me.ScaleFactor
                Return New RectangleF(Me.Rect.Left * ScaleFactor,
                                      Me.Rect.Top * ScaleFactor,
                                      Me.Rect.Width * ScaleFactor,
                                      Me.Rect.Height * ScaleFactor)
            End Get
        End Property

        ''' <summary>
        ''' Gibt das Rechteck zurück, das falls im Snapingmodus als 
        ''' Ziel beim einschnappen genutzt wird.
        ''' </summary>
        Public ReadOnly Property SnapingRect As RectangleF
            Get
                Return Me.GetSnapingRec(Me.Rect)
            End Get
        End Property

        ''' <summary>
        ''' Gibt das Snapingrechteck anhand eines Ideal-Rechtecks zurück
        ''' </summary>
        Protected Overridable Function GetSnapingRec(IdeaRect As RectangleF) As RectangleF
            ' By default the snapping target is the rectangle itself. Subclasses may adjust it.
            Return IdeaRect
        End Function

#Region "Objektdarstellung / KeyDown"
        ''' <summary>
        ''' Berechnet den Coredata-Wert neu, wenn mit Shift + Pfeiltaste die Größe verändert wird
        ''' </summary>
        Protected Overrides Function Object_KeyDownInternal(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal Faktor As Single) As ActionCore
            'Verwenden der Pfeilfunktion, um das Objekt per Tastatur nachzujustieren
            If e.KeyCode >= 37 AndAlso e.KeyCode <= 40 Then 'Pfeiltaste
                ' Only Shift with an arrow key (key codes 37 to 40) resizes. Plain arrows and
                ' other keys go to the base.
                If e.Shift Then
                    ''Shift + Pfeil drücken
                    Dim TmpCore As CoreFigure = DirectCast(Me.CoreData.Clone, CoreFigure)
                    Dim RotateRect As RotateableRect = TmpCore.GetRotateableRect
                    Dim ResizeAction As Action

                    Select Case e.KeyCode
                        Case System.Windows.Forms.Keys.Up
                            ' When Angle Mod 90 is below 45, Up and Down act on the bottom line,
                            ' and from 45 on they act on the right line. Left and Right use the
                            ' right line, or the top line from 45 on.
                            ResizeAction = CType(If(Me.Angle Mod 90 < 45, Action.ResizeBottomLine, Action.ResizeRightLine), Action)
                            ' Up and Left subtract Faktor from the chosen side's distance to the
                            ' rotation point, and Right and Down add it. The side index is 3 +
                            ' action \ 2, so an action of 5 selects side 5.
                            RotateRect.Eckpunkte(CType(3 + CInt(ResizeAction) \ 2, RotateableRect.RotateableRectCollection.Seite)).MinRotatePointDistance -= Faktor
                        Case System.Windows.Forms.Keys.Right
                            ResizeAction = CType(If(Me.Angle Mod 90 < 45, Action.ResizeRightLine, Action.ResizeTopLine), Action)
                            RotateRect.Eckpunkte(CType(3 + CInt(ResizeAction) \ 2, RotateableRect.RotateableRectCollection.Seite)).MinRotatePointDistance += Faktor
                        Case System.Windows.Forms.Keys.Down
                            ResizeAction = CType(If(Me.Angle Mod 90 < 45, Action.ResizeBottomLine, Action.ResizeRightLine), Action)
                            RotateRect.Eckpunkte(CType(3 + CInt(ResizeAction) \ 2, RotateableRect.RotateableRectCollection.Seite)).MinRotatePointDistance += Faktor
                        Case System.Windows.Forms.Keys.Left
                            ResizeAction = CType(If(Me.Angle Mod 90 < 45, Action.ResizeRightLine, Action.ResizeTopLine), Action)
                            RotateRect.Eckpunkte(CType(3 + CInt(ResizeAction) \ 2, RotateableRect.RotateableRectCollection.Seite)).MinRotatePointDistance -= Faktor
                    End Select
                    TmpCore.Rect = RotateRect.Rect

                    Return New ActionCore(ResizeAction, TmpCore)
                End If
            End If
            Return MyBase.Object_KeyDownInternal(sender, e, Faktor)
        End Function

        ''' <summary>
        ''' Bei der Resize-Operation wird während des Ziehens der/die Eckpunkte, die durch den Resize-Vorgang nicht berechnet werden konnten
        ''' , berechnet und dementsprechend abgeändert.(Im Bezug auf den Zielaspekt des Verhalten bei Objektkollision = Demarkation)
        ''' Ist das Elternobjekt (Owner) gleich Nothing oder ist der Wert vom CollisionBehavior <> Demarcation wird der Standard-Code verwendet
        ''' </summary>
        Protected Overrides Sub Object_MouseMove(ByVal sender As Object, ByVal e As CooperatedObjMouseEventArgs)
            If Me.Selected AndAlso
               e.Button = Windows.Forms.MouseButtons.Left AndAlso
               e.ObjAction IsNot Nothing Then
                If CInt(e.ObjAction.RotatedAction) <> 0 Then
                    Dim OldCore As SelectableObject.CoreBase = Me.TmpCoreData
                    ' During a left drag of a selected object, only resize actions are corrected
                    ' for size limits and the page before the base handles the move.
                    If CInt(e.ObjAction.RotatedAction) >= 1 AndAlso CInt(e.ObjAction.RotatedAction) <= 8 Then
                        'ROtatedAction ist eine ResizeFunktion
                        Me.TmpCoreData = Me.GetCorrectedOutOfArreaGeometry(OldCore, e.ObjAction.RotatedAction, False)
                    End If
                End If
            End If
            MyBase.Object_MouseMove(sender, e)
        End Sub

#End Region

#Region "XML-Sicherung des Zusatzstrings für die (De-)Serilisation"
        ''' <summary>
        ''' Lädt die Werte des Objektes aus der XML-Quelle
        ''' </summary>
        ''' <param name="Source">XML-Quelle</param>
        Public Overrides Sub LoadFromXMLInternal(ByVal Source As SerXMLFileFormat)

            ' The rotation point and the size are read first because the location is derived from
            ' them only after the base has loaded.
            Dim p As PointF = Source.GetPointF(DiffInfoKey_RotatePoint)
            Dim sz As SizeF = Source.GetSizeF(DiffInfoKey_Size)
            With Source
                ' The size is set before the limits are loaded, so it is clamped by the current
                ' limits. The two setters below re-clamp it.
                Me.Rect = New RectangleF(Me.Rect.Location, sz)
                Me.MinimumSize = .GetSizeF(NameOf(MinimumSize))
                Me.MaximumSize = .GetSizeF(NameOf(MaximumSize))
                ' A missing border entry means no border.
                Me.BorderColor = If(Source(NameOf(BorderColor)), .GetPen(NameOf(BorderColor)), Nothing)
                ' A missing fill entry leaves the current fill unchanged.
                If Source(NameOf(FillColor)) Then Me.FillColor = New SolidBrush(.GetColor(NameOf(FillColor)))
            End With
            MyBase.LoadFromXMLInternal(Source)
            ' The location is the saved rotation point minus half the size. A point of (100,50)
            ' with a size of (40,20) gives (80,40).
            Me.Location = New PointF(p.X - sz.Width / 2, p.Y - sz.Height / 2)
        End Sub

        ''' <summary>
        ''' Schreibt die Werte des Objektes zur Sicherung in das XML-Ziel
        ''' </summary>
        Public Overrides Sub SaveToXmlInternal(ByVal Target As SerXMLFileFormat)
            MyBase.SaveToXmlInternal(Target)
            With Target
                .SetSizeF(DiffInfoKey_Size, Me.Rect.Size)
                .SetSizeF(NameOf(MinimumSize), Me.MinimumSize)
                .SetSizeF(NameOf(MaximumSize), Me.MaximumSize)
                ' No border writes nothing, which loading reads back as no border.
                If Me.BorderColor IsNot Nothing Then .SetPen(NameOf(BorderColor), Me.BorderColor)
                ' Only solid fills are written. On load, any other brush leaves the object with
                ' the fill it already has.
                If TypeOf Me.FillColor Is SolidBrush Then .SetColor(NameOf(FillColor), DirectCast(Me.FillColor, SolidBrush).Color)
            End With
        End Sub
#End Region
#Region "Undo/Redo"
        ''' <summary>
        ''' Initialisiert alle Strukturen die nötig sind um den Undo- und Redo-Support zur Verfügung zu stellen
        ''' </summary>
        Protected Overrides Sub InitializeUndoRedoInternal()
            With Me.URHelper
                Me.URItemBorderColor = .CreateURProperty(Me.BorderColor, "Linienfarbe", Sub(newVal As Pen) Me.BorderColor = newVal, Nothing, False, False, True)
                Me.URItemFillColor = .CreateURProperty(Me.FillColor, "Füllfarbe", Sub(newVal As Brush) Me.FillColor = newVal, Nothing, False, False, True)
                Me.URItemMinimumSize = .CreateURProperty(Me.MinimumSize, "Minimale Objektgröße ändern", Sub(newVal As SizeF) Me.MinimumSize = newVal, Nothing, False, False, True)
                Me.URItemMaximumSize = .CreateURProperty(Me.MaximumSize, "Maximale Objektgröße ändern", Sub(newVal As SizeF) Me.MaximumSize = newVal, Nothing, False, False, True)
                Me.URItemRect = .CreateURProperty(Me.Rect, "Objekt manipulieren", Sub(newVal As RectangleF) Me.Rect = newVal, Nothing, True, False, True)
            End With

            ' The handlers use the undo items, so they are attached only after the items exist.
            AddHandler Me.CoreData.BorderPenChanged, AddressOf CoreData_BorderPenChanged
            AddHandler Me.CoreData.LocationChanged, AddressOf CoreData_LocationChanged
            AddHandler Me.CoreData.SizeChanged, AddressOf CoreData_SizeChanged

            MyBase.InitializeUndoRedoInternal()
        End Sub

        ''' <summary>
        ''' Wird aufgerufen, wenn sich der Pen ändert (Hinzufügen in den  Undo/Redo- und PropertyChangedObjekt)
        ''' </summary>
        Private Sub CoreData_BorderPenChanged()
            Me.CheckForChanges(Me.URItemBorderColor, Me.BorderColor)
        End Sub

        ''' <summary>
        ''' Wird aufgerufen, wenn sich die Location ändert (Hinzufügen in den  Undo/Redo- und PropertyChangedObjekt)
        ''' </summary>
        Private Sub CoreData_LocationChanged()
            Me.CheckForChanges(Me.URItemRect, Me.Rect, URNameLocation)
        End Sub

        ''' <summary>
        ''' Wird aufgerufen, wenn sich die Größe ändert (Hinzufügen in den  Undo/Redo- und PropertyChangedObjekt)
        ''' </summary>
        Private Sub CoreData_SizeChanged()
            ' Size and location changes share URItemRect and differ only in the undo name. When
            ' both change, the size entry comes first.
            Me.CheckForChanges(Me.URItemRect, Me.Rect, URNameSize)
        End Sub

        ''' <summary>
        ''' Nach jedem LeftMouseUp-Event werden die AutoSyncWerte zurückgesetzt
        ''' </summary>
        Protected Overrides Sub CutAutoSyncMouseUp()
            MyBase.CutAutoSyncMouseUp()
            ' The base reset runs first, then the reset of the rectangle's undo item.
            Me.URItemRect.CutAutoSyncValue()
        End Sub

#End Region
#Region "Renderfunktionen"
        ''' <summary>
        ''' Zeichnet die die einen Auswahlkasten um das Rechteck, das den Bereich im Objekt einteilt,
        ''' dass man in den Text klicken kann
        ''' </summary>
        Public Overrides Sub RenderSurroundingGrabStrip(ByVal e As RenderEventArgs)
            If Me.Selected Then
                e.AutoScale = True
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' A pen width of 0 draws one device pixel regardless of scaling.
                Using GrabStripPen As New Pen(Color.FromArgb(77, 115, 153), 0.0F)
                    e.Graphics.DrawRectangle(GrabStripPen, Me.Rect.Left, Me.Rect.Top, Me.Rect.Width, Me.Rect.Height)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Überschreibt die Renderfunktion mit der Möglichkeit zur Drehung mit einem speziellen Anfasser
        ''' </summary>
        Public Overrides Sub RenderGrabBox(ByVal e As RenderEventArgs)

            If Me.AllowRotation Then
                'Den Bedienpol zur Rotation anzeigen 
                Dim GrabBox As RectangleF = Me.GetGrabBoxRec(Me.ScaledRect, GrabPosition.Rotate)

                'Einen Kreis mit der Verlängerung des Box-Mittelpunktes 
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' The stem runs from the handle centre down to RotateGrabPaddingTop + 1 below the
                ' handle.
                Using StemPen As New Pen(Color.FromArgb(70, 70, 70))
                    e.Graphics.DrawLine(
                        StemPen,
                        GrabBox.Left + GrabBox.Width / 2,
                        GrabBox.Top + GrabBox.Height / 2, _
                        GrabBox.Left + GrabBox.Width / 2,
                        GrabBox.Bottom + Me.RotateGrabPaddingTop + 1)
                End Using
                With e.Graphics
                    .FillEllipse(Brushes.LightGreen, GrabBox)
                    e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    Using OutlinePen As New Pen(Color.FromArgb(20, 20, 20), 1)
                        .DrawEllipse(OutlinePen, GrabBox)
                    End Using
                End With
            End If
            ' Positions 1 to 8 are the resize handles. The rotate handle is drawn above, and only
            ' when allowed.
            For Grabpos As Integer = 1 To 8
                Me.DrawGrabBox(e.Graphics, Me.GetGrabBoxRec(Me.ScaledRect, CType(Grabpos, GrabPosition)))
            Next

        End Sub

        ''' <summary>
        ''' Rendert den Körper (abstrakte Form) des Objektes
        ''' </summary>
        ''' <remarks>Außer der seitlichen Verschiebung wird das Objekt schon vor dem Betreten des Objektes dargestellt</remarks>
        Public Overrides Sub RenderObject(ByVal e As RenderEventArgs)
            ' The fill is always drawn, and the border only when a pen is set.
            e.Graphics.FillPath(Me.FillColor, Me.RotatedObjPath)
            If Me.BorderColor IsNot Nothing Then
                e.Graphics.DrawPath(Me.BorderColor, Me.RotatedObjPath)
            End If
        End Sub

#End Region

        Protected Overrides Function GetObjBeforeMe() As SelectableObject
            If Me.Owner Is Nothing Then Return Nothing

            'Der Vorgänger muss ein Figurobjekt sein und über mir liegen oder sich mit mir in einer Linie befinden
            Dim Tmp As ISelectableObject = SelectableObject.GetBestObj(
                Me.Owner.Objects.ToArray, AddressOf TechnicalSuitability_FocusFigObj_MostBottomRight_NearMe, AddressOf Me.IsBetter_MostBottomRightBy_TI_Pos, 2)
            ' When no figure on this page qualifies, the search moves to the previous pages.
            If Tmp IsNot Nothing Then Return DirectCast(Tmp, SelectableObject)

            'Letzes Objekt (RL) der vorherige Seite
            Return Me.EachPage_FindBestObj(AddressOf TechnicalSuitability_SelectObj, AddressOf Me.IsBetter_MostBottomRightBy_TI_Pos,
                                                                     AddressOf LoopDecrement, AddressOf LoopDecrement, 2)
        End Function

        Protected Overrides Function GetObjAfterMe() As SelectableObject
            If Me.Owner Is Nothing Then Return Nothing

            'Der Nachfolger muss ein Figurobjekt sein und unter mir liegen oder sich mit mir in einer Linie befinden
            Dim Tmp As ISelectableObject = SelectableObject.GetBestObj(
                Me.Owner.Objects.ToArray, AddressOf TechnicalSuitability_FocusFigObj_MostTopLeft_NearMe, AddressOf Me.IsBetter_MostTopLeftBy_TI_Pos, 2)
            ' When no figure on this page qualifies, the search moves to the following pages.
            If Tmp IsNot Nothing Then Return DirectCast(Tmp, SelectableObject)

            'Erstes Objekt der nächsten Seite
            Return Me.EachPage_FindBestObj(AddressOf TechnicalSuitability_SelectObj, AddressOf Me.IsBetter_MostTopLeftBy_TI_Pos,
                                                                    AddressOf LoopIncrement, AddressOf LoopIncrement, 2)
        End Function
        ''' <summary>
        ''' Definiert ein Objekt als für einen Vorgänger geeignet
        ''' </summary>
        ''' <param name="ObjToCheck">Objekt, das überprüft werden soll</param>
        ''' <returns>True/False</returns>
        Protected Function TechnicalSuitability_FocusFigObj_MostBottomRight_NearMe(ByVal ObjToCheck As ISelectableObject) As Boolean
            Dim TmpFig As SelectableFigure = TryCast(ObjToCheck, SelectableFigure)
            ' A candidate qualifies by a lower TabIndex or, at equal TabIndex, by the ToleranzRel
            ' comparisons of Top and then Left with a tolerance of 5.
            TechnicalSuitability_FocusFigObj_MostBottomRight_NearMe = TmpFig IsNot Nothing AndAlso
                SelectableObject.TechnicalSuitability_SelectObj(ObjToCheck) AndAlso
                (TmpFig.TabIndex < Me.TabIndex OrElse (TmpFig.TabIndex = Me.TabIndex AndAlso ToleranzRel(TmpFig.Top, Me.Top, 5) = -1) OrElse
                (TmpFig.TabIndex = Me.TabIndex AndAlso ToleranzRel(TmpFig.Top, Me.Top, 5) = 0 AndAlso ToleranzRel(TmpFig.Left, Me.Left, 5) <= 0))
        End Function

        ''' <summary>
        ''' Definiert ein Objekt als für einen Nachfolger geeignet
        ''' </summary>
        ''' <param name="ObjToCheck">Objekt, das überprüft werden soll</param>
        ''' <returns>True/False</returns>
        Protected Function TechnicalSuitability_FocusFigObj_MostTopLeft_NearMe(ByVal ObjToCheck As ISelectableObject) As Boolean
            Dim TmpFig As SelectableFigure = TryCast(ObjToCheck, SelectableFigure)
            ' This mirrors the predecessor rule, with a higher TabIndex and the opposite
            ' ToleranzRel results.
            TechnicalSuitability_FocusFigObj_MostTopLeft_NearMe = TmpFig IsNot Nothing AndAlso
                SelectableObject.TechnicalSuitability_SelectObj(ObjToCheck) AndAlso
                (TmpFig.TabIndex > Me.TabIndex OrElse (TmpFig.TabIndex = Me.TabIndex AndAlso ToleranzRel(TmpFig.Top, Me.Top, 5) = 1) OrElse
                (TmpFig.TabIndex = Me.TabIndex AndAlso ToleranzRel(TmpFig.Top, Me.Top, 5) = 0 AndAlso ToleranzRel(TmpFig.Left, Me.Left, 5) >= 0))
        End Function

        ''' <summary>
        ''' Gibt einen Wert zurück, ob das zu prüfende Objekt für den Nachfolger geeigneter ist
        ''' , als das bisher Beste
        ''' </summary>
        ''' <param name="Level">Ebene</param>
        ''' <param name="ObjToCheck">Zu Prüfendes Objekt</param>
        ''' <param name="ActualBestObj">Bisher das beste Objekt</param>
        ''' <returns>True, wenn ObjToChecke besser geeignet als ActualBestObj ist</returns>
        Protected Function IsBetter_MostTopLeftBy_TI_Pos(ByVal Level As Byte, ByVal ObjToCheck As ISelectableObject, ByVal ActualBestObj As ISelectableObject) As Boolean
            Dim TmpObj As SelectableFigure = TryCast(ObjToCheck, SelectableFigure)
            Dim object_BestObj As SelectableFigure = TryCast(ActualBestObj, SelectableFigure)

            If TmpObj Is Nothing Then Return False
            Dim tmpRes As Boolean
            Select Case Level
                Case 1
                    ' Level 1 prefers the lowest TabIndex. Level 2 breaks ties among equal
                    ' TabIndex by Top and then by Left, with a tolerance of 5.
                    tmpRes = object_BestObj Is Nothing OrElse TmpObj.TabIndex < object_BestObj.TabIndex
                Case 2
                    tmpRes = (object_BestObj IsNot Nothing) AndAlso (
                        (TmpObj.TabIndex = object_BestObj.TabIndex AndAlso ToleranzRel(TmpObj.Top, object_BestObj.Top, 5) = -1) OrElse
                        (TmpObj.TabIndex = object_BestObj.TabIndex AndAlso ToleranzRel(TmpObj.Top, object_BestObj.Top, 5) = 0 AndAlso
                         ToleranzRel(TmpObj.Left, object_BestObj.Left, 5) = -1))
                Case Else
                    tmpRes = False
            End Select
            Return tmpRes
        End Function


        ''' <summary>
        ''' Gibt einen Wert zurück, ob das zu prüfende Objekt für den Vorgänger geeigneter ist
        ''' , als das bisher Beste
        ''' </summary>
        ''' <param name="Level">Ebene</param>
        ''' <param name="ObjToCheck">Zu Prüfendes Objekt</param>
        ''' <param name="ActualBestObj">Bisher das beste Objekt</param>
        ''' <returns>True, wenn ObjToChecke besser geeignet als ActualBestObj ist</returns>
        Protected Function IsBetter_MostBottomRightBy_TI_Pos(ByVal Level As Byte, ByVal ObjToCheck As ISelectableObject, ByVal ActualBestObj As ISelectableObject) As Boolean
            Dim TmpObj As SelectableFigure = TryCast(ObjToCheck, SelectableFigure)
            Dim object_BestObj As SelectableFigure = TryCast(ActualBestObj, SelectableFigure)

            If TmpObj Is Nothing Then Return False
            Dim tmpRes As Boolean
            Select Case Level
                Case 1
                    ' Level 1 prefers the highest TabIndex. Level 2 breaks ties by Top and then by
                    ' Left in the opposite direction.
                    tmpRes = object_BestObj Is Nothing OrElse TmpObj.TabIndex > object_BestObj.TabIndex
                Case 2
                    tmpRes = (object_BestObj IsNot Nothing) AndAlso (
                        (TmpObj.TabIndex = object_BestObj.TabIndex AndAlso ToleranzRel(TmpObj.Top, object_BestObj.Top, 5) = 1) OrElse
                        (TmpObj.TabIndex = object_BestObj.TabIndex AndAlso ToleranzRel(TmpObj.Top, object_BestObj.Top, 5) = 0 AndAlso
                         ToleranzRel(TmpObj.Left, object_BestObj.Left, 5) = 1))
                Case Else
                    tmpRes = False
            End Select
            Return tmpRes
        End Function


        ''' <summary>
        ''' Liefert ein anhand der eigenen Daten austauschbares CoreBase-Objekt
        ''' </summary>
        ''' <param name="RotatedDiff">Veränderung im Bezug auf die X- und Y-Werte vom Rotationspunkt</param>
        ''' <param name="RotatedAction">Aktion, die am Objekt vorgenommen wurde</param>
        ''' <param name="ComanderObjRotatePoint">RotatePoint des Objektes, dass die Manipulation hervorgerufen hat</param>
        ''' <returns>CoreBase-Objekt</returns>
        Protected Overrides Function GetNewCoreBase(ByVal RotatedDiff As System.Drawing.PointF, RotatedAction As Action, ComanderObjRotatePoint As PointF) As SelectableObject.CoreBase

            Dim NewCoreBase As CoreFigure = CType(MyBase.GetNewCoreBase(RotatedDiff, RotatedAction, ComanderObjRotatePoint), CoreFigure)
            ' Only resize actions (1 to 8) change the rectangle. Other actions return the base
            ' core as it is.
            If CInt(RotatedAction) >= 1 AndAlso CInt(RotatedAction) <= 8 Then
                'ROtatedAction ist eine ResizeFunktion
                Dim NewRotatableRect As RotateableRect = NewCoreBase.GetRotateableRect
                Select Case RotatedAction
                    Case Action.ResizeLeftAll, Action.ResizeRightAll, Action.ResizeTopAll, Action.ResizeBottomAll
                        ' Corner actions select the side 3 + (action + 1) \ 2, so actions 3 and 4
                        ' give sides 5 and 5. The corner point moves by the full diff.
                        With NewRotatableRect.Eckpunkte(CType(3 + ((RotatedAction + 1) \ 2), RotateableRect.RotateableRectCollection.Seite))
                            .RotatedPoint = New PointF(.RotatedX + RotatedDiff.X, .RotatedY + RotatedDiff.Y)
                        End With
                    Case Action.ResizeLeftLine, Action.ResizeRightLine, Action.ResizeTopLine, Action.ResizeBottomLine
                        ' Line actions select the side 3 + action \ 2 and pass the diff to SetLine
                        ' instead of moving a point.
                        NewRotatableRect.Eckpunkte(CType(3 + (RotatedAction \ 2), RotateableRect.RotateableRectCollection.Seite)).SetLine(RotatedDiff)
                End Select
                NewCoreBase.Rect = NewRotatableRect.Rect
            End If
            Return NewCoreBase
        End Function

        ''' <summary>
        ''' Gibt die Informationen zurück, welche Änderungen im Bezug auf die Kollisionsvermeidung vorgenommen wurde.
        ''' (z.B. Erhöhung des Rechteckes aufgrund wegfall des einschränkenden Kind-Element) und setzt diese in die
        ''' CooperatedDiffInfo-Property ein
        ''' </summary>
        Protected Overrides Sub SetCooperatedDiffInfo(ByVal NewCore As SelectableObject.CoreBase, ByVal CorrectedCore As SelectableObject.CoreBase)

            With Me.CooperatedDiffInfo
                ' On the first call the stored size difference is initialised to empty so that the
                ' cast below succeeds.
                If .Item(DiffInfoKey_Size) = Nothing Then .Item(DiffInfoKey_Size) = SizeF.Empty
                Dim OldCooperatedDiffInfo_Size As SizeF = CType(.Item(DiffInfoKey_Size), SizeF)

                ' Across calls, each dimension keeps the correction with the largest magnitude,
                ' sign included. A stored width of -3 followed by +5 becomes +5. A later -2 leaves
                ' it at +5.
                If Math.Abs(DirectCast(CorrectedCore, CoreFigure).Rect.Width - DirectCast(NewCore, CoreFigure).Rect.Width) > Math.Abs(OldCooperatedDiffInfo_Size.Width) Then OldCooperatedDiffInfo_Size.Width = DirectCast(CorrectedCore, CoreFigure).Rect.Width - DirectCast(NewCore, CoreFigure).Rect.Width
                'Als Dim-Size wird nur weitergegeben, was auf alle Fälle gesetzt werden kann:
                '-Wenn beiden Richtungen Resized wurde die Richtung gewählt, die am ehesten gültig ist 
                '-Geht es nur in eine Richtung, wird da die Richtung übernommen
                If Math.Abs(DirectCast(CorrectedCore, CoreFigure).Rect.Height - DirectCast(NewCore, CoreFigure).Rect.Height) > Math.Abs(OldCooperatedDiffInfo_Size.Height) Then OldCooperatedDiffInfo_Size.Height = DirectCast(CorrectedCore, CoreFigure).Rect.Height - DirectCast(NewCore, CoreFigure).Rect.Height
                'Richtige Werte übernehmen
                .Item(DiffInfoKey_Size) = OldCooperatedDiffInfo_Size
            End With
            MyBase.SetCooperatedDiffInfo(NewCore, CorrectedCore)
        End Sub

        ''' <summary>
        ''' Gibt die korrigierte Geometrie zurück (Die Positionen der Eckpunkte) wenn das Objekt außerhalb der Arbeitsfläche ist.
        ''' </summary>
        ''' <param name="Idea">Gewünschte Geometrie</param>
        ''' <param name="RotatedAction">Aktion, die durchgeführt wurde</param>
        ''' <param name="ActionRaisedByKey">Gibt an, ob die veränderung durch Tastatur hervorgerufen wurde</param>
        ''' <returns>Gefilterte Geometrie</returns>
        Protected Overrides Function GetCorrectedOutOfArreaGeometry(ByVal Idea As SelectableObject.CoreBase, ByVal RotatedAction As Action, Optional ActionRaisedByKey As Boolean = False) As SelectableObject.CoreBase

            ' Only resize actions (1 to 8) on an object with an owner are corrected here.
            ' Everything else goes to the base.
            If Me.Owner IsNot Nothing AndAlso
                CInt(RotatedAction) >= 1 AndAlso CInt(RotatedAction) <= 8 Then
                'ROtatedAction ist eine ResizeFunktion und es gibt einen Owner in der Hierarchie -> Restliche COrectionen ohne
                'Neuberechnung des rotationspunktes
                Dim NewCoreBase As CoreFigure = DirectCast(Me.GetSnaping(DirectCast(Idea.Clone, SelectableObject.CoreBase), RotatedAction, ActionRaisedByKey), CoreFigure)
                Dim CorrectedRect As RotateableRect = NewCoreBase.GetRotateableRect
                Dim ActualEP As RotateableRect.Eckpunkt

                'Minimalgröße testen
                If CInt(Me.GetDerotatedAction(RotatedAction)) >= 7 OrElse
                    Me.GetDerotatedAction(RotatedAction) = Action.ResizeTopAll Then
                    ActualEP = CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.Left)
                Else
                    ActualEP = CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.Right)
                End If
                If CorrectedRect.Rect.Width < Me.MinimumSize.Width Then
                    ' Subtracting width minus minimum raises the distance when the rectangle is
                    ' too small. A width of 3 with a minimum of 5 adds 2.
                    ActualEP.MinRotatePointDistance -= CorrectedRect.Rect.Width - Me.MinimumSize.Width
                ElseIf Me.MaximumSize.Width > 0 _
                  AndAlso CorrectedRect.Rect.Width > Me.MaximumSize.Width Then
                    ActualEP.MinRotatePointDistance -= CorrectedRect.Rect.Width - Me.MaximumSize.Width
                End If

                ' The height correction moves the Bottom side for derotated actions above 3, and
                ' the Top side otherwise.
                If CInt(Me.GetDerotatedAction(RotatedAction)) > 3 Then
                    ActualEP = CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.Bottom)
                Else
                    ActualEP = CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.Top)
                End If
                If CorrectedRect.Rect.Height < Me.MinimumSize.Height Then
                    ActualEP.MinRotatePointDistance -= CorrectedRect.Rect.Height - Me.MinimumSize.Height
                ElseIf Me.MaximumSize.Height > 0 _
                  AndAlso CorrectedRect.Rect.Height > Me.MaximumSize.Height Then
                    ActualEP.MinRotatePointDistance -= CorrectedRect.Rect.Height - Me.MaximumSize.Height
                End If


                ' Clamping to the page happens only in Demarcation mode. Otherwise only snapping
                ' and the size limits apply.
                If Me.Owner.CollisionBehavior = CollisionBehaviors.Demarcation Then

                    ' The page starts at the negated ZeroPoint. ZeroPoint (20,10) with CanvasSize
                    ' 800x600 gives the page from (-20,-10) to (780,590).
                    Dim PageRec As Rectangle = New Rectangle(New Point(-Me.Owner.ZeroPoint.X, -Me.Owner.ZeroPoint.Y), Me.Owner.CanvasSize)
                    ' Mod keeps the angle within -360 to 360 and keeps its sign.
                    Dim ActualAngle As Single = CType(Idea.Angle Mod 360, Single)

                    'Alle Linien zusammenfassen

                    For Kantendef As RotateableRect.RotateableRectCollection.Seite = RotateableRect.RotateableRectCollection.Seite.RotatedTop To RotateableRect.RotateableRectCollection.Seite.RotatedLeft

                        ' Difference is the offset that brings this rotated point back onto the
                        ' page. With RotatedTop at Y = -30 and a page top of -10, Difference.Y
                        ' becomes 20.
                        Dim Difference As PointF = PointF.Empty
                        Select Case Kantendef
                            Case RotateableRect.RotateableRectCollection.Seite.RotatedTop
                                If CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.RotatedTop).RotatedY < PageRec.Top Then Difference.Y -= CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.RotatedTop).RotatedY - PageRec.Top
                            Case RotateableRect.RotateableRectCollection.Seite.RotatedRight
                                If CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.RotatedRight).RotatedX > PageRec.Right Then Difference.X -= CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.RotatedRight).RotatedX - PageRec.Right
                            Case RotateableRect.RotateableRectCollection.Seite.RotatedBottom
                                If CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.RotatedBottom).RotatedY > PageRec.Bottom Then Difference.Y -= CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.RotatedBottom).RotatedY - PageRec.Bottom
                            Case RotateableRect.RotateableRectCollection.Seite.RotatedLeft
                                If CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.RotatedLeft).RotatedX < PageRec.Left Then Difference.X -= CorrectedRect.Eckpunkte(RotateableRect.RotateableRectCollection.Seite.RotatedLeft).RotatedX - PageRec.Left
                        End Select

                        If Difference <> PointF.Empty Then
                            'Ein verkleinern von ResizeBOttomAll um einen Wert in Y und einen in X benötigt nur beim höheren Wert eine Verkleinerung
                            'die andere Verkleinerung wird größer. Würden beide Abfragen abspringen, würde die Verkleinerung den doppelten Wert annehmen.
                            If (Difference.Y > 0 AndAlso RotatedAction = Action.ResizeLeftAll) OrElse _
                                (Difference.Y < 0 AndAlso RotatedAction = Action.ResizeRightAll) OrElse _
                                 (Difference.X > 0 AndAlso RotatedAction = Action.ResizeBottomAll) OrElse _
                                 (Difference.X < 0 AndAlso RotatedAction = Action.ResizeTopAll) Then

                                'Der Differenzwert muss geteilt werden, da die Mauspositions-Sprünge in Schritten durchzuführen sind, 
                                'die in Y und in X- Richtung funktionieren. Ein ResizeAllLeft hat aber, wenn das Objekt gedreht ist,
                                'einen Drehanteil. Daher ist in diesem Fall z.B. die Diskrepanz in X-Richtung anteilsmäßig mit dem Drehwinkel
                                'so zu verschieben, dass der Winkel keinen einfluss mehr hat. 
                                '(Verkleinerungen in X-Richtung können aber Verkleinerungen in Y-Richtung auslösen)
                                ActualEP = CorrectedRect.Eckpunkte(CInt(3 + ((RotatedAction + 1) \ 2)))
                                ' Dividing by the squared sine scales the correction by the angle
                                ' within the quarter turn. At 30 degrees the sine squared is 0.25,
                                ' so a difference of 4 moves the point by 16. When the sine is 0,
                                ' the division gives an infinite or NaN value, and
                                ' ResetInvalidValues keeps the old coordinate for that component.
                                Dim EPDiff As New PointF(
                                ActualEP.RotatedX + (Difference.X / Math.Pow(Math.Sin(SelectableObject.DEG_to_RAD(ActualAngle Mod 90)), 2)),
                                ActualEP.RotatedY + (Difference.Y / Math.Pow(Math.Sin(SelectableObject.DEG_to_RAD(ActualAngle Mod 90)), 2)))
                                ActualEP.RotatedPoint = ResetInvalidValues(EPDiff, ActualEP.RotatedPoint)

                            ElseIf (Difference.Y <> 0 AndAlso (RotatedAction = Action.ResizeLeftLine OrElse RotatedAction = Action.ResizeRightLine)) OrElse _
                               (Difference.X <> 0 AndAlso (RotatedAction = Action.ResizeTopLine OrElse RotatedAction = Action.ResizeBottomLine)) Then
                                ActualEP = CorrectedRect.Eckpunkte(CInt(3 + (RotatedAction \ 2)))

                                'Der Differenzwert muss geteilt werden, da die Mauspositions-Sprünge in Schritten durchzuführen sind, 
                                'die in Y und in X- Richtung funktionieren. Ein ResizeLeftLine hat aber, wenn das Objekt gedreht ist,
                                'einen Drehanteil. Daher ist in diesem Fall z.B. die Diskrepanz in X-Richtung anteilsmäßig mit dem Drehwinkel
                                'so zu verschieben, dass der Winkel keinen einfluss mehr hat und umgekehrt beim Drehen
                                Dim EPDiff As New PointF(
                                    Difference.X / Math.Pow(Math.Sin(SelectableObject.DEG_to_RAD(ActualAngle Mod 90)), 2),
                                    Difference.Y / Math.Pow(Math.Sin(SelectableObject.DEG_to_RAD(ActualAngle Mod 90)), 2))
                                ' ZeroInvalidValues turns infinite or NaN components into 0, so
                                ' SetLine gets no movement for them.
                                ActualEP.SetLine(ZeroInvalidValues(EPDiff))

                            ElseIf (Difference.Y <> 0 AndAlso (RotatedAction = Action.ResizeTopAll OrElse RotatedAction = Action.ResizeBottomAll)) OrElse _
                               (Difference.X <> 0 AndAlso (RotatedAction = Action.ResizeRightAll OrElse RotatedAction = Action.ResizeLeftAll)) Then

                                'In diesem Fall sind auch Diskrepanzen in der Y-Richtung möglich!
                                ActualEP = CorrectedRect.Eckpunkte(CInt(3 + ((RotatedAction + 1) \ 2)))
                                Dim EPDiff As New PointF(
                                    ActualEP.RotatedX + Difference.X,
                                    ActualEP.RotatedY + Difference.Y)
                                ActualEP.RotatedPoint = ResetInvalidValues(EPDiff, ActualEP.RotatedPoint)

                            ElseIf (Difference.Y <> 0 AndAlso (RotatedAction = Action.ResizeTopLine OrElse RotatedAction = Action.ResizeBottomLine)) OrElse _
                               (Difference.X <> 0 AndAlso (RotatedAction = Action.ResizeRightLine OrElse RotatedAction = Action.ResizeLeftLine)) Then

                                'In diesem Fall sind auch Diskrepanzen in der Y-Richtung möglich!
                                ActualEP = CorrectedRect.Eckpunkte(CInt(3 + (RotatedAction \ 2)))
                                ' Same scaling with the squared cosine. At 60 degrees the cosine
                                ' squared is 0.25, so a difference of 2 becomes 8. Invalid
                                ' components are zeroed before SetLine.
                                Dim EPDiff As New PointF(
                                      Difference.X / Math.Pow(Math.Cos(SelectableObject.DEG_to_RAD(ActualAngle Mod 90)), 2),
                                      Difference.Y / Math.Pow(Math.Cos(SelectableObject.DEG_to_RAD(ActualAngle Mod 90)), 2))
                                ActualEP.SetLine(ZeroInvalidValues(EPDiff))

                            ElseIf (Difference.Y > 0 AndAlso RotatedAction = Action.ResizeRightAll) OrElse _
                                (Difference.Y < 0 AndAlso RotatedAction = Action.ResizeLeftAll) OrElse _
                                 (Difference.X > 0 AndAlso RotatedAction = Action.ResizeTopAll) OrElse _
                                 (Difference.X < 0 AndAlso RotatedAction = Action.ResizeBottomAll) Then

                                ActualEP = CorrectedRect.Eckpunkte(CInt(3 + ((RotatedAction + 1) \ 2)))
                                Dim EPDiff As New PointF(
                                ActualEP.RotatedX + (Difference.X / Math.Pow(Math.Cos(SelectableObject.DEG_to_RAD(ActualAngle Mod 90)), 2)),
                                ActualEP.RotatedY + (Difference.Y / Math.Pow(Math.Cos(SelectableObject.DEG_to_RAD(ActualAngle Mod 90)), 2)))
                                ActualEP.RotatedPoint = ResetInvalidValues(EPDiff, ActualEP.RotatedPoint)
                            End If
                        End If
                    Next

                End If
                ' The corrected rectangle goes into the clone that is returned. The current core
                ' is not changed here.
                NewCoreBase.Rect = CorrectedRect.Rect
                Return NewCoreBase
            Else
                'Keine Filterung möglich
                Return MyBase.GetCorrectedOutOfArreaGeometry(Idea, RotatedAction, ActionRaisedByKey)
            End If

        End Function

        ''' <summary>
        ''' Setzt die Werte eines points auf 0, wenn der Punkt keinen Gültigen Wert enthält
        ''' </summary>
        ''' <param name="p">Zu prüfender Punkt</param>
        ''' <returns>Gefilterte Punkt</returns>
        Private Shared Function ZeroInvalidValues(p As PointF) As PointF
            Return ResetInvalidValues(p, PointF.Empty)
        End Function

        ''' <summary>
        ''' SEtzt alle PointF-Werte, die keine Gültigen Werte enthalten auf die Resetwerte zurück
        ''' </summary>
        ''' <param name="p">Zu prüfender Punkt</param>
        ''' <param name="resetValues">Wählt bei ungültigen Werten den Wert von ResetValues aus</param>
        ''' <returns>Gefilterte Punkt</returns>
        Private Shared Function ResetInvalidValues(p As PointF, resetValues As PointF) As PointF
            If IsInvalidSingle(p.X) Then p.X = resetValues.X
            If IsInvalidSingle(p.Y) Then p.Y = resetValues.Y
            Return p
        End Function

        ''' <summary>
        ''' Testet, ob es ein gültiger Single-Wert ist
        ''' </summary>
        ''' <param name="Val">Zu prüfender Wert</param>
        ''' <returns>True, wenn der Wert ungültig ist</returns>
        Private Shared Function IsInvalidSingle(Val As Single) As Boolean
            ' NaN and positive or negative infinity count as invalid.
            Return Single.IsNaN(Val) OrElse Single.IsInfinity(Val)
        End Function
        ''' <summary>
        ''' Gibt die Action (Geste des Benutzers) zurück, die das Verändern der Eckpunkte betrifft
        ''' </summary>
        Public Overrides Function GetAction(ByVal e As ObjMouseEventArgs) As SelObjAction
            Dim MouseOverObjStatus As Boolean = Me.MouseOverObj(e)

            'Prüfen, ob sich der Mauscursor über einem der Bedienpole befindet
            Dim SelCustomObjAction As Action
            ' -1 marks that no handle was hit. Cursor priority is raised only when a handle was
            ' found.
            Dim SelCObjGrabPos As GrabPosition = CType(-1, GrabPosition)
            Dim SelectableObjectCursor As Cursor = Cursors.Default
            Dim SelectableObjectCursorPrio As CursorPriority = CursorPriority.Low
            Dim MousePos As PointF = e.ScaledLocation(Me)
            Dim ScaledRect As RectangleF = Me.ScaledRect

            If MouseOverObjStatus Then
                If Me.Selected Then
                    ' Handles are tested in a fixed order, and the first one that contains the
                    ' mouse wins. Overlapping handles on small shapes go to the earlier one.
                    If Me.GetGrabBoxRec(ScaledRect, GrabPosition.ObenLinks).Contains(MousePos) Then
                        SelCustomObjAction = Action.ResizeTopAll
                        SelCObjGrabPos = GrabPosition.ObenLinks
                    ElseIf Me.GetGrabBoxRec(ScaledRect, GrabPosition.ObenMitte).Contains(MousePos) Then
                        SelCustomObjAction = Action.ResizeTopLine
                        SelCObjGrabPos = GrabPosition.ObenMitte
                    ElseIf Me.GetGrabBoxRec(ScaledRect, GrabPosition.ObenRechts).Contains(MousePos) Then
                        SelCustomObjAction = Action.ResizeRightAll
                        SelCObjGrabPos = GrabPosition.ObenRechts
                    ElseIf Me.GetGrabBoxRec(ScaledRect, GrabPosition.MitteRechts).Contains(MousePos) Then
                        SelCustomObjAction = Action.ResizeRightLine
                        SelCObjGrabPos = GrabPosition.MitteRechts
                    ElseIf Me.GetGrabBoxRec(ScaledRect, GrabPosition.UntenRechts).Contains(MousePos) Then
                        SelCustomObjAction = Action.ResizeBottomAll
                        SelCObjGrabPos = GrabPosition.UntenRechts
                    ElseIf Me.GetGrabBoxRec(ScaledRect, GrabPosition.UntenMitte).Contains(MousePos) Then
                        SelCustomObjAction = Action.ResizeBottomLine
                        SelCObjGrabPos = GrabPosition.UntenMitte
                    ElseIf Me.GetGrabBoxRec(ScaledRect, GrabPosition.UntenLinks).Contains(MousePos) Then
                        SelCustomObjAction = Action.ResizeLeftAll
                        SelCObjGrabPos = GrabPosition.UntenLinks
                    ElseIf Me.GetGrabBoxRec(ScaledRect, GrabPosition.MitteLinks).Contains(MousePos) Then
                        SelCustomObjAction = Action.ResizeLeftLine
                        SelCObjGrabPos = GrabPosition.MitteLinks
                    ElseIf Me.AllowRotation AndAlso
                      Me.GetGrabBoxRec(ScaledRect, GrabPosition.Rotate).Contains(MousePos) Then
                        SelCustomObjAction = Action.Rotate
                        SelCObjGrabPos = GrabPosition.Rotate
                    Else
                        SelCustomObjAction = Action.MoveAll
                        SelectableObjectCursor = Cursors.SizeAll
                        ' The MoveOnly area raises the move cursor above other objects' cursors.
                        If Me.GetGrabBoxRec(ScaledRect, GrabPosition.MoveOnly).Contains(MousePos) Then SelectableObjectCursorPrio = CursorPriority.High
                    End If
                Else
                    SelCustomObjAction = Action.MoveAll
                    SelectableObjectCursor = Cursors.Default
                End If
            Else
                SelCustomObjAction = Action.None
                SelectableObjectCursor = Cursors.Default
                SelectableObjectCursorPrio = CursorPriority.Lowest
            End If

            If Not SelCObjGrabPos = -1 Then
                SelectableObjectCursorPrio = CursorPriority.High
                If SelCObjGrabPos = GrabPosition.Rotate Then
                    SelectableObjectCursor = Cursors.Hand
                Else
                    'Position der Eckpunkte, falls Rotatiert, im geometrischen Sinne anpassen
                    SelCObjGrabPos = CType(SelCObjGrabPos + Me.Angle360 / 45, GrabPosition)
                    If SelCObjGrabPos > 8 Then SelCObjGrabPos = CType(SelCObjGrabPos - 8, GrabPosition)
                    Select Case SelCObjGrabPos
                        Case GrabPosition.ObenLinks, GrabPosition.UntenRechts
                            SelectableObjectCursor = Cursors.SizeNWSE
                        Case GrabPosition.ObenMitte, GrabPosition.UntenMitte
                            SelectableObjectCursor = Cursors.SizeNS
                        Case GrabPosition.ObenRechts, GrabPosition.UntenLinks
                            SelectableObjectCursor = Cursors.SizeNESW
                        Case GrabPosition.MitteRechts, GrabPosition.MitteLinks
                            SelectableObjectCursor = Cursors.SizeWE
                    End Select
                End If
            End If

            'Gedrehte Action erstellen, um die Richtung der Resize-Actionen anzupassen
            Dim SelCustomObjActionRota As Action
            If CInt(SelCustomObjAction) >= 1 AndAlso CInt(SelCustomObjAction) <= 8 Then
                ' Resize actions are turned by whole quarter turns, 2 steps per 90 degrees,
                ' wrapping above 8. At 135 degrees Truncate gives 1, so the action moves 2 steps.
                SelCustomObjActionRota = CType(SelCustomObjAction + (Math.Truncate(Me.Angle360 / 90) * 2), Action)
                If SelCustomObjActionRota > 8 Then SelCustomObjActionRota = CType(SelCustomObjActionRota - 8, Action)
            Else
                SelCustomObjActionRota = SelCustomObjAction
            End If

            Return New SelObjAction(Me, SelCustomObjActionRota, SelectableObjectCursor, SelectableObjectCursorPrio, MouseOverObjStatus, Me.Selected)
        End Function

        ''' <summary>
        ''' Bestimmt, ob derzeit die Maus über dem Objekt schwebt
        ''' </summary>
        ''' <param name="e">Mouseinformationen</param>
        ''' <returns>True, wenn von Mausposition getroffenes Objekt</returns>
        Protected Overrides Function MouseOverObj(ByVal e As ObjMouseEventBase) As Boolean
            'Prüfen, ob sich der Mauscursor über einem der Bedienpole befindet
            Dim ScaledRect As RectangleF = Me.ScaledRect
            Dim MousePos As PointF = e.ScaledLocation(Me)

            ' The hit area also covers all resize handles and Custom1 to Custom4. The rotate
            ' handle counts only when rotation is allowed.
            Return MyBase.MouseOverObj(e) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.ObenLinks).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.ObenMitte).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.ObenRechts).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.MitteLinks).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.MitteRechts).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.UntenLinks).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.UntenMitte).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.UntenRechts).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.Custom1).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.Custom2).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.Custom3).Contains(MousePos) OrElse
                Me.GetGrabBoxRec(ScaledRect, GrabPosition.Custom4).Contains(MousePos) OrElse
                (Me.GetGrabBoxRec(ScaledRect, GrabPosition.Rotate).Contains(MousePos) AndAlso Me.AllowRotation)
        End Function

        ''' <summary>
        ''' Vereint zwei Größen unter Berücksichtigung der Mindest- und Maximalgröße
        ''' </summary>
        ''' <param name="RefSize">Außer ACht lassende Größe</param>
        ''' <param name="MinSize">Minimalsize</param>
        ''' <param name="MaxSize">Maximalsize</param>
        ''' <returns>Gefilterte Größe</returns>
        Private Function MergeSizeToMinMaxSize(ByVal RefSize As SizeF, ByVal MinSize As SizeF, ByVal MaxSize As SizeF) As SizeF
            'Testen ob die Maximalgröße berücksichtigt werden muss
            Dim tmpSize As SizeF = RefSize
            ' The maximum is applied before the minimum, so when MinSize exceeds MaxSize the
            ' minimum wins. With min 50, max 30 and a requested 40, the result is first 30 and
            ' then 50. A maximum of 0 means no cap in that dimension.
            If MaxSize.Width > 0 Then tmpSize.Width = Math.Min(tmpSize.Width, MaxSize.Width)
            If MaxSize.Height > 0 Then tmpSize.Height = Math.Min(tmpSize.Height, MaxSize.Height)
            'Über die Max-Grenze gehenden Elemente integrieren
            Return New SizeF(Math.Max(tmpSize.Width, MinSize.Width), _
                                      Math.Max(tmpSize.Height, MinSize.Height))
        End Function

    End Class
End Namespace
