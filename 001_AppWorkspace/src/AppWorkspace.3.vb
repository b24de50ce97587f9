' Holds the page and object collections of a scrollable workspace, and every structural change can
' be undone. PageCollection records its page order as one undoable array snapshot. When undo or
' redo replays that snapshot, it rebuilds the list and picks the page to select.
' SelectableObjectCollection keeps a page's objects sorted by draw level, tracks membership in a
' hash-code set and keeps a separate list of impulse-redraw objects. Each public change records a
' new array snapshot, and the undo callback puts that snapshot back without raising further undo
' entries. SelectedSelectableObjectCollection holds the workspace's current selection as a hash
' set.
Option Strict On

Imports System.Collections.Generic
Imports System.Collections.ObjectModel

Partial Public Class AppWorkspace
    Inherits ScrollableControl

    Partial Public Class PageCollection
        Inherits Collection(Of AppWorkspacePage)
        Implements IDisposable

        ''' <summary>
        ''' Builds the undo property from a snapshot of the current page order, then passes the same
        ''' manager down to every page. The owner is updated last, so it only sees a helper that is
        ''' fully set up.
        ''' </summary>
        Private Sub InitializeUndoRedo()
            URHelper = UndoRedo.UndoRedoClientHelper.CreateInstance(URManager)

            ' ListChanged_ItemChanged is registered as the callback, so undo and redo of this
            ' property rebuild the page list from the stored array.
            URItemListChanged = URHelper.CreateURProperty(New ArrayWrapper(Of AppWorkspacePage)(Me.ToArray), "SeitenReihenfolge", AddressOf ListChanged_ItemChanged, Nothing, False, True, True)

            For Each elem As IUndoRedoInitializable In Me
                elem.InitializeUndoRedo(URManager)
            Next

            UpdateOwnerURManager()
        End Sub

        Protected Function CheckForChanges(Of T)(URItem As UndoRedo.IUndoItem(Of T), value As T, Optional alternateTitle As String = Nothing) As Boolean
            ' Hands the new value to the helper, which compares it with the stored version and
            ' records an undo step under the given title when it differs.
            Return URHelper.CheckForChanges(Of T)(URItem, value, alternateTitle)
        End Function

        ''' <summary>
        ''' Runs when undo or redo swaps the page-order snapshot. It keeps the current selection and
        ''' its vertical offset, replaces the whole list with the new array and then chooses which
        ''' page to select.
        ''' </summary>
        Private Sub ListChanged_ItemChanged(sender As Object, e As UndoRedo.UndoRedoItemChangedEventArgs(Of ArrayWrapper(Of AppWorkspacePage)))
            Dim SelPage = Owner.SelectedPage
            Dim SelPageIndex = Owner.SelectedPageIndex
            ' The selected page's Y is kept before the list is cleared, so the view can return to
            ' the same vertical position if that page survives.
            Dim SelPageVTranslationVector = Owner(SelPage).Y

            ' A page that is in the new version but not the old one has just come back through
            ' undo or redo, so it is preferred as the new selection.
            Dim SelectedPage = e.NewItemVersion.Array.Except(e.OldItemVersion.Array).FirstOrDefault

            Items.Clear()

            ' All is used here only to visit every page that left the list; the lambda always
            ' returns True, so no page is skipped. Each dropped page is detached from the
            ' workspace.
            e.OldItemVersion.Array.Except(e.NewItemVersion.Array).All(Function(Page)
                                                                          Page.AppWorkspace = Nothing
                                                                          Return True
                                                                      End Function)

            Me.InsertRange(0, e.NewItemVersion.Array)

            ' A page that has just come back wins; if there is none, the earlier selection is
            ' restored or a nearby page is chosen.
            If SelectedPage IsNot Nothing Then
                Owner.SelectedPage = SelectedPage
            Else
                TrySetPage(SelPage, SelPageIndex, SelPageVTranslationVector)
            End If

            OnListChanged()
        End Sub

        Public Event ListChanged As EventHandler

        Protected Sub OnListChanged()
            RaiseEvent ListChanged(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' Chooses the page to select after the list changes. The same page is kept if it is still
        ''' present. Otherwise the page now at the old index is taken, or the last page if that
        ''' index is too large, or Nothing when the list is empty. Example: with 3 pages and index 2
        ''' removed, Count is 2, so 2 &gt; 1 and page 1 is selected.
        ''' </summary>
        Private Sub TrySetPage(Page As AppWorkspacePage, PageIndex As Integer, SelPageVTranslationVector As Single)
            If Owner IsNot Nothing Then
                Dim Seite As AppWorkspacePage = Nothing
                If Not Contains(Page) Then
                    ' An index past the end means the removed page was at or near the tail, so the
                    ' nearest valid page is the last one.
                    If PageIndex > Me.Count - 1 Then
                        If Me.Count > 0 Then Seite = Me(Me.Count - 1)
                    Else
                        Seite = Me(PageIndex)
                    End If
                Else
                    Seite = Page
                End If

                Owner.SetSelectedPage(Seite, ViewAlign.Default, SelPageVTranslationVector)
            End If
        End Sub

#Region "IDisposable Support"

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The guard makes repeated Dispose calls do nothing. The helper and each page are
            ' disposed only on the explicit disposing path.
            If Not Me.disposedValue Then
                If disposing Then
                    URHelper.Dispose()
                    For Each Item As AppWorkspacePage In Me.Items
                        Item.Dispose()
                    Next
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' A page's objects in one list that stays sorted by DrawLevel, so the objects of each level
    ''' form one contiguous block, and a position inside a block is that object's Z-index.
    ''' Membership checks go through a set of hash codes, not a list scan.
    ''' </summary>
    Public Class SelectableObjectCollection
        Implements IList(Of ISelectableObject), System.Collections.ICollection, IUndoRedoInitializable, IDisposable


#Region "Fields"
        ''' <summary>
        ''' The page that owns every object in this collection; it is assigned to each inserted
        ''' object's Owner and receives all redraw and cursor requests.
        ''' </summary>
        Protected ReadOnly owner As AppWorkspacePage

        ''' <summary>
        ''' Batch operations set this to False so that RedrawCanvas and UpdateMouseCursor do nothing
        ''' while items are added or removed one by one. One full redraw follows afterwards.
        ''' </summary>
        Protected Friend Property UpdateInterface As Boolean = True

        Private _innerList As New List(Of ISelectableObject)
        Private _HashCodeSet As New HashSet(Of Integer) 'für schnelle Suche nach vorhandenen Elementen. Enthält nur HashCodes der der Objekte

        ''' <summary>
        ''' Objects whose ImpulsRedraw is set are kept here as well. Insertion and removal through
        ''' the Core methods keep this list in step with the main list.
        ''' </summary>
        Private _impulsRedrawObjects As New List(Of ISelectableObject)
        ''' <summary>
        ''' The DrawRect of each impulse-redraw object is queued when it is inserted; removal does
        ''' not take anything off this queue.
        ''' </summary>
        Private _StartImpulsRedrawRect As New Queue(Of RedrawRect)
        Private _SyncRoot As Object

        ''' <summary>
        ''' Created without a manager, so no undo items exist until InitializeUndoRedo replaces it
        ''' with a helper bound to a manager.
        ''' </summary>
        Protected URHelper As UndoRedo.UndoRedoClientHelper = UndoRedo.UndoRedoClientHelper.CreateInstance
        ''' <summary>
        ''' Stays Nothing until InitializeUndoRedo runs; InsertInternalCore passes it on to new
        ''' items only once it is set.
        ''' </summary>
        Protected URManager As UndoRedo.UndoRedoManager
        Protected URItemListChanged As UndoRedo.IUndoItem(Of ArrayWrapper(Of ISelectableObject))

        Protected Const URNameAddObject As String = "neues Objekt"
        Protected Const URNameRemoveObject As String = "Objekt löschen"
        Protected Const URNameCutObject As String = "Objekt ausschneiden"
        Protected Const URNamePasteObject As String = "Objekt einfügen"

#End Region

        Public Sub New(owner As AppWorkspacePage)
            If owner Is Nothing Then Throw New ArgumentException("owner")
            Me.owner = owner
        End Sub

        Protected Sub CheckForAutoExpand(Rect As RedrawRect)
            owner.CheckForAutoExpand(Rect)
        End Sub

        ''' <summary>
        ''' Has no effect while UpdateInterface is False. When it runs with redrawThumbnail True,
        ''' the page's thumbnail image is also invalidated.
        ''' </summary>
        Public Sub RedrawCanvas(redrawThumbnail As Boolean)
            If UpdateInterface Then
                owner.RedrawCanvas(redrawThumbnail)
                If redrawThumbnail Then owner.InvalidateThumbnailImage()
            End If
        End Sub
        ''' <summary>
        ''' Goes to the owner directly, whatever UpdateInterface says, so each single add or remove
        ''' still asks for its own area to be redrawn.
        ''' </summary>
        Public Sub Redraw(rc As RedrawRect, redrawThumbnail As Boolean)
            owner.Redraw(rc, redrawThumbnail)
        End Sub

        Protected Sub UpdateMouseCursor()
            If UpdateInterface Then
                owner.UpdateMouseCursor()
            End If
        End Sub

#Region "Propertys und ICollectionImplementations"
        Public ReadOnly Property Count As Integer Implements ICollection(Of ISelectableObject).Count, ICollection.Count
            Get
                Return InnerList.Count
            End Get
        End Property

        ''' <summary>
        ''' Counts the objects in one draw level's block. Counting starts at the block's first index
        ''' and stops at the first object with another level. Example: levels [0,0,1,1,2] with
        ''' DrawLevel 1 start at 2 and count 2.
        ''' </summary>
        Public ReadOnly Property Count(DrawLevel As DrawPriority) As Integer
            Get
                Dim Anzahl As Integer
                Dim startIndex = ItemCountBeforeDrawLevel(DrawLevel)

                For i = startIndex To InnerList.Count - 1
                    If Item(i).DrawLevel = DrawLevel Then
                        Anzahl += 1
                    Else
                        Exit For
                    End If
                Next
                Return Anzahl
            End Get
        End Property

        Protected ReadOnly Property ImpulsRedrawObjects As List(Of ISelectableObject)
            Get
                Return _impulsRedrawObjects
            End Get
        End Property

        Protected ReadOnly Property HashCodeSet As HashSet(Of Integer)
            Get
                Return _HashCodeSet
            End Get
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property StartImpulsRedrawRect As Queue(Of RedrawRect)
            Get
                Return _StartImpulsRedrawRect
            End Get
        End Property


        Protected ReadOnly Property InnerList As List(Of ISelectableObject)
            <DebuggerStepThrough()>
            Get
                Return _innerList
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of ISelectableObject).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Default Public Property Item(index As Integer) As ISelectableObject Implements IList(Of ISelectableObject).Item
            Get
                ' The bounds are checked here so that a bad index gives a message of this
                ' collection's own, not the inner list's.
                If index < 0 OrElse Not index < InnerList.Count Then Throw New ArgumentOutOfRangeException("index out of range")
                Return InnerList(index)
            End Get
            Set(value As ISelectableObject)
                ' The setter always throws, so the sort by draw level and the hash-code set cannot
                ' be bypassed; changes must use Remove and Add.
                Throw New NotSupportedException("Bitte Remove und Add benutzen")
            End Set
        End Property

        Public ReadOnly Property IsFixedSize As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements System.Collections.ICollection.SyncRoot
            Get
                If _SyncRoot Is Nothing Then
                    ' CompareExchange stores the new object only if the field is still Nothing, so
                    ' concurrent first calls all get the same lock object.
                    System.Threading.Interlocked.CompareExchange(_SyncRoot, New Object, Nothing)
                End If
                Return _SyncRoot
            End Get
        End Property

        ''' <summary>
        ''' The Z-index is the position inside the item's draw-level block: its list index minus the
        ''' number of objects on lower levels.
        ''' </summary>
        Public ReadOnly Property ZIndex(item As ISelectableObject) As Integer
            Get
                'kann minimal -1 sein, wenn nicht vorhanden.
                Return Math.Max(Me.IndexOf(item) - ItemCountBeforeDrawLevel(item.DrawLevel), -1)
            End Get
        End Property

        ''' <summary>
        ''' Fügt das Objekt am Ende der Liste hinzu.
        ''' </summary>
        ''' <param name="item">Objekt, das zur Auflistung hinzugefügt werden soll.</param>
        ''' <remarks></remarks>
        Public Sub Add(item As ISelectableObject) Implements System.Collections.Generic.ICollection(Of ISelectableObject).Add
            ' The list check works through Equals, and AddInternal then checks the hash code as
            ' well. An undo snapshot of the whole list is recorded only when the item was not
            ' already present.
            If Not InnerList.Contains(item) Then
                AddInternal(item)
                CheckForChanges(URItemListChanged, New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), URNameAddObject)
            End If
        End Sub

        ''' <summary>
        ''' Adds one object at the end of its draw-level block, grows the canvas if needed and
        ''' redraws the object's area. Nothing happens when an object with the same hash code is
        ''' already in the collection.
        ''' </summary>
        Protected Overridable Sub AddInternal(item As ISelectableObject, Optional UpdateCursor As Boolean = True)
            If item Is Nothing Then Throw New ArgumentNullException(NameOf(item))
            Dim Hash = item.GetHashCode
            If Not Contains(Hash) Then
                AddInternalCore(item, Hash)
                CheckOutOfCanvas(item)
                Redraw(item.DrawRect, True)
                If UpdateCursor Then UpdateMouseCursor()
            End If
        End Sub

        Protected Overridable Sub AddInternalCore(Item As ISelectableObject, ItemHashCode As Integer)
            ' Finding the start of the next level gives the position just after the last object of
            ' the item's own level. Example: levels [0,0,1,2] and a new level 1 object give index
            ' 3, so the list becomes [0,0,1,1,2].
            InsertInternalCore(ItemCountBeforeDrawLevel(CType(Item.DrawLevel + 1, DrawPriority)), Item, ItemHashCode)
        End Sub

        ''' <summary>
        ''' The whole batch becomes a single undo step: one snapshot is recorded after every item
        ''' has been added.
        ''' </summary>
        Public Sub AddRange(Items As IEnumerable(Of ISelectableObject))
            AddRangeInternal(Items)
            CheckForChanges(URItemListChanged, New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), URNameAddObject)
        End Sub

        Protected Sub AddRangeInternal(Items As IEnumerable(Of ISelectableObject))
            ' Per-item cursor updates and full-canvas redraws are switched off during the loop,
            ' then done once at the end. An empty input leaves the collection and the display
            ' unchanged.
            If Items.Any Then
                UpdateInterface = False
                For Each Item As ISelectableObject In Items
                    AddInternal(Item, False)
                Next
                UpdateInterface = True
                RedrawCanvas(True)
                UpdateMouseCursor()
            End If
        End Sub

        ''' <summary>
        ''' Only the AutoExpand behaviour has any effect here: the owner is asked to grow so the
        ''' item's DrawRect fits. Demarcation does nothing in this method.
        ''' </summary>
        Protected Sub CheckOutOfCanvas(Item As ISelectableObject)
            If owner.CollisionBehavior = CollisionBehaviors.Demarcation Then

            ElseIf owner.CollisionBehavior = CollisionBehaviors.AutoExpand Then
                CheckForAutoExpand(Item.DrawRect)
            End If
        End Sub

        ''' <summary>Entfernt intern alle Elemente</summary>
        Public Overridable Sub Clear() Implements ICollection(Of ISelectableObject).Clear
            ' Items are removed one at a time through RemoveInternal, so each one leaves the
            ' selection, loses its owner and has its area redrawn. A single undo snapshot follows
            ' at the end.
            While InnerList.Count > 0
                RemoveInternal(InnerList(0))
            End While
            CheckForChanges(URItemListChanged, New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), URNameRemoveObject)
        End Sub

        ''' <summary>
        ''' Membership goes by GetHashCode alone. An object whose hash code matches one already
        ''' stored counts as contained, even if it is a different instance.
        ''' </summary>
        Public Function Contains(value As ISelectableObject) As Boolean Implements ICollection(Of ISelectableObject).Contains
            Return Contains(value.GetHashCode)
        End Function

        Protected Function Contains(HashCode As Integer) As Boolean
            Return HashCodeSet.Contains(HashCode)
        End Function

        Public Sub CopyTo(array() As ISelectableObject, index As Integer) Implements ICollection(Of ISelectableObject).CopyTo
            Me.InnerList.CopyTo(array, index)
        End Sub

        Sub CopyTo1(array As Array, index As Integer) Implements System.Collections.ICollection.CopyTo
            ' The non-generic array is cast to an ISelectableObject array, so other element types
            ' raise an invalid cast exception.
            InnerList.CopyTo(CType(array, ISelectableObject()), index)
        End Sub

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return InnerList.GetEnumerator
        End Function

        Public Function GetEnumeratorInterface() As IEnumerator(Of ISelectableObject) Implements IEnumerable(Of ISelectableObject).GetEnumerator
            Return InnerList.GetEnumerator
        End Function

        Public Function GetImpulsRedrawObjects() As ISelectableObject()
            Return ImpulsRedrawObjects.ToArray
        End Function

        ''' <summary>
        ''' Fügt das Objekt an index ein.
        ''' </summary>
        ''' <param name="index">Index, an dem das Objekt eingefügt werden soll.</param>
        ''' <param name="item">Das einzufügende Objekt.</param>
        ''' <remarks></remarks>
        Protected Sub Insert(index As Integer, item As ISelectableObject) Implements System.Collections.Generic.IList(Of ISelectableObject).Insert
            ' The caller must choose an index inside the item's draw-level block, because no
            ' sorting or duplicate check happens here. Nothing is redrawn and no undo entry is
            ' made.
            If item Is Nothing Then Throw New ArgumentNullException("item cannot be nothing")
            InsertInternalCore(index, item, item.GetHashCode)
        End Sub

        ''' <summary>
        ''' The shared place where every insertion updates the list, the hash-code set, the owner
        ''' link, undo setup and the impulse-redraw list together. Add, undo replay and Insert all
        ''' end up here.
        ''' </summary>
        Protected Overridable Sub InsertInternalCore(Index As Integer, Item As ISelectableObject, ItemHashCode As Integer)
            InnerList.Insert(Index, Item)
            HashCodeSet.Add(ItemHashCode)
            'event-handler wird hier nicht verwendet, da handler vom Panel wiederrum Selected List löscht
            If Not Item.Owner Is owner Then
                Item.Owner = owner
            End If

            If URManager IsNot Nothing Then
                ' An item inserted after InitializeUndoRedo gets the same manager; earlier items
                ' were handled in the loop inside InitializeUndoRedo.
                TryInitUndoRedo(Item)
            End If

            If Item.ImpulsRedraw Then
                ImpulsRedrawObjects.Add(Item)
                _StartImpulsRedrawRect.Enqueue(Item.DrawRect)
            End If
        End Sub

        ''' <summary>
        ''' Gibt den Index eines bestimmten Objekts zurück
        ''' </summary>
        ''' <param name="value">das Element</param>
        ''' <returns>Index oder -1, wenn nicht in dieser Collection enthalten.</returns>
        ''' <remarks></remarks>
        Public Function IndexOf(value As ISelectableObject) As Integer Implements System.Collections.Generic.IList(Of ISelectableObject).IndexOf
            ' Only the item's own draw-level block is searched. The search starts at the block's
            ' first index and stops once a higher level begins, and items are compared by
            ' reference. Example: levels [0,0,1,1,2] with a level 1 item search only indexes 2 and
            ' 3.
            Dim Anzahl = ItemCountBeforeDrawLevel(value.DrawLevel)

            For i = Anzahl To Me.Count - 1
                If Item(i).DrawLevel > value.DrawLevel Then Exit For
                If Item(i) Is value Then Return i
            Next

            Return -1
        End Function

        ''' <summary>
        ''' Returns how many objects lie on levels lower than DrawLevel, which is also the index
        ''' where that level's block starts. It relies on the list being sorted by DrawLevel and
        ''' uses a binary search.
        ''' </summary>
        Protected Function ItemCountBeforeDrawLevel(DrawLevel As DrawPriority) As Integer
            If Count > 0 AndAlso Item(0).DrawLevel = DrawLevel Then Return 0

            'binary search
            Dim minIndex As Integer = 0
            Dim minElemIndex As Integer = 0
            Dim maxElemIndex As Integer = Count

            While minElemIndex + 1 < maxElemIndex
                Dim middleElemIndex = minElemIndex + ((maxElemIndex - minElemIndex) >> 1)
                ' minElemIndex only moves to positions whose level is lower than the target, so
                ' after the loop it is the last lower-level index found, or still 0.
                If Item(middleElemIndex).DrawLevel < DrawLevel Then
                    minElemIndex = middleElemIndex
                Else
                    maxElemIndex = middleElemIndex
                End If
            End While

            'bin bei Scheibe so nah wie möglich dran. 
            If Count <= minElemIndex OrElse Not (Item(minElemIndex).DrawLevel < DrawLevel) Then
                Return 0
            ElseIf Item(minElemIndex).DrawLevel > DrawLevel Then
                Return Count
            Else
                Return minElemIndex + 1
            End If
        End Function

        ''' <summary>
        ''' Moves an item to a new position inside its draw-level block. The items in between shift
        ''' by one, and the order is recorded as an undo step.
        ''' </summary>
        Public Sub MoveZIndex(Item As ISelectableObject, newZIndex As Integer)
            Dim index As Integer = Me.IndexOf(Item)
            If index = -1 Then Throw New ArgumentException("Element ist nicht Bestandteil dieser Collection")
            ' The target must be a valid position in the item's own block; Count(DrawLevel) gives
            ' the size of that block.
            If newZIndex = -1 OrElse newZIndex > Me.Count(Item.DrawLevel) - 1 Then Throw New System.IndexOutOfRangeException("Es wurde ein zu hoher Z-Index angegeben.")

            Dim zIndexBasis As Integer = ItemCountBeforeDrawLevel(Item.DrawLevel)
            Dim newIndex As Integer = zIndexBasis + newZIndex

            Dim distance = newIndex - index

            ' A distance of ±1 is a swap. A positive distance shifts the items in between one
            ' place down, and a negative one shifts them up. Example: block [A,B,C,D] with A moved
            ' to Z 2 gives [B,C,A,D]. A distance of 0 runs no loop and writes the item back in
            ' place.
            Select Case distance
                Case -1, 1
                    InnerList(index) = InnerList(newIndex)
                Case Is > 0
                    For i = index To newIndex - 1
                        InnerList(i) = InnerList(i + 1)
                    Next
                Case Else
                    For i = index To newIndex + 1 Step -1
                        InnerList(i) = InnerList(i - 1)
                    Next
            End Select
            InnerList(newIndex) = Item

            ' No title is given here, so the undo property's own title is used.
            CheckForChanges(URItemListChanged, New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), Nothing)
            RedrawCanvas(True)
        End Sub

        Public Function Remove(item As ISelectableObject) As Boolean Implements System.Collections.Generic.ICollection(Of ISelectableObject).Remove
            ' Any exception thrown during the removal ends in False, the same result as when the
            ' item is not present.
            Try
                If Contains(item) Then
                    RemoveInternal(item)
                    CheckForChanges(URItemListChanged, New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), URNameRemoveObject)
                    Return True
                End If
            Catch ex As Exception

            End Try
            Return False
        End Function

        Public Sub RemoveRange(items As IEnumerable(Of ISelectableObject))
            ' The input is copied to an array first, so the selection removal, the Any check and
            ' the loop all see the same fixed set while the collection changes.
            items = items.ToArray
            ' Visual tasks are suspended around the whole removal and resumed once it is done.
            owner.AppWorkspace.SuspendVisualTasks()
            owner.SelectedObjects.RemoveRange(items) 'da dieses Event das Löschen aufd er SelectedList auslöst.
            RemoveRangeInternal(items)
            owner.AppWorkspace.ResumeVisualTasks(True)
            CheckForChanges(URItemListChanged, New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), URNameRemoveObject)
        End Sub

        ''' <summary>
        ''' Works like AddRangeInternal but for removal: full redraws are held back until the loop
        ''' ends, then the canvas is redrawn once.
        ''' </summary>
        Protected Sub RemoveRangeInternal(items As IEnumerable(Of ISelectableObject))
            If items.Any Then
                UpdateInterface = False
                For Each elem In items
                    RemoveInternal(elem, False)
                Next
                UpdateMouseCursor()
                UpdateInterface = True
                RedrawCanvas(True)
            End If
        End Sub

        ''' <summary>
        ''' Entfernt das Element am angegebenen Index
        ''' </summary>
        ''' <param name="index">Index des zu entfernenden Elements</param>
        Public Sub RemoveAt(index As Integer) Implements IList(Of ISelectableObject).RemoveAt
            If index < 0 OrElse Not index < InnerList.Count Then Throw New ArgumentOutOfRangeException("index out of Range")
            ' Goes through Remove, so removing by index also records an undo snapshot.
            Me.Remove(InnerList(index))
        End Sub

        ''' <summary>
        ''' Entfernt ein Element von der Collection ohne Zuweisung an die Undo,Redo Collection vorzunehmen
        ''' </summary>
        ''' <param name="item">Element</param>
        ''' <param name="UpdateCursor"></param>
        Protected Overridable Sub RemoveInternal(item As ISelectableObject, Optional UpdateCursor As Boolean = True)
            Dim Hash As Integer = item.GetHashCode()
            If Contains(Hash) Then
                ' The rectangle is captured before removal, so the area the object used to cover
                ' is the one redrawn.
                Dim OldRect As RedrawRect = item.DrawRect
                ' The object is taken out of the selection first, so the selection never holds an
                ' object this page no longer contains.
                If owner.SelectedObjects IsNot Nothing Then owner.SelectedObjects.Remove(item)
                RemoveInternalCore(item, Hash)
                Redraw(OldRect, True)
                If UpdateCursor Then UpdateMouseCursor()
            End If
        End Sub

        ''' <summary>
        ''' The reverse of InsertInternalCore: the item leaves the list, the hash-code set and the
        ''' impulse-redraw list, and is detached from its owner. Nothing is redrawn, and no undo
        ''' entry is made.
        ''' </summary>
        Protected Overridable Sub RemoveInternalCore(Item As ISelectableObject, ItemHashCode As Integer)
            InnerList.Remove(Item)
            HashCodeSet.Remove(ItemHashCode)
            'event-handler wird hier nicht verwendet, da handler vom Panel wiederrum Selected List löscht
            Item.Owner = Nothing
            'Als impuls redrawing favorisserten Element Löschen
            If Item.ImpulsRedraw Then ImpulsRedrawObjects.Remove(Item)
        End Sub

        Public Sub RemoveCutItems(Items As IEnumerable(Of ISelectableObject))
            ' The input is copied into a queue, so it is enumerated once before any item is
            ' removed. The whole cut becomes one undo step with the cut title.
            Dim elemenstoRemove As New Queue(Of ISelectableObject)(Items)
            While elemenstoRemove.Count > 0
                RemoveInternal(elemenstoRemove.Dequeue)
            End While

            CheckForChanges(URItemListChanged, New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), URNameCutObject)
        End Sub
        ''' <summary>
        ''' Adds the pasted objects in one batch and records one undo step with the paste title. An
        ''' empty input changes nothing and records nothing.
        ''' </summary>
        Public Sub AddPastedItems(Items As IEnumerable(Of ISelectableObject))
            'setzt vorraus, dass eine Koordinaten_neuberrechnung bereits stattgefunden hat
            If Items.Count > 0 Then
                AddRangeInternal(Items)
                CheckForChanges(URItemListChanged, New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), URNamePasteObject)
            End If
        End Sub


        ''' <summary>
        ''' Binds this collection and its objects to an undo manager. Calling it again with the same
        ''' manager does nothing, while a different manager raises InvalidOperationException.
        ''' </summary>
        Public Sub InitializeUndoRedo(manager As UndoRedo.UndoRedoManager) Implements IUndoRedoInitializable.InitializeUndoRedo
            If manager Is Nothing Then Throw New ArgumentNullException(NameOf(manager))
            'Wenn kein Manager eingebunden ist, kann kein Undo geschehen, also müssen auch keine Items erstellt werden. (Speichereffizienter)
            If URHelper.UndoRedoManager IsNot Nothing Then
                If Not URHelper.UndoRedoManager Is manager Then Throw New InvalidOperationException("UndoRedo wurde bereits mit einem anderen Manager initialisiert")
            Else

                URManager = manager

                URHelper = UndoRedo.UndoRedoClientHelper.CreateInstance(manager)

                With URHelper
                    ' The starting value is a snapshot of the current order.
                    ' ListChanged_ItemChanged is the callback that puts a stored order back.
                    URItemListChanged = .CreateURProperty(New ArrayWrapper(Of ISelectableObject)(InnerList.ToArray), "Objekt Z-Index ändern", AddressOf ListChanged_ItemChanged, Nothing, False, False, True)

                    ' ListChanged is raised whenever the value of the order property changes
                    ' through the helper, not only when undo or redo replays it.
                    AddHandler .URPropertyValChanged, Sub(sender As Object, e As UndoRedo.URPropertyValChangedEventArgs)
                                                          If e.UndoProperty Is URItemListChanged Then OnListChanged()
                                                      End Sub


                    For Each element As ISelectableObject In Me
                        TryInitUndoRedo(element)
                    Next

                End With
            End If
        End Sub

        Private Sub TryInitUndoRedo(elem As ISelectableObject)
            ' Objects that do not implement IUndoRedoInitializable are skipped without error.
            Dim uElem As IUndoRedoInitializable = TryCast(elem, IUndoRedoInitializable)
            If uElem IsNot Nothing Then uElem.InitializeUndoRedo(URManager)
        End Sub

        ''' <summary>
        ''' Overridable, so a derived collection can change how snapshots are compared or recorded;
        ''' the default hands both to the helper.
        ''' </summary>
        Protected Overridable Function CheckForChanges(Of T)(URItem As UndoRedo.IUndoItem(Of T), value As T, Optional alternateTitle As String = Nothing) As Boolean
            Return URHelper.CheckForChanges(Of T)(URItem, value, alternateTitle)
        End Function

        ''' <summary>
        ''' Puts back a stored order during undo or redo. Old items are taken out and new items are
        ''' inserted through the Core methods, so no undo entries are raised and no per-item redraw
        ''' happens. The final order is then copied straight from the snapshot.
        ''' </summary>
        Private Sub ListChanged_ItemChanged(sender As Object, e As UndoRedo.UndoRedoItemChangedEventArgs(Of ArrayWrapper(Of ISelectableObject)))

            ' Every old item still present is removed, even if it also appears in the new version;
            ' the next loop puts it back with its owner and impulse-redraw entry set again.
            For Each RemoveItem In e.OldItemVersion.Array
                Dim hash As Integer = RemoveItem.GetHashCode()
                If Contains(hash) Then
                    'Gibt Item, nicht den RedrawVorgang (der konsumiert Resourcen)
                    RemoveInternalCore(RemoveItem, hash)
                    owner.SelectedObjects.Remove(RemoveItem)
                End If

            Next

            ' The hash-code set ends up holding exactly the new items, because every new item
            ' missing from it is inserted here.
            For Each AddItem In e.NewItemVersion.Array
                Dim hash As Integer = AddItem.GetHashCode
                If Not Contains(hash) Then
                    AddInternalCore(AddItem, hash)
                    CheckOutOfCanvas(AddItem)
                End If

            Next

            'sicherstellen, dass IntenalList die ItemCache-Reihenfolge übernimmt. (da die ItemCache-Liste bereits in Canvsa übernommen)
            InnerList.Clear()
            ' AddInternalCore places each item at the end of its level block, which can reorder
            ' items within a level. Overwriting the list with the snapshot restores the exact
            ' stored Z-order.
            InnerList.AddRange(e.NewItemVersion.Array)

            OnListChanged()
            UpdateMouseCursor()
            RedrawCanvas(True)

        End Sub

        Public Event ListChanged As EventHandler(Of EventArgs)
        Protected Sub OnListChanged()
            RaiseEvent ListChanged(Me, New EventArgs)
        End Sub
