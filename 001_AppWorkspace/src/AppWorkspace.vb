' Hosts pages of selectable objects on a scrollable control. It forwards keyboard, mouse, drag,
' rubber-band and lifecycle notifications to the objects of a page, which is the selected page
' unless one is given. It picks the mouse cursor from the object cursors that report the pointer
' over them. While visual tasks are suspended, cursor updates and redraws are held back and then
' carried out or dropped in ResumeVisualTasks. The nested AppWorkspacePage holds canvas size,
' margin, background image and colour, and its objects. It wires undo/redo, loads and saves itself
' as XML, and passes redraw, cursor and coordinate calls to its workspace only while it is the
' selected page.
Imports System.ComponentModel
Imports UndoRedo

Partial Public Class AppWorkspace
    Inherits ScrollableControl


#Region "Grunddefinitionen"

    ''' <summary>
    ''' Set by UpdateMouseCursor when visual tasks are off, so ResumeVisualTasks can run the cursor
    ''' update later. SetMouseCursor and ResumeVisualTasks clear it.
    ''' </summary>
    Private FlagResumeUpdateMouseCursor As Boolean
    Private FlagItemClicked As Boolean

    ''' <summary>
    ''' Rectangles waiting for ResumeVisualTasks, which redraws them in first-in-first-out order, or
    ''' drops them when a full redraw or no redraw is requested.
    ''' </summary>
    Private ReadOnly suspendRedrawQueue As Queue(Of AppWorkspace.RedrawRect)
    ''' <summary>
    ''' When True at resume time, a single full Redraw replaces all queued rectangles;
    ''' ResumeVisualTasks resets it to False on every call.
    ''' </summary>
    Private resumeRedrawAll As Boolean

    ''' <summary>
    ''' Exposed read-only here and, through each attached page, to that page's objects.
    ''' </summary>
    Private _SharedMemoryBoard As Hashtable

    Protected WithEvents _SelectedObjects As SelectedSelectableObjectCollection

    Public Event SelectedObjectsChanged As SelectedSelectableObjectCollection.SelectedObjectsChangedEventHandler

    ''' <summary>
    ''' Statt direkt die Eventmethode SelectedObjectsChanged aufzurufen wird diese Methode aufgerufen.
    ''' </summary>
    Protected Sub RaiseSelectedObjectsChanged()
        ' Always passes Me as sender and a fresh EventArgs; derived classes use this because
        ' Visual Basic only allows RaiseEvent inside the declaring class.
        RaiseEvent SelectedObjectsChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' The action of the current mouse gesture. OnObjectMouseUp resets it to Nothing, and
    ''' GetCooperatedObjMouseEventArgs puts in a neutral action whenever it is Nothing.
    ''' </summary>
    Protected Property AktAction As SelObjAction

    ''' <summary>
    ''' False between SuspendVisualTasks and ResumeVisualTasks; UpdateMouseCursor only records a
    ''' pending update while it is False.
    ''' </summary>
    Protected HandleVisualTasks As Boolean

#End Region


#Region "Objekt-Eigenschaften"

    Private _objectsCanSelect As Boolean
    ''' <summary>Definiert, ob Objekte ausgewählt werden können oder nicht</summary>
    <DefaultValue(True)>
    <Description("Legt fest, ob die Objekte generell selektierbar sind")>
    <Category("Verhalten")>
    Public Property ObjectsCanSelect As Boolean
        Get
            Return _objectsCanSelect
        End Get
        Set
            ' Assigning the current value returns early, so the selection is not cleared a second
            ' time.
            If value = _objectsCanSelect Then Exit Property
            _objectsCanSelect = value
            ' Disabling selection empties the current selection; enabling it again does not
            ' restore earlier selected objects.
            If Not value Then SelectedObjects.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer's property grid; the collection is read-only from outside, but its
    ''' contents can still be changed.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property SelectedObjects As SelectedSelectableObjectCollection
        Get
            Return _SelectedObjects
        End Get
    End Property

    ''' <summary>Gibt alle Objekte aller Seiten zurück</summary>
    Public Function GetAllObjects() As ISelectableObject()
        ' Da GetAllObjects() auch während den Events von Objekten angefragt wird kann es zu Fehler kommen.
        ' Daher wird es nicht Linq-Enumeriert, sondern extra in eine neue Queue geschrieben,
        ' um sicherzustellen, dass das Objekt auch schon aufgenommen wird, bevor der Inhalt der Collection verändert wird.
        Dim SelectedItems As New Queue(Of ISelectableObject)
        ' Objects come out page by page, each page in its collection's enumeration order, and the
        ' returned array is a snapshot that later collection changes do not touch.
        For Each Page In Pages
            For Each Obj In Page.Objects
                SelectedItems.Enqueue(Obj)
            Next
        Next
        Return SelectedItems.ToArray
    End Function

    ''' <summary>Objekteigenschaft</summary>
    <browsable(false)>
    Public ReadOnly Property SharedMemoryBoard As Hashtable
        Get
            Return _SharedMemoryBoard
        End Get
    End Property

