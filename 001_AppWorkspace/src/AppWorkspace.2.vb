Imports System.Linq
Imports System.Collections.ObjectModel
Imports System.ComponentModel.Design
Imports UndoRedo

Partial Public Class AppWorkspace
    Inherits ScrollableControl

    Partial Public Class AppWorkspacePage
        Implements IDisposable, IUndoRedoInitializable


#Region "Debugger Display"

        ''' <summary>
        ''' Gibt Informationen für die VisualStudio Debug-Anzeige zurück
        ''' </summary>
        ''' <returns></returns>
        Private Function GetIndexOfMeString() As String
            ' Pages.IndexOf gives -1 when the page has a workspace but is not in its Pages.
            Return If(Me.AppWorkspace Is Nothing, "[Nicht festgelegt]", CStr(Me.AppWorkspace.Pages.IndexOf(Me)))
        End Function

#End Region

        Public Function CloneWithoutObjects() As AppWorkspacePage
            ' The page is written to XML and read back into a fresh page. The callback given to
            ' LoadFromXML returns Nothing for every request.
            Dim Xml As New SerXMLFileFormat("XML.AppWorkspacePage.Clone", "1.5", "AppWorkspacePage")
            Me.SaveToXml(Xml)
            Dim ReturnValue As New AppWorkspacePage
            ReturnValue.LoadFromXML(Xml, Function(v) Nothing)
            Return ReturnValue
        End Function

        Private Delegate Sub ObjRaiseMethod(ByVal obj As ISelectableObject)

        Public Class AppWorkspaceChangedEventArgs
            Inherits EventArgs

            Private ReadOnly _NewAppWorkspace As AppWorkspace
            Public ReadOnly Property NewAppWorkspace As AppWorkspace
                Get
                    Return Me._NewAppWorkspace
                End Get
            End Property

            Private ReadOnly _OldAppWorkspace As AppWorkspace
            Public ReadOnly Property OldAppWorkspace As AppWorkspace
                Get
                    Return Me._OldAppWorkspace
                End Get
            End Property

            Public Sub New(ByVal OldAppWorkspace As AppWorkspace, ByVal NewAppWorkspace As AppWorkspace)
                Me._OldAppWorkspace = OldAppWorkspace
                Me._NewAppWorkspace = NewAppWorkspace
            End Sub
        End Class

    End Class


    Public Structure ArrayWrapper(Of T)
        Implements ICloneable

        Private _Array() As T
        Public ReadOnly Property Array As T()
            Get
                Return Me._Array
            End Get
        End Property

        Public Sub New(ByVal Array() As T)
            ' A wrapper built by this constructor always holds an array, possibly an empty one.
            If Array Is Nothing Then Throw New ArgumentException("Array darf nicht Nothing sein")
            Me._Array = Array
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' SequenceEqual compares element by element. Two wrappers over different arrays with
            ' the same pages in the same order are therefore equal, which lets two snapshots of
            ' the list be compared.
            Return TypeOf obj Is ArrayWrapper(Of T) AndAlso _
                Me.Array.SequenceEqual(CType(obj, ArrayWrapper(Of T)).Array)
        End Function

        ''' <summary>
        ''' Flache Kopie: ein neues Array mit denselben Elementen, damit UndoRedo die Version klonen kann.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return New ArrayWrapper(Of T)(CType(Me.Array.Clone(), T()))
        End Function

        Public Shared Operator =(ByVal a As ArrayWrapper(Of T), ByVal b As ArrayWrapper(Of T))
            Return a.Equals(b)
        End Operator

        Public Shared Operator <>(ByVal a As ArrayWrapper(Of T), ByVal b As ArrayWrapper(Of T))
            Return Not a = b
        End Operator
    End Structure


    Public Class ClipboardTypeCollection
        Implements IEnumerable

        Private InnerHash As Hashtable

        ''' <summary>
        ''' Erstellt eine neue Instanz
        ''' </summary>
        Public Sub New()
            Me.InnerHash = New Hashtable()
        End Sub

        Public Sub Add(ByVal Type As Type)
            Try
                ' An instance is built only to prove the type has a parameterless constructor and
                ' implements ILoadSaveableItem, so that constructor runs as a side effect. Any
                ' failure, including the interface check, surfaces as the same Exception with the
                ' cause in InnerException.
                Dim CreatedIstance As Object = Activator.CreateInstance(Type)
                If Not TypeOf CreatedIstance Is ILoadSaveableItem Then Throw New ArgumentException("Der Typ muss ILoadSaveableSelObj sein")
            Catch ex As Exception
                Throw New Exception("Der Typ kann nicht hinzugefügt werden, da er keinen argumentlosen Konstruktor besitzt.", ex)
            End Try

            ' The key is Type.Name without namespace, so a second type with the same simple name
            ' is silently skipped.
            If Not Me.Contains(Type) Then Me.InnerHash.Add(Type.Name, Type)
        End Sub

        Public Sub AddRange(ByVal Types As IEnumerable(Of Type))
            For Each Typ As Type In Types
                Me.Add(Typ)
            Next
        End Sub

        Public Sub UpdateByCollection(ByVal types As IEnumerable(Of Type))
            ' The collection is cleared first. If a type in types fails, it keeps only the types
            ' added before that one.
            Me.InnerHash.Clear()
            Me.AddRange(types)
        End Sub

        Public Function Contains(ByVal TypeName As String)
            Return Me.InnerHash.Contains(TypeName)
        End Function

        Default ReadOnly Property Type(ByVal TypeName As String) As Type
            Get
                ' An unknown name gives Nothing.
                Return CType(Me.InnerHash(TypeName), Type)
            End Get
        End Property

        Public Function Contains(ByVal Type As Type)
            Return Me.Contains(Type.Name)
        End Function

        ''' <summary>
        ''' This enumerates the Hashtable, so elements are DictionaryEntry values (Key is the name,
        ''' Value is the Type) in no defined order.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.InnerHash.GetEnumerator
        End Function

        Public Sub Remove(ByVal Typ As Type)
            Me.Remove(Typ.Name)
        End Sub

        Public Sub Remove(ByVal TypName As String)
            If Me.Contains(TypName) Then Me.InnerHash.Remove(TypName)
        End Sub
    End Class

    Public Class MenuData
        Private _MenuGroups As KeyDataCollection(Of MenuDataGroup)

        Public Sub New()
            Me._MenuGroups = New KeyDataCollection(Of MenuDataGroup)
        End Sub

        Public ReadOnly Property MenuGroups As KeyDataCollection(Of MenuDataGroup)
            Get
                Return Me._MenuGroups
            End Get
        End Property

        Public Sub ConfirmItems(ByVal GroupKey As String, ByVal ParamArray Items() As MenuDataItem)
            ' A group is created on first use and appended after the existing groups.
            If Not Me.MenuGroups.Contains(GroupKey) Then Me.MenuGroups.Add(New MenuDataGroup(GroupKey))

            Dim DataGroup As MenuDataGroup = Me.MenuGroups(GroupKey)
            DataGroup.ConfirmMenuItems(Items)
        End Sub

        Public Function GetToolStripItems(Optional ByVal IgnoreEmtyGroups As Boolean = True) As ToolStripItem()
            Dim Items As New Queue(Of ToolStripItem)

            For Each Group As MenuDataGroup In Me.MenuGroups
                If Not Group.Empty Then
                    ' A separator goes only before a non-empty group with ShowSeperator set, and
                    ' only when items precede it, so the result never starts with one. Empty
                    ' groups add no separator.
                    If Group.ShowSeperator AndAlso Not Items.Count = 0 Then Items.Enqueue(New ToolStripSeparator())

                    For Each Item As MenuDataItem In Group.MenuItems
                        Items.Enqueue(Item.ToolStripItem)

                        ' Handlers run on every call, against the same ToolStripItem instances.
                        For Each Handler As MenuDataItem.AddToolStripHandlers In Item.Handlers
                            Handler(Item.ToolStripItem)
                        Next
                    Next
                End If
            Next

            Return Items.ToArray
        End Function

        Public Sub MoveMenuItem(ByVal Key As String, ByVal NewPosition As Integer)
            ' NewPosition must be below MenuGroups.Count, because that position is read before the
            ' move. If the group is already there, nothing changes. The insert goes into the
            ' shortened list.
            If Me.MenuGroups(NewPosition).Key <> Key Then
                Dim SelectedItem As MenuDataGroup = Me.MenuGroups(Key)
                Me.MenuGroups.Remove(SelectedItem)
                Me.MenuGroups.Insert(NewPosition, SelectedItem)
            End If
        End Sub

        Public Class KeyDataCollection(Of T As IDataKey)
            Inherits List(Of T)

            Default Public Overloads Property Item(ByVal Key As String) As T
                Get
                    ' This is a linear search. The first match wins, and an unknown key yields
                    ' Nothing.
                    Return Me.Where(Function(Element) Element.Key = Key).FirstOrDefault
                End Get
                Set(ByVal value As T)
                    ' The element at the position of the first match for that key is replaced.
                    MyBase.Item(Me.IndexOf(Me(Key))) = value
                End Set
            End Property

            Public ReadOnly Property Datas As String()
                Get
                    Dim tmpArray As New Queue(Of String)

                    For Each DataObj As T In Me
                        tmpArray.Enqueue(Convert.ToString(DataObj.Data))
                    Next

                    Return tmpArray.ToArray
                End Get
            End Property

            Public ReadOnly Property Keys As String()
                Get
                    Dim tmpKeys As New Queue(Of String)

                    For Each Data As T In Me
                        tmpKeys.Enqueue(Data.Key)
                    Next

                    Return tmpKeys.ToArray
                End Get
            End Property

            ''' <summary>
            ''' A String argument binds to this overload, so the Data overload is only reached with
            ''' a value typed as something other than String.
            ''' </summary>
            Public Overloads Function Contains(ByVal Key As String) As Boolean
                Return Me.Where(Function(Element) Element.Key = Key).Count > 0
            End Function

            ''' <summary>
            ''' Data.Equals decides, so the element's own equality applies.
            ''' </summary>
            Public Overloads Function Contains(ByVal Data As Object) As Boolean
                Return Me.Where(Function(Element) Element.Data.Equals(Data)).Count > 0
            End Function

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal collection As ICollection(Of T))
                MyBase.New(collection)
            End Sub
        End Class

        ''' <summary>
        ''' Repräsentiert eine Gruppe von Menüeinträgen
        ''' </summary>
        <DebuggerDisplay("MenuDataGroup Key={Key}; MenuItems={MenuItems.Count}")>
        Public Class MenuDataGroup
            Implements IDataKey

            Private _Key As String
            Private _MenuItems As New KeyDataCollection(Of MenuDataItem)
            Private FlagFirstConfirmation As Boolean = True

            ''' <summary>
            ''' Gibt den Schlüssel zurück
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property Key As String Implements IDataKey.Key
                Get
                    Return Me._Key
                End Get
            End Property

            ''' <summary>
            ''' Gibt an, ob keine Items vorhanden sind
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property Empty As Boolean
                Get
                    Return Me.MenuItems.Count = 0
                End Get
            End Property

            ''' <summary>
            ''' Gibt die Menüeinträge auf
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property MenuItems As KeyDataCollection(Of MenuDataItem)
                Get
                    Return Me._MenuItems
                End Get
            End Property

            ''' <summary>
            ''' Gibt die Komponente zurück
            ''' </summary>
            ''' <returns></returns>
            Protected ReadOnly Property Data As Object Implements IDataKey.Data
                Get
                    Return Me.MenuItems
                End Get
            End Property

            ''' <summary>
            ''' Gibt an, ob vor der Gruppe ein Getrennter Strich gezeichnet werden soll
            ''' </summary>
            ''' <returns></returns>
            Public Property ShowSeperator As Boolean = True

            ''' <summary>
            ''' Erstellt eine neue Instanz
            ''' </summary>
            ''' <param name="key">Gibt den Schlüssel</param>
            Public Sub New(ByVal Key As String)
                ' Starts with no items and with the separator shown.
                Me.New(Key, Nothing)
            End Sub

            ''' <summary>
            ''' Erstellt eine neue Instanz
            ''' </summary>
            ''' <param name="Key">Gibt den Key an</param>
            ''' <param name="ShowSeperator">Gibt an ob vor diesem MenüItem ein ToolStripSeperator angefügt werden soll</param>
            Public Sub New(ByVal Key As String, ByVal MenuItems() As ToolStripItem, Optional ByVal ShowSeperator As Boolean = True)
                ' In Visual Basic, Nothing = "" is True, so both a Nothing and an empty key are
                ' rejected.
                If Key = "" Then Throw New ArgumentException("Der Key darf nicht leer sein")
                Me._Key = Key

                If Not MenuItems Is Nothing Then Me.MenuItems.AddRange(MenuItems.Select(Function(Item) New MenuDataItem(Item.Name, Item, Nothing)))
                Me.ShowSeperator = ShowSeperator
            End Sub

            ''' <summary>
            ''' Prüft fehlende Items aus Items und fügt sie hinzu
            ''' </summary>
            ''' <remarks>Enthält diese Gruppe Items die nicht in Items sind werden diese Übersprungen und Event-Handler auf true gesetzt</remarks>
            Public Sub ConfirmMenuItems(ByVal Items As MenuDataItem())
                ' The first call takes Items as given. Later calls keep only keys found both here
                ' and in Items, using the new instances. Example: current A, B, C and new A, C, D
                ' give A, C, while B and D are dropped.
                If Me.FlagFirstConfirmation Then
                    Me.MenuItems.AddRange(Items)
                    Me.FlagFirstConfirmation = False
                Else
                    ' This copy is taken before Clear so the old items can still be looked up by
                    ' key afterwards.
                    Dim OriginalHash As New KeyDataCollection(Of MenuDataItem)(Me.MenuItems)
                    Dim NewHash As New KeyDataCollection(Of MenuDataItem)(Items)

                    ' Intersect reads MenuItems lazily, so it is materialized with ToArray before
                    ' MenuItems is cleared; clearing first would leave nothing to match. The
                    ' result keeps the order of Items and drops duplicate keys.
                    Dim ReplacementArray() As MenuDataItem = NewHash.Intersect(Me.MenuItems, New KeyEqualComparer).ToArray

                    Me.MenuItems.Clear()

                    For Each Item As MenuDataItem In ReplacementArray
                        Dim ExistingNewItem As MenuDataItem = NewHash(Item.Key)
                        Dim ExistingOriginalItem As MenuDataItem = OriginalHash(Item.Key)

                        ' The old item's handlers are appended to the new one. They pile up across
                        ' confirmations, and all of them run in GetToolStripItems.
                        If ExistingOriginalItem.Handlers.Count > 0 Then ExistingNewItem.Handlers.AddRange(ExistingOriginalItem.Handlers)
                        ' Enabled and Checked are combined with And, so an entry stays enabled
                        ' only if every confirmation had it enabled. A disabled A followed by an
                        ' enabled A stays disabled.
                        ExistingNewItem.ToolStripItem.Enabled = ExistingNewItem.ToolStripItem.Enabled And ExistingOriginalItem.ToolStripItem.Enabled
                        If TypeOf ExistingNewItem.ToolStripItem Is ToolStripMenuItem AndAlso TypeOf ExistingOriginalItem.ToolStripItem Is ToolStripMenuItem Then _
                            DirectCast(ExistingNewItem.ToolStripItem, ToolStripMenuItem).Checked = DirectCast(ExistingNewItem.ToolStripItem, ToolStripMenuItem).Checked And DirectCast(ExistingOriginalItem.ToolStripItem, ToolStripMenuItem).Checked
                    Next

                    Me.MenuItems.AddRange(ReplacementArray)
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Repräsentiert einen Menüeintrag
        ''' </summary>
        <DebuggerDisplay("MenuDataKey Key={Key}")>
        Public Class MenuDataItem
            Implements IDataKey

            Private _Handlers As New List(Of MenuDataItem.AddToolStripHandlers)
            Private _Key As String
            Private _ToolStripItem As ToolStripItem

            ''' <summary>
            ''' Gibt die Handler auf, welche auf das Item registriert wurden
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property Handlers As List(Of MenuDataItem.AddToolStripHandlers)
                Get
                    Return Me._Handlers
                End Get
            End Property

            ''' <summary>
            ''' Gibt den Key des Items zurück
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property Key As String Implements IDataKey.Key
                Get
                    Return Me._Key
                End Get
            End Property

            ''' <summary>
            ''' Gibt das ToolStripItem zurück
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property ToolStripItem As ToolStripItem
                Get
                    Return Me._ToolStripItem
                End Get
            End Property

            ''' <summary>
            ''' Gibt das ToolStripItem zurück
            ''' </summary>
            ''' <returns></returns>
            Protected ReadOnly Property Data As Object Implements IDataKey.Data
                Get
                    Return Me.ToolStripItem
                End Get
            End Property

            ''' <summary>
            ''' Erstellt eine neue Instanz
            ''' </summary>
            ''' <param name="Key">Gibt den Schlüssel des Menu-Eintrags zurück</param>
            ''' <param name="ToolStripItem">Gibt das ToolStripItem zurück welches in den Menüs angezeigt wird</param>
            Public Sub New(ByVal Key As String, ByVal ToolStripItem As ToolStripItem, ByVal Handlers As AddToolStripHandlers)
                If Key = "" Then Throw New ArgumentException("Der Key darf nicht leer sein")
                If ToolStripItem Is Nothing Then Throw New ArgumentException("Das ToolStripItem darf nicht nothing sein")
                Me._Key = Key
                Me._ToolStripItem = ToolStripItem

                ' Nothing registers no handler.
                If Not Handlers Is Nothing Then Me._Handlers.Add(Handlers)
            End Sub

            ''' <summary>
            ''' Delegate für einen Handler, welcher ein Item zuweist
            ''' </summary>
            ''' <param name="obj">Gibt das Item an, welches hinzugefügt wurde</param>
            Public Delegate Sub AddToolStripHandlers(ByVal obj As ToolStripItem)
        End Class

        ''' <summary>
        ''' EqualComparer für Items
        ''' </summary>
        Private Class KeyEqualComparer
            Implements IEqualityComparer(Of MenuDataItem)

            ''' <summary>
            ''' Keys are never Nothing or empty, as both constructors reject them. The comparison is
            ''' ordinal and case-sensitive.
            ''' </summary>
            Public Function Equals(ByVal x As MenuDataItem, ByVal y As MenuDataItem) As Boolean Implements IEqualityComparer(Of MenuDataItem).Equals
                Return x.Key.Equals(y.Key)
            End Function

            Public Function GetHashCode(ByVal obj As MenuDataItem) As Integer Implements IEqualityComparer(Of MenuDataItem).GetHashCode
                Return obj.Key.GetHashCode
            End Function
        End Class

        Public Interface IDataKey
            ReadOnly Property Key As String
            ReadOnly Property Data As Object
        End Interface
    End Class

    ''' <summary>
    ''' Repräsentiert die Seitenkollektion des Workspaces
    ''' </summary>
    Partial Public Class PageCollection
        Inherits Collection(Of AppWorkspacePage)
        Implements IDisposable

        Private _Owner As AppWorkspace = Nothing

#Region "Undo Redo"

#Region "Variablen"
        Protected URHelper As UndoRedo.UndoRedoClientHelper = UndoRedo.UndoRedoClientHelper.CreateInstance
        Protected URItemListChanged As UndoRedo.IUndoItem(Of ArrayWrapper(Of AppWorkspacePage))
        Private ReadOnly URManager As UndoRedo.UndoRedoManager
#End Region

#Region "Namen"
        Protected Const URNameAddPage As String = "neue Seite"
        Protected Const URNameRemovePage As String = "Seite löschen"
        Protected Const URNameCutPage As String = "Seite ausschneiden"
        Protected Const URNamePastePage As String = "Seite einfügen"
#End Region

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Without a manager, InitializeUndoRedo is not called and inserted pages get no manager.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Erstellt eine neue Instanz
        ''' </summary>
        ''' <param name="URManager">Gibt den URManager an</param>
        Public Sub New(ByVal URManager As UndoRedo.UndoRedoManager)
            If URManager Is Nothing Then Throw New ArgumentNullException("URManager")
            Me.URManager = URManager

            Me.InitializeUndoRedo()
        End Sub

#End Region

#Region "Collection-Handlers"

        ''' <summary>
        ''' Gibt den Workspace an, zu welchem diese Collection gehört
        ''' </summary>
        ''' <returns></returns>
        Private ReadOnly Property Owner As AppWorkspace
            Get
                Return Me._Owner
            End Get
        End Property

        ''' <summary>
        ''' Legt den Owner fest
        ''' </summary>
        ''' <param name="newOwner"></param>
        ''' <remarks></remarks>
        Friend Sub SetOwner(newOwner As AppWorkspace)
            ' The caller must assign owner.Pages to this collection before calling, and the old
            ' owner must already point elsewhere. Passing the current owner again does nothing.
            If Not Me.Owner Is newOwner Then
                If Not Owner Is Nothing AndAlso Owner.Pages Is Me Then Throw New InvalidOperationException("Der alte Owner hat noch eine Referenz auf diese Instanz")
                If Not newOwner Is Nothing AndAlso Not newOwner.Pages Is Me Then Throw New InvalidOperationException("Der neue Owner hat keine Referenz auf diese Instanz")

                Me._Owner = newOwner

                For Each Page As AppWorkspacePage In MyBase.Items
                    Page.AppWorkspace = newOwner
                Next
                ' The owner receives this collection's manager, which is Nothing for a collection
                ' built with the parameterless constructor.
                Me.UpdateOwnerURManager()
                Me.HandleListItemsChanged()
            End If
        End Sub

        Private Sub UpdateOwnerURManager()
            If Not Owner Is Nothing Then Owner.UpdateURManager(Me.URManager)
        End Sub

        ''' <summary>
        ''' Fügt eine Reihe von Pages an
        ''' </summary>
        ''' <param name="Items">Gibt die Liste der hinzuzufügenden Pages an</param>
        Public Sub AddRange(ByVal Items As IEnumerable(Of AppWorkspacePage))
            ' Appending through InsertRange makes the whole batch one undo step under the add-page
            ' name.
            Me.InsertRange(Me.Count, Items)
        End Sub

        ''' <summary>
        ''' Löscht alle Pages aus dem Workspace
        ''' </summary>
        Protected Overrides Sub ClearItems()
            While Me.Count > 0
                ' Each page goes through RemoveInternal so its AppWorkspace is reset to Nothing.
                Me.RemoveInternal(Me.Item(0))
            End While

            ' The loop has already emptied the list, so this records an empty snapshot as one
            ' remove step. MyBase.ClearItems then only clears an empty list.
            Me.CheckForChanges(Me.URItemListChanged, New ArrayWrapper(Of AppWorkspacePage)(Me.ToArray), URNameRemovePage)

            MyBase.ClearItems()
            Me.HandleListItemsChanged()
        End Sub

        ''' <summary>
        ''' Fügt eine Page ein
        ''' </summary>
        ''' <param name="index">Gibt den Index an, an welchem sich die neue Page befinden soll</param>
        ''' <param name="item">Gibt die einzufügende Page an</param>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As AppWorkspacePage)
            Me.InsertInternal(index, item)
            Me.HandleListItemsChanged()

            Me.CheckForChanges(Me.URItemListChanged, New ArrayWrapper(Of AppWorkspacePage)(Me.ToArray), URNameAddPage)
        End Sub


        ''' <summary>
        ''' Fügt einen Bereich von Pages in den entsprechenden Index ein
        ''' </summary>
        ''' <param name="InsertAt">Gibt die Index an, an welchem die Pages sich danach befinden sollen</param>
        ''' <param name="Items">Gibt die Pages an, die eingefügt werden sollen</param>
        Public Sub InsertRange(ByVal InsertAt As Integer, ByVal Items As IEnumerable(Of AppWorkspacePage))
            Me.InsertRange(InsertAt, Items, URNameAddPage)
        End Sub

        Private Sub InsertRange(ByVal InsertAt As Integer, ByVal Items As IEnumerable(Of AppWorkspacePage), ByVal UndoRedoName As String)
            ' Items is enumerated for Count and again for each ElementAtOrDefault, so a lazy query
            ' runs several times. Empty input changes nothing: no list event and no undo step.
            ' Pages land at InsertAt, InsertAt+1 and onwards, so 3 pages at 2 occupy 2, 3 and 4. A
            ' Nothing element throws after the pages before it were inserted.
            If Items.Count > 0 Then
                For i As Integer = 0 To Items.Count - 1
                    Me.InsertInternal(InsertAt + i, Items.ElementAtOrDefault(i))
                Next
                Me.HandleListItemsChanged()

                Me.CheckForChanges(Me.URItemListChanged, New ArrayWrapper(Of AppWorkspacePage)(Me.ToArray), UndoRedoName)
            End If
        End Sub

        ''' <summary>
        ''' Verschiebt die angegebenen Objekte an einen anderen Index
        ''' </summary>
        ''' <param name="Items">Gibt die zu verschiebenden Items an</param>
        ''' <param name="NewIndex">Gibt die Index an, an welche die Items verschoben werden sollen</param>
        Public Sub MoveItems(ByVal Items As IEnumerable(Of AppWorkspacePage), ByVal NewIndex As Integer)
            ' Items come off the inner list directly, bypassing RemoveItem and InsertItem, so
            ' pages keep their AppWorkspace and no add or remove step is recorded. Every item must
            ' be in the collection and appear once; otherwise IndexOf yields -1 and RemoveAt
            ' throws.
            Dim TransferItems() As AppWorkspacePage = Items.ToArray

            For Each Item As AppWorkspacePage In TransferItems
                Dim CurrentIndex As Integer = Me.IndexOf(Item)
                Me.Items.RemoveAt(CurrentIndex)
            Next

            ' NewIndex counts positions after the removal, and the moved pages keep the order of
            ' Items. Example: A, B, C, D, E with B, D moved to 2 gives A, C, E and then A, C, B,
            ' D, E.
            For i As Integer = 0 To TransferItems.Length - 1
                Me.Items.Insert(NewIndex + i, TransferItems(i))
            Next
            ' Owner must be set, since its SelectedPage is read and written next.
            Me.HandleListItemsChanged()

            'Durch die Nachfolgende Zuweisung wird ein Handler getriggert, welche die DockIndexe neu berechnet
            Me.Owner.SelectedPage = Me.Owner.SelectedPage

            ' The snapshot is recorded with Nothing as its name, unlike add, remove, cut and
            ' paste.
            Me.CheckForChanges(Me.URItemListChanged, New ArrayWrapper(Of AppWorkspacePage)(Me.ToArray), Nothing)
        End Sub

        ''' <summary>
        ''' Entfernt eine Page
        ''' </summary>
        ''' <param name="index">Gibt den Index der zu entfernenden Page an</param>
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            ' An out-of-range index gives ArgumentException. Remove and RemoveAt route through
            ' RemoveRange, so single removals also get the selection handling and an undo step.
            If index < 0 OrElse index >= Me.Count Then Throw New ArgumentException("Bitte ein gültiges Item wählen")

            Me.RemoveRange({MyBase.Item(index)})
        End Sub

        ''' <summary>
        ''' Entfernt einen Bereich von Pages
        ''' </summary>
        ''' <param name="Items">Gibt die zu enternenden Pages an</param>
        Public Sub RemoveRange(ByVal Items As IEnumerable(Of AppWorkspacePage))
            Me.RemoveRange(Items, URNameRemovePage)
        End Sub

        Private Sub RemoveRange(ByVal Items As IEnumerable(Of AppWorkspacePage), ByVal UndoRedoName As String)
            If Items.Count > 0 Then
                ' Selection, index and Y are captured before removing, so TrySetPage gets the
                ' state from before the removal.
                Dim SelectedPageBefore As AppWorkspacePage = Nothing
                Dim IndexBefore As Integer = -1
                Dim OldY As Single = 0

                If Not Me.Owner Is Nothing Then
                    SelectedPageBefore = Me.Owner.SelectedPage
                    IndexBefore = Me.Owner.SelectedPageIndex
                    OldY = Me.Owner(SelectedPageBefore).Y
                End If

                ' Items must not be this collection or a query over it, because the inner list
                ' changes while it is enumerated. A page not in the collection makes IndexOf
                ' return -1 and the removal throws. Nothing entries are skipped.
                For Each Item As AppWorkspacePage In Items
                    Me.RemoveInternal(Item)
                Next
                Me.HandleListItemsChanged()

                Me.TrySetPage(SelectedPageBefore, IndexBefore, OldY)

                Me.CheckForChanges(Me.URItemListChanged, New ArrayWrapper(Of AppWorkspacePage)(Me.ToArray), UndoRedoName)
            End If
        End Sub

        ''' <summary>
        ''' Ändert den Wert einer Page
        ''' </summary>
        ''' <param name="index">Gibt die Index der Page an, welche geändert werden soll</param>
        ''' <param name="item">Gibt die Page an, auf welche der Index geändert werden soll</param>
        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As AppWorkspacePage)
            ' Replacing a page through the indexer is refused. Use Remove and Insert, which attach
            ' and detach pages.
            Throw New NotSupportedException("Bitte Remove und Add benutzen")
        End Sub

        ''' <summary>
        ''' Fügt ein Item in die Page einheitlich ein
        ''' </summary>
        ''' <param name="index">Gibt den Index an, an welchem die Page eingefügt werden soll</param>
        ''' <param name="Item">Gibt die Page an, die eingefügt werden soll</param>
        ''' <remarks></remarks>
        Private Sub InsertInternal(ByVal index As Integer, ByVal Item As AppWorkspacePage)
            If Item Is Nothing Then Throw New ArgumentException("Item darf nicht nothing sein")

            MyBase.InsertItem(index, Item)
            ' A page gets the manager after it is in the list and before its AppWorkspace is set.
            If Not Me.URManager Is Nothing Then Item.InitializeUndoRedo(Me.URManager)
            Item.AppWorkspace = Me.Owner
        End Sub

        ''' <summary>
        ''' Entfernt eine Page einheitlich
        ''' </summary>
        ''' <param name="Item">Gibt die zu entfernende Page an</param>
        Private Sub RemoveInternal(ByVal Item As AppWorkspacePage)
            ' Nothing is ignored here, while InsertInternal rejects it.
            If Not Item Is Nothing Then
                MyBase.RemoveItem(Me.IndexOf(Item))

                Item.AppWorkspace = Nothing
            End If
        End Sub

        Private Sub HandleListItemsChanged()
            Me.OnListChanged()
        End Sub

#Region "Soft related APIs"

        ''' <summary>
        ''' Fügt Verbundene Pages ein
        ''' </summary>
        ''' <param name="InsertAt">Gibt den Index an, an welchen die Pages verschoben werden sollen</param>
        ''' <param name="Items">Gibt die Pages an, die eingefügt werden sollen</param>
        Public Sub InsertPastedItems(ByVal InsertAt As Integer, ByVal Items As IEnumerable(Of AppWorkspacePage))
            ' This works like InsertRange, but the undo step carries the paste name.
            Me.InsertRange(InsertAt, Items, URNamePastePage)
        End Sub

        ''' <summary>
        ''' Entfernt Verbundene Pages
        ''' </summary>
        ''' <param name="Items">Gibt die Pages an, die entfernt werden sollen</param>
        Public Sub RemoveCutItems(ByVal Items As IEnumerable(Of AppWorkspacePage))
            ' This works like RemoveRange, but the undo step carries the cut name.
            Me.RemoveRange(Items, URNameCutPage)
        End Sub
#End Region

#End Region

        ''' <summary>
        ''' Gibt an, dass aktuell Initialisierungsdaten geladen werden, und Änderungen nicht an den UndoRedoManager weitergegeben werden
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LoadingInitData As Boolean
            Get
                Return Me.URHelper.Mode = UndoRedo.URHelperMode.DontSubmitChanges
            End Get
            Set(value As Boolean)
                ' Setting False always returns to SubmitChanges, whatever mode was set before.
                Me.URHelper.Mode = If(value, UndoRedo.URHelperMode.DontSubmitChanges, UndoRedo.URHelperMode.SubmitChanges)
            End Set
        End Property

        'IDisposable
        Private disposedValue As Boolean

    End Class

End Class