#End Region


#Region "IDisposable Support"
        Private disposedValue As Boolean ' to detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    URHelper.Dispose()
                    For Each Element As ISelectableObject In Me
                        Element.Dispose()
                    Next

                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>Eine Auflistung von Objekten, die als Selektiert gelten</summary>
    Partial Public Class SelectedSelectableObjectCollection
        Implements ICollection(Of ISelectableObject)

        ''' <summary>
        ''' The workspace this selection belongs to; the constructor sets it once, and the read-only
        ''' Owner property hands it out.
        ''' </summary>
        Private _Owner As AppWorkspace

        ''' <summary>Obacht, wenn es für eigenen Code abgerufen wird, dass die Items nicht unsauber entfernt oder hinzugefügt werden, da dadurch das Objekt ggf. nicht mehr selektiert wird oder doppelt enthalten ist</summary>
        Protected ReadOnly Property InnerHash As HashSet(Of ISelectableObject)
            Get
                Return _InnerHash
            End Get
        End Property

        Public ReadOnly Property Owner As AppWorkspace
            Get
                Return _Owner
            End Get
        End Property

        Public Sub New(owner As AppWorkspace)
            If owner Is Nothing Then Throw New ArgumentException("owner")
            Me._Owner = owner
        End Sub

        ''' <summary>
        ''' Membership here uses the objects' own equality and hash codes, so an object can be in
        ''' the selection at most once.
        ''' </summary>
        Private _InnerHash As New HashSet(Of ISelectableObject)

        Private FlagSuspendedRaiseSelObjChanged As Boolean = False


        Public ReadOnly Property Count As Integer Implements ICollection(Of ISelectableObject).Count
            Get
                Return InnerHash.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of ISelectableObject).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Replaces the whole selection: the current selection is cleared before the new objects
        ''' are added.
        ''' </summary>
        Public Sub SetSelectedElements(newSelObjects As IEnumerable(Of ISelectableObject))
            Clear()
            AddRange(newSelObjects)
        End Sub


    End Class
End Class