#End Region


#Region "Mouse/Keyboard-Events (Raise Object Events)"

    ''' <summary>Wird aufgerufen, wenn sich eine Eigenschaft eines Objektes bzgl. des Schauplatzes gändert hat.</summary>
    Protected Sub OnObjectCanvasPositionChanged()
        ' Sent to every page, not just the selected one, because a change of canvas position
        ' affects objects on all pages.
        For Each Page In Pages
            RaiseObjectEvent(Sub(obj) obj.Object_CanvasPositionChanged(Me, EventArgs.Empty), Page)
        Next
    End Sub

    ''' <summary>Wird aufgerufen, wenn ein Kontextmenu angefordert wird.</summary>
    Protected Sub OnObjectContexMenu(e As CooperatedContextMenuEventArgs)
        ' Reaches only the selected page's objects; with no selected page nothing happens.
        RaiseObjectEvent(Sub(obj) obj.Object_ContexMenu(Me, e))
    End Sub

    Protected Sub OnObjectDragOver(e As ObjDragEventArgs)
        RaiseObjectEvent(Sub(obj) obj.Object_DragOver(Me, e))
    End Sub

    Protected Sub OnObjectDragDrop(e As ObjDragEventArgs)
        RaiseObjectEvent(Sub(obj) obj.Object_DragDrop(Me, e))
    End Sub

    Protected Sub OnObjectKeyDown(e As KeyEventArgs)
        ' The caller's Handled value is saved and cleared, so objects start from False, and is
        ' restored afterwards. For example, if the caller passed False and an object sets True,
        ' the caller still sees False. Every object is called even after one sets Handled, because
        ' RaiseObjectEvent does not check it.
        Dim handled = e.Handled
        e.Handled = False
        RaiseObjectEvent(Sub(obj) obj.Object_KeyDown(Me, e))

        e.Handled = handled
    End Sub

    ''' <summary>
    ''' Same save, clear and restore of Handled as OnObjectKeyDown, so objects cannot change what
    ''' the caller sees.
    ''' </summary>
    Protected Sub OnObjectKeyUp(e As KeyEventArgs)
        Dim handled = e.Handled
        e.Handled = False
        RaiseObjectEvent(Sub(obj) obj.Object_KeyUp(Me, e))
        e.Handled = handled
    End Sub

    Protected Sub OnObjectMouseDown(e As CooperatedObjMouseEventArgs)
        ' The arguments arrive already combined with an action, so AktAction is neither read nor
        ' changed here.
        RaiseObjectEvent(Sub(obj) obj.Object_MouseDown(Me, e))

    End Sub
    ''' <remarks>Da in diese Mehotde auch ohne Aufruf vom System (wie z.B. .PerformMouseEnter) kann es sein, dass noch kein AktAction-Objekt gesetzt wurde.
    ''' Aus diesem Grunde wird bei Bedarf der Klon eines leeren SelObjAction-Objektes generiert.</remarks>
    Protected Sub OnObjectMouseMove(e As ObjMouseEventArgs)
        ' Wrapping the arguments ensures handlers always receive an action object, even when no
        ' gesture has set AktAction.
        Dim CoopArgs = GetCooperatedObjMouseEventArgs(e)
        RaiseObjectEvent(Sub(obj) obj.Object_MouseMove(Me, CoopArgs))
    End Sub

    ''' <remarks>Da in diese Mehotde auch ohne Aufruf vom System (wie z.B. .PerformMouseEnter) kann es sein, dass noch kein AktAction-Objekt gesetzt wurde.
    ''' Aus diesem Grunde wird bei Bedarf der Klon eines leeren SelObjAction-Objektes generiert.</remarks>
    Protected Sub OnObjectMouseUp(e As ObjMouseEventArgs)
        Dim CoopArgs = GetCooperatedObjMouseEventArgs(e)
        RaiseObjectEvent(Sub(obj) obj.Object_MouseUp(Me, CoopArgs))
        ' Clearing after dispatch ends the gesture; the next move or up without a new action gets
        ' the neutral default.
        AktAction = Nothing
    End Sub

    Protected Sub OnObjectDoubleClick(e As MouseEventArgs)
        ' Built straight from control coordinates with the current ScaleFactor and Translatation;
        ' no action is attached to a double click.
        Dim ObjArgs = New ObjMouseEventArgs(e, ScaleFactor, Translatation)
        RaiseObjectEvent(Sub(obj) obj.Object_DoubleClick(Me, ObjArgs))
    End Sub

    Protected Sub OnObjectMouseWheel(e As ObjMouseEventArgs)
        ' Carries the current gesture action, or the neutral one, like mouse move and up.
        Dim CoopArgs = GetCooperatedObjMouseEventArgs(e)
        RaiseObjectEvent(Sub(obj) obj.Object_MouseWheel(Me, CoopArgs))
    End Sub

    Protected Sub OnObjectRubberBand(RubberBand As RectangleF)
        ' A new RubberBandEventArgs is created for each object, so no object sees another one's
        ' changes to the args. It is disposed when the object has handled it.
        RaiseObjectEvent(Sub(obj)
                             ' Each object gets the band with the selected page's scaled canvas
                             ' rectangle and the current RubberBandModus.
                             Using args As New RubberBandEventArgs(RubberBand, CanvasRectScaled(SelectedPage), RubberBandModus)
                                 obj.Object_RubberBand(Me, args)
                             End Using
                         End Sub)
    End Sub

    Protected Sub OnObjectScaleFactorChanged()
        ' Sent to every page, since a zoom change affects objects on all pages.
        For Each Page In Pages
            RaiseObjectEvent(Sub(obj) obj.Object_ScaleFactorChanged(Me, EventArgs.Empty), Page)
        Next
    End Sub

#End Region

#Region "Cursor-Behavior"

    ''' <summary>Gibt den gescheitesten Cursor aus der Liste zurück.</summary>
    Protected Function GetObjektCursor(e As ObjMouseEventArgs) As SelObjCursor
        ' Stays Nothing when no object reports the pointer over it; SetMouseCursor then falls back
        ' to the default cursor.
        Dim Result As SelObjCursor = Nothing

        For Each Obj In SelPageObjects
            Dim ObjCursor = Obj.GetCursor(e)

            If Not ObjCursor.MouseOverObj Then Continue For
            ' With >=, a later object wins a tie. For priorities 2, 5, 5 in enumeration order, the
            ' third object's cursor is returned.
            If Result Is Nothing OrElse ObjCursor.Priority >= Result.Priority _
               Then Result = ObjCursor
        Next
        Return Result
    End Function

    Protected Function GetObjMouseEventArgs(e As System.Windows.Forms.MouseEventArgs) _
                                           As ObjMouseEventArgs

        ' Converts control coordinates using the current ScaleFactor and Translatation, which both
        ' depend on the selected page.
        Return New ObjMouseEventArgs(e, ScaleFactor, Translatation)
    End Function

    Protected Function GetCooperatedObjMouseEventArgs(e As ObjMouseEventArgs) _
                                                     As CooperatedObjMouseEventArgs

        If AktAction Is Nothing Then
            ' The neutral action uses Action.None, the default cursor and the lowest priority.
            Return New CooperatedObjMouseEventArgs(e, _
                           New SelObjAction(Nothing, Action.None, Cursors.Default, CursorPriority.Lowest, False, True))
        Else
            Return New CooperatedObjMouseEventArgs(e, AktAction)
        End If
    End Function

    ''' <summary>wird aufgerufen um alle Cursorevents eines Objektes zu starten.</summary>
    Private Sub RaiseObjectEvent(objEvent As ObjRaiseMethod, Optional page As AppWorkspacePage = Nothing)
        ' Defaults to the selected page; with no selected page at all the call does nothing.
        If page Is Nothing Then page = SelectedPage
        If page Is Nothing Then Exit Sub


        ' A Stack built from the collection pushes items in enumeration order, so popping visits
        ' the last-added object first. Because this is a copy, handlers may add or remove objects
        ' without disturbing the loop. The local name hides the SelectedObjects property inside
        ' this method.
        Dim SelectedObjects As New Stack(page.Objects)
        While SelectedObjects.Count > 0
            Dim Obj = SelectedObjects.Pop()
            objEvent.Invoke(Obj)
        End While
    End Sub

#End Region

#Region "Visual Task Handling"

    Public Sub SuspendVisualTasks()
        ' HandleVisualTasks is a plain flag, not a counter, so the first ResumeVisualTasks turns
        ' it back on however many suspends came before.
        HandleVisualTasks = False

        Me.SuspendLayout()
    End Sub

    Public Sub ResumeVisualTasks(ByVal PerformVisualTasks As Boolean)
        ' Set before anything else so the cursor update and redraws below run rather than being
        ' deferred again.
        HandleVisualTasks = True

        Me.ResumeLayout(PerformVisualTasks)
        ' The selection collection is resumed with the same flag, so it also draws or skips its
        ' own deferred work.
        SelectedObjects.ResumeVisualTasks(PerformVisualTasks)

        ' StoppedVisualTasks wurde an irgendeiner Stell deaktiviert.
        If FlagResumeUpdateMouseCursor Then UpdateMouseCursor()

        FlagResumeUpdateMouseCursor = False

        ' With PerformVisualTasks the deferred drawing is done; without it the queue is discarded
        ' and nothing is drawn.
        If PerformVisualTasks Then
            If resumeRedrawAll Then
                Redraw()
                ' The full redraw already covers every queued rectangle, so they are dropped.
                suspendRedrawQueue.Clear()
            Else
                While suspendRedrawQueue.Count > 0
                    Redraw(suspendRedrawQueue.Dequeue)
                End While
            End If
        Else
            suspendRedrawQueue.Clear()
        End If

        ' The thumbnail is only checked when visual work is actually performed.
        If PerformVisualTasks Then CheckRaiseInvalidateThumbnailImage()

        resumeRedrawAll = False
    End Sub


#End Region


#Region "Mouse Cursor"

    ''' <summary>Ermitteln, welcher Cursor angezeigt werden soll und diesen Cursor anzeigen.</summary>
    Public Sub UpdateMouseCursor()
        ' While suspended, the request is only recorded and replayed by ResumeVisualTasks.
        If Not HandleVisualTasks Then
            FlagResumeUpdateMouseCursor = True
            Return
        End If

        ' Converts the screen mouse position to client coordinates and builds a synthetic event
        ' with the current buttons and zero clicks and delta, then runs it through the normal
        ' object cursor selection.
        Dim Pos = PointToClient(MousePosition)
        SetMouseCursor(GetObjektCursor(GetObjMouseEventArgs(New MouseEventArgs(MouseButtons, 0, Pos.X, Pos.Y, 0))))
    End Sub

    Private Sub SetMouseCursor(e As ObjMouseEventArgs)
        SetMouseCursor(GetObjektCursor(e))
    End Sub

    Private Sub SetMouseCursor(ObjCursor As SelObjCursor)
        ' Precedence: a non-default ImportantCursor always wins. Otherwise the default cursor is
        ' used when no object cursor exists or a context menu is shown. Otherwise the object's
        ' cursor is used.
        If ImportantCursor <> Cursors.Default Then
            Cursor = ImportantCursor
        ElseIf ObjCursor Is Nothing OrElse ContextMenuShown Then
            Cursor = Cursors.Default
        Else
            Cursor = ObjCursor.MouseCursor
        End If

        FlagResumeUpdateMouseCursor = False
    End Sub

#End Region


#Region "Translation and Console Control"
    ''' <summary>
    ''' Gibt zu jeder Point genau dann True zurück, wenn sie in Sichtbaren Bereich liegt.
    ''' </summary>
    Protected ReadOnly Property MousePointInCanvas(mousePos As Point) As Boolean
        Get
            ' Tests against the selected page's scaled canvas rectangle, in control coordinates.
            Return CanvasRectScaled(SelectedPage).Contains(mousePos)
        End Get
    End Property

    Protected ReadOnly Property Translatation As PointF
        Get
            Dim PageRect As Point = PageViewRect(SelectedPage).Location
            Dim CanvasRect As Point = CanvasRectScaled(SelectedPage).Location
            ' Offset = (page view origin − canvas origin) − ZeroPoint × ScaleFactor. For example,
            ' page view X 100, canvas X 40, ZeroPoint X 10 and scale 2 give 60 − 20 = 40.
            Dim Result = New PointF((PageRect.X - CanvasRect.X) - (ZeroPoint.X * ScaleFactor), _
                                    (PageRect.Y - CanvasRect.Y) - (ZeroPoint.Y * ScaleFactor))
            Return Result
        End Get
    End Property

    Protected ReadOnly Property TralatedMousePosition(pos As Point) As PointF
        Get
            ' Adds the translation, then divides by the scale. With translation 40 and scale 2,
            ' control X 60 maps to (60 + 40) / 2 = 50.
            Dim Result As New PointF((pos.X + Translatation.X) / ScaleFactor,
                                     (pos.Y + Translatation.Y) / ScaleFactor)

            Return Result
        End Get
    End Property

#End Region

#Region "Pages-Collection"
    <DebuggerDisplay("Page Index={GetIndexOfMeString()}; BackColor={BackColor.name}; Size={CanvasSize}; Margin={CanvasMargin}")>
    Partial Public Class AppWorkspacePage
        Implements IDisposable
        Implements IUndoRedoInitializable

        ''' <summary>Gibt an, zu welchem AppWorkspace die Seite gehört</summary>
        <Browsable(False)>
        Public Property AppWorkspace As AppWorkspace
            Get
                Return _AppWorkspace
            End Get
            Friend Set(value As AppWorkspace)
                ' Reassigning the same workspace does nothing; otherwise the page's objects are
                ' told the old and new workspace. The Friend setter keeps re-parenting inside the
                ' assembly.
                If value Is _AppWorkspace Then Exit Property
                Dim OldValue = AppWorkspace
                _AppWorkspace = value
                OnAppWorkspaceChanged(New AppWorkspaceChangedEventArgs(OldValue, AppWorkspace))
            End Set
        End Property
        Private _AppWorkspace As AppWorkspace

        ''' <summary>
        ''' Leaves CanvasSize empty and CanvasMargin at Padding.Empty.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(Size As Size, CanvasMargin As Padding)
            ' During construction AppWorkspace is still Nothing, so these setters do not notify
            ' any workspace.
            CanvasSize = Size
            Me.CanvasMargin = CanvasMargin
        End Sub


        ''' <summary>Gibt den Rand an, in dem keine Objekte gezeichnet werden können.</summary>
        Public Property CanvasMargin As Padding
            Get
                Return _CanvasMargin
            End Get
            Set(value As Padding)
                ' Equal values return early, and the workspace is only notified while the page is
                ' attached.
                If value = CanvasMargin Then Exit Property
                _CanvasMargin = value
                If AppWorkspace IsNot Nothing Then AppWorkspace.HandleCanvasSizeChanged()
            End Set
        End Property
        Private _CanvasMargin As Padding = Padding.Empty

        ''' <summary>Die Größe der Seite. Inklusive dem Rand, in dem keine Objekte gezeichnet werden können.</summary>
        Public Property CanvasSize As Size
            Get
                Return _CanvasSize
            End Get
            Set(value As Size)
                If value = CanvasSize Then Exit Property
                ' Stores through SetCanvasSizeInternal, then lets an attached workspace react to
                ' the new size.
                SetCanvasSizeInternal(value)
                If AppWorkspace IsNot Nothing Then AppWorkspace.HandleCanvasSizeChanged()
            End Set
        End Property
        Private _CanvasSize As Size

        ''' <summary>Interne Funktion für JOIN-Operationen. Setzt die Fläche der Leinwand ohne irgendein Event zu feuren.</summary>
        Protected Friend Sub SetCanvasSizeInternal(NewSize As Size)
            ' Sends no notification at all, so a caller must trigger any layout or redraw itself.
            _CanvasSize = NewSize
        End Sub

        ''' <summary>Das Hintergrundbild</summary>
        Public Property BackgroundImage As Image
            Get
                Return _BackgroundImage
            End Get
            Set(value As Image)
                If value Is BackgroundImage Then Exit Property
                _BackgroundImage = value
                ' The new renderer is passed to SetBackgroundImage, which takes the image back
                ' from it, records the undo change and redraws.
                SetBackgroundImage(New TurboImageRenderer(value))
            End Set
        End Property

        ''' <summary>Die Hintergrundfarbe der Arbeitsfläche, die auch über die Arbeitsfläche gezeichnet wird, falls keine BackImage vorhanden sein sollte.</summary>
        Public Property BackColor As Color
            Get
                Return _BackColor
            End Get
            Set(value As Color)
                If value = BackColor Then Exit Property
                ' Nothing here compares against Color.Empty; Color.Transparent is a distinct named
                ' colour and is accepted.
                If value = Nothing Then
                    Throw New ArgumentException("Die Farbe darf nicht Nothing sein." & _
                                                " Bitte Color.Transparent verwenden, wenn die Seite keine spezifische Farbe annehmen soll")
                End If
                _BackColor = value
                ' The change is recorded for undo before the canvas and thumbnail are redrawn.
                CheckForChanges(URItemBackColor, value)

                RedrawCanvas(True)
            End Set
        End Property
        Private _BackColor As Color = Color.DarkGray
        Private _BackgroundImage As Image = Nothing

        ''' <summary>BackgroundImage in skaliertem Format bei hohen Zoomfaktoren, wobei konstante Renderdauer garantiert wird..</summary>
        Private Property TurboImageRenderer As TurboImageRenderer
            Get
                Return _TurboImageRenderer
            End Get
            Set(value As TurboImageRenderer)
                ' The setter owns the renderers and disposes the one being replaced, which is why
                ' SetBackgroundImage assigns only when the instance differs.
                Dim old = TurboImageRenderer
                _TurboImageRenderer = value
                If old IsNot Nothing Then old.Dispose()
            End Set
        End Property
        ''' <summary>
        ''' The initializer runs while BackgroundImage is still Nothing, so a renderer exists from
        ''' the start.
        ''' </summary>
        Private _TurboImageRenderer As New TurboImageRenderer(BackgroundImage)

        ''' <summary>Alle Objekte. Das sind die, die direkt auf der Arbeitsfläche zu sehen sind, ohne Schatten, etc.</summary>
        Private ReadOnly _Objects As New SelectableObjectCollection(Me)
        Public ReadOnly Property Objects As SelectableObjectCollection
            Get
                Return _Objects
            End Get
        End Property

        ''' <summary>
        ''' Picks JPEG (True) or PNG (False) in SaveToXml and also decides whether the image is
        ''' shrunk before saving.
        ''' </summary>
        Public Property SaveBGCompressed As Boolean = True

        ''' <summary>
        ''' Führt die Funktion RenderImage mit den interen Daten des BackgroundImages aus.
        ''' </summary>
        Friend Sub RenderBackgroundImage(g As System.Drawing.Graphics, DestRect As RectangleF)

            ' Without an image nothing is drawn here.
            If BackgroundImage IsNot Nothing Then TurboImageRenderer.RenderImage(g, DestRect)

        End Sub

        Public Sub SetBackgroundImage(ImageRenderer As TurboImageRenderer)
            ' A Nothing renderer clears the image; otherwise the image always comes from the
            ' renderer, keeping both in step.
            _BackgroundImage = If(ImageRenderer Is Nothing, Nothing, ImageRenderer.Image)
            If ImageRenderer IsNot _TurboImageRenderer Then TurboImageRenderer = ImageRenderer
            URHelper.CheckForChanges(URItemImage, BackgroundImage)
            RedrawCanvas(True)
        End Sub

#Region "UndoRedo-Supports"

        ''' <summary>
        ''' A helper without a manager until InitializeUndoRedo replaces it.
        ''' </summary>
        Protected URHelper As UndoRedoClientHelper = UndoRedoClientHelper.CreateInstance()
        Protected URItemImage As UndoRedo.IUndoItem(Of Image)
        Protected URItemBackColor As UndoRedo.IUndoItem(Of Color)

        Public Sub InitializeUndoRedo(manager As UndoRedoManager) Implements IUndoRedoInitializable.InitializeUndoRedo
            If manager Is Nothing Then Throw New ArgumentNullException(NameOf(manager))
            ' Calling again with the same manager does nothing; a different manager throws.
            If URHelper.UndoRedoManager IsNot Nothing Then
                If URHelper.UndoRedoManager IsNot manager Then Throw New InvalidOperationException("UndoRedo wurde bereits mit einem anderen Manager initialisiert")
                Exit Sub
            End If

            URHelper = UndoRedoClientHelper.CreateInstance(manager)

            ' Each undo item starts from the current value, and its setter goes through the public
            ' property, so undo and redo also redraw the canvas.
            URItemImage = URHelper.CreateURProperty(BackgroundImage, "Hintergrundbild", _
                                          Sub(newVal As Image) _
                                              BackgroundImage = newVal)

            URItemBackColor = URHelper.CreateURProperty(BackColor, "Hintergrundfarbe", _
                                          Sub(newVal As Color) _
                                              BackColor = newVal)

            ' The object collection is initialised with the same manager through its
            ' IUndoRedoInitializable interface.
            Dim ObjManager As IUndoRedoInitializable = Objects
            ObjManager.InitializeUndoRedo(manager)
        End Sub


        Private Function CheckForChanges(Of T)(URitem As UndoRedo.IUndoItem(Of T), value As T, Optional alternateTitle As String = Nothing) As Boolean
            Return URHelper.CheckForChanges(URitem, value, AlternateTitle)
        End Function

#End Region

#Region "Saving/Loading"

        Public Overridable Sub LoadFromXML(pageNode As SerXMLFileFormat, customObjectLoader As Func(Of SerXMLFileFormat, ISelectableObject))
            With pageNode
                ' Change recording is off while loading, so the load creates no undo entries.
                ' Finally always sets Normal again, even when loading throws.
                URHelper.Mode = UndoRedo.URHelperMode.DisableChanges
                Try
                ' Zuerst einmal die nackte Seite laden
                CanvasSize = .GetSize("CanvasSize")
                CanvasMargin = .GetPadding("CanvasMargin")
                BackColor = .GetColor("BackColor")
                ' When the element is absent, the current SaveBGCompressed value is kept.
                If .ContainsElement("SaveBGCompressed") Then SaveBGCompressed = .GetBoolean("SaveBGCompressed")
                BackgroundImage = .GetImage("BackgroundImage")

                ' Existing objects are removed first, so loading replaces the page's content.
                Objects.Clear()
                For Each objNode In pageNode.GetSingleElement("Objects").Elements("Object")
                    ' Die CustomLoader sind dafür da, verallgemeinerte Objekte wie Unterobjekte eines Modules zu laden.
                    Dim Obj = customObjectLoader.Invoke(objNode)
                    ' The loader returns Nothing for nodes it does not handle, and those nodes are
                    ' skipped.
                    If Obj Is Nothing Then Continue For

                    Objects.Add(Obj)
                Next

                Finally
                    URHelper.Mode = UndoRedo.URHelperMode.Normal
                End Try
            End With
        End Sub

        Public Overridable Sub SaveToXml(pageNode As SerXMLFileFormat)
            With pageNode
                ' Zuerst einmal die nackte Seite speichern
                .SetSize("CanvasSize", CanvasSize)
                .SetPadding("CanvasMargin", CanvasMargin)
                .SetColor("BackColor", BackColor)
                .SetBoolean("SaveBGCompressed", SaveBGCompressed)

                ' Compressed pages store JPEG, others PNG; the extension is chosen the same way.
                Dim Quality = If(SaveBGCompressed, System.Drawing.Imaging.ImageFormat.Jpeg, System.Drawing.Imaging.ImageFormat.Png)
                Dim Extension = If(SaveBGCompressed, "jpg", "png")

                Dim CompressedImage = GetCompressedImage()
                .SetImage("BackgroundImage", CompressedImage, Quality, Extension)
                ' Only a bitmap newly made by GetCompressedImage is disposed, never the live
                ' background image.
                If CompressedImage IsNot Nothing AndAlso CompressedImage IsNot BackgroundImage Then CompressedImage.Dispose()

                Dim ObjectsNode = pageNode.GetOrAddSingleElement("Objects")

                ' i counts only saved objects, so element indices stay contiguous. Objects that
                ' are not ILoadSaveableItem are skipped.
                Dim i = 0 ' Der Index, der durch die gespeicherten Objekte aufgezählt wird
                For Each Obj In Objects.Where(Function(v) TypeOf v Is ILoadSaveableItem)
                    CType(Obj, ILoadSaveableItem).SaveToXml(ObjectsNode.GetOrAddElementAt("Object", i))
                    i += 1
                Next
            End With


        End Sub

        ''' <summary>Gibt das verkleinerte Hintergrundbild zurück.
        ''' Falls das Bild bereits passt, vergrößert werden müsste oder eine Seite null wäre, wird das Originalbild zurückgegeben.</summary>
        Private Function GetCompressedImage() As Image
            ' Without a background image there is nothing to save.
            If BackgroundImage Is Nothing Then Return Nothing

            Const compressFactor As Single = 3

            ' Einen Faktor für die Größenskalierung berechnen
            Dim Faktor = System.Math.Min(CanvasSize.Width * compressFactor / BackgroundImage.Width, _
                                         CanvasSize.Height * compressFactor / BackgroundImage.Height)
            Dim NewSize As Size = New Size(CInt(Fix(BackgroundImage.Width * Faktor)), CInt(Fix(BackgroundImage.Height * Faktor)))

            Dim Result As Image = Nothing
            ' Falls das Bild bereits die passende Größe und das passende Format hat, wird es unverändert verwendet.
            If (BackgroundImage.Size = NewSize AndAlso BackgroundImage.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb) OrElse (NewSize.Width = 0 Or NewSize.Height = 0) _
            OrElse Faktor > 1 Then
                Result = BackgroundImage
            Else
                ' Always a 24-bit RGB bitmap at 300 DPI; the white fill makes transparent areas
                ' white before drawing.
                Result = New Bitmap(NewSize.Width, NewSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

                ' Verkleinertes Hintergrundbild erstellen, Auflösung einstellen
                CType(Result, Bitmap).SetResolution(300, 300)
                Using g = Graphics.FromImage(Result)
                    g.Clear(Color.White)
                    g.DrawImage(BackgroundImage, 0, 0, NewSize.Width, NewSize.Height)
                End Using
            End If

            Return Result
        End Function

#End Region

#Region "AppWorkspace-delegates"

        Public Property CollisionBehavior As AppWorkspace.CollisionBehaviors
            Get
                ' A detached page reports LeaveCanvas, and its setter is ignored.
                If AppWorkspace Is Nothing Then Return AppWorkspace.CollisionBehaviors.LeaveCanvas
                Return AppWorkspace.CollisionBehavior
            End Get
            Set(value As AppWorkspace.CollisionBehaviors)
                If AppWorkspace IsNot Nothing Then AppWorkspace.CollisionBehavior = value
            End Set
        End Property

        Public ReadOnly Property ScaleFactor As Single
            Get
                ' A detached page reports scale 1.
                Return If(AppWorkspace Is Nothing, 1.0!, CSng(AppWorkspace.ScaleFactor))
            End Get
        End Property

        ''' <summary>Das Objekt, das alle selektierten Objekte enthält.</summary>
        Public ReadOnly Property SelectedObjects As SelectedSelectableObjectCollection
            Get
                Return If(AppWorkspace Is Nothing, Nothing, AppWorkspace.SelectedObjects)
            End Get
        End Property

        ''' <summary>Zwischenablage für Anwendung, um z.B. Konfiguration auszulesen.</summary>
        Public ReadOnly Property SharedMemoryBoard As Hashtable
            Get
                Return If(AppWorkspace Is Nothing, Nothing, AppWorkspace.SharedMemoryBoard)
            End Get
        End Property

        ''' <summary>Der Nullpunkt des AppWorkspace</summary>
        Public ReadOnly Property ZeroPoint As Point
            Get
                Return If(AppWorkspace Is Nothing, Point.Empty, AppWorkspace.ZeroPoint)
            End Get
        End Property

        Public Function CanvasClientPointToControlPoint(P As Point) As Point
            ' A detached page returns the point unchanged.
            If AppWorkspace Is Nothing Then Return P
            Return AppWorkspace.CanvasClientPointToControlPoint(Me, P)
        End Function


        Public Sub CheckForAutoExpand(DrawRect As RedrawRect)
            ' IsSelectedPage also guarantees AppWorkspace is not Nothing for the next call.
            If Not IsSelectedPage Then Exit Sub
            AppWorkspace.CheckForAutoExpand(DrawRect)
        End Sub

        ''' <summary>Wählt die Seite als aktive Seite aus und gibt im falle eines Erfolges die Kontrolle über die Tastatureingaben an den AppWorkspace.</summary>
        Public Sub SelectPage(Optional FocusAppWorkspace As Boolean = True)
            ' The workspace's SelectedPage setter does the switch; focus is given even if the page
            ' was already selected.
            If Not IsSelectedPage Then
                If AppWorkspace IsNot Nothing AndAlso AppWorkspace.SelectedPage IsNot Me Then
                    AppWorkspace.SelectedPage = Me
                End If
            End If

            If FocusAppWorkspace AndAlso AppWorkspace IsNot Nothing Then AppWorkspace.Focus()
        End Sub
        Public Function PointToCanvasClient(P As Point) As Point
            If AppWorkspace Is Nothing Then Return P
            Return AppWorkspace.PointToCanvasClient(P)
        End Function

        Public Sub InvalidateThumbnailImage()
            If AppWorkspace Is Nothing Then Exit Sub
            AppWorkspace.InvalidateThumbnailImage(Me)
        End Sub

#End Region

#Region "Delegierung Redraw/ScrollInToView"

        Private ReadOnly Property IsSelectedPage As Boolean
            Get
                ' False for a detached page, so all redraw and cursor delegations below do nothing
                ' then.
                Return AppWorkspace IsNot Nothing AndAlso AppWorkspace.SelectedPage Is Me
            End Get
        End Property

        Public Sub Redraw()
            If IsSelectedPage Then AppWorkspace.Redraw()
        End Sub

        Public Sub Redraw(Rc As RedrawRect)
            If IsSelectedPage Then AppWorkspace.Redraw(Rc)
        End Sub

        Public Sub ScrollIntoView(Rect As RedrawRect, Optional Margin As Single = 0)
            If IsSelectedPage Then AppWorkspace.ScrollIntoView(Rect, Margin)
        End Sub

        Public Sub UpdateMouseCursor()
            If IsSelectedPage Then AppWorkspace.UpdateMouseCursor()
        End Sub

        Public Sub RedrawCanvas(redrawThumbnail As Boolean)

            ' The full redraw runs only for the selected page, while the thumbnail is invalidated
            ' for any attached page.
            If IsSelectedPage Then AppWorkspace.Redraw()
            If redrawThumbnail Then InvalidateThumbnailImage()
        End Sub

        Public Sub Redraw(rc As RedrawRect, redrawThumbnail As Boolean)
            Redraw(rc)
            If redrawThumbnail Then InvalidateThumbnailImage()
        End Sub

#End Region

#Region "PageEvents"

        Public Sub RaiseObjectMessage(sender As Object, e As ObjMessageArgs, Optional SendOnlyToOwnPageObjects As Boolean = True)
            ' Broadcasts by calling every page, this one included, with the default own-page-only
            ' mode, so the broadcast does not repeat. A detached page falls back to its own
            ' objects.
            If Not SendOnlyToOwnPageObjects AndAlso AppWorkspace IsNot Nothing Then
                For Each Page In AppWorkspace.Pages
                    Page.RaiseObjectMessage(sender, e)
                Next
            Else
                RaiseObjectEvent(Sub(obj) obj.Object_Message(sender, e))
            End If
        End Sub

        Protected Sub OnAppWorkspaceChanged(e As AppWorkspaceChangedEventArgs)
            ' Objects learn about the old and new workspace, last-added object first.
            RaiseObjectEvent(Sub(obj) obj.Object_AppWorkspaceChanged(Me, e))
        End Sub

        ''' <summary>wird aufgerufen um alle Cursorevents eines Objektes zu starten.</summary>
        Private Sub RaiseObjectEvent(ByVal ObjEvent As ObjRaiseMethod)
            ' The objects are copied once, and visited from the highest index down, so the
            ' last-added object is always notified first.
            Dim PendingObjects As New Stack(Objects)
            While PendingObjects.Count > 0
                ObjEvent.Invoke(PendingObjects.Pop())
            End While
        End Sub
#End Region


#Region "IDisposable Support"
        Private disposedValue As Boolean ' Pour détecter les appels redondants

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Resources are released only on the first Dispose(True); later calls just set the
            ' flag again.
            If Not Me.disposedValue Then
                If disposing Then
                    If _TurboImageRenderer IsNot Nothing Then _TurboImageRenderer.Dispose()
                    URHelper.Dispose()
                    _Objects.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Dispose(True) has already released everything, so finalisation is suppressed.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class


#End Region

End Class
