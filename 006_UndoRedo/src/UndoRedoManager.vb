Imports MoreLinq.Extensions
Imports log4net

''' <summary>
''' Macht den undo/redo-Manager verfügbar 
''' </summary>
Public NotInheritable Class UndoRedoManager

	Private Shared ReadOnly logger As ILog = LogManager.GetLogger(GetType(UndoRedoManager))

#Region "Undo/Redo-Stack- und Methoden"

	Private Enum Modus
		Undo = 0
		Redo = 1
	End Enum

	''' <summary>
	''' Führt Undo-Schritte aus
	''' </summary>
	''' <param name="count">Anzahl der auszuführenden Undo-Schritte</param>
	Public Sub Undo(count As Integer)
		' A count of zero is allowed; the events are still raised.
		If count < 0 OrElse count > UndoStack.Count Then Throw New ArgumentOutOfRangeException("count")
		logger.Info($"Begin Undo ({count} Schritte)")
		DoUndoRedo(Modus.Undo, count)
		logger.Info("Undo abgeschlossen")
	End Sub

	''' <summary>
	''' Führt Redo-Schritte aus
	''' </summary>
	''' <param name="count">Anzahl der auszuführenden Redo-Schritte</param>
	Public Sub Redo(count As Integer)
		If count < 0 OrElse count > RedoStack.Count Then Throw New ArgumentOutOfRangeException("count")
		logger.Info($"Begin Redo ({count} Schritte)")
		DoUndoRedo(Modus.Redo, count)
		logger.Info("Redo abgeschlossen")
	End Sub

	Private Sub DoUndoRedo(modus As Modus, executeCount As Integer)
		' An open container is finished first, so it is merged or dropped before steps are
		' popped.
		CloseAllUndoContainer()
		OnBeginUndoRedo()
		' While this is set, AddNewUndoAction ignores calls, including those made by elements
		' during their own Undo or Redo.
		ExecutingUndoRedo = True
		DoUndoRedoCore(modus, executeCount)
		ExecutingUndoRedo = False
		' The list-changed event fires before FinishUndoRedo.
		OnUndoRedoListChanged()
		OnFinishUndoRedo()
	End Sub

	''' <summary>
	''' Undo walks each container's atoms newest first; redo reverses them so the oldest is
	''' replayed first. Steps are counted per element and sent in one batch at the end, so three
	''' undone steps of one element become a single Undo(3).
	''' </summary>
	Private Sub DoUndoRedoCore(modus As Modus, executeCount As Integer)
		Dim sourceStack = If(modus = Modus.Undo, UndoStack, RedoStack)
		Dim targetStack = If(modus = Modus.Undo, RedoStack, UndoStack)
		Dim executePackage As New Dictionary(Of IUndoRedoable, Integer)
		For i As Integer = 0 To executeCount - 1
			Dim currentContainer = sourceStack.Pop
			For Each atom In If(modus = Modus.Undo, currentContainer.Atoms, currentContainer.Atoms.Reverse)
				' A synchronous-sequence atom is a barrier. Everything counted so far is sent
				' first, then this atom alone, so the element never runs ahead of or behind
				' the steps around it.
				If atom.SynchronousSequence Then
					HandleSynchronousSequenceUndoRedo(modus, atom, executePackage)
				Else
					If Not executePackage.ContainsKey(atom.RefElement) Then executePackage.Add(atom.RefElement, 0)
					executePackage(atom.RefElement) += 1
				End If
			Next
			' Containers go onto the other stack in the order they were popped. After undoing
			' A (top) and then B, B lies on top of the redo stack and is redone first.
			targetStack.Push(currentContainer)
		Next
		ExecuteUndoRedo(modus, executePackage)
	End Sub

	Private Shared Sub HandleSynchronousSequenceUndoRedo(modus As Modus, synchronousSequenceAtom As URAtom,
														 executePackage As Dictionary(Of IUndoRedoable, Integer))
		ExecuteUndoRedo(modus, executePackage)
		ExecuteUndoRedo(modus, {New KeyValuePair(Of IUndoRedoable, Integer)(synchronousSequenceAtom.RefElement, 1)})
		executePackage.Clear() 'RefElement ist bereits geschickt, hole den Rest also nach
	End Sub

	Private Shared Sub ExecuteUndoRedo(modus As Modus, elems As IEnumerable(Of KeyValuePair(Of IUndoRedoable, Integer)))
		For Each pair In elems.Where(Function(x) x.Value > 0)
			If modus = Modus.Undo Then
				pair.Key.Undo(pair.Value)
			ElseIf modus = Modus.Redo Then
				pair.Key.Redo(pair.Value)
			End If
		Next
	End Sub

#End Region

#Region "Public UndoRedo-Steuerung"

	''' <summary>
	''' Wird vom Undo-Redo-Manager auf TRUE gestellt, wenn gerade Undo- oder Redo-Events auf die Verlinkten Elemente angewandt werden.
	''' In diesem Status werden neu eingehende Undo-Actions ignoriert.
	''' </summary>
	Private ExecutingUndoRedo As Boolean = False
	Public Property EnableUndoRedo As Boolean = True

#End Region

	Public Sub AddNewUndoAction(item As IUndoRedoable, title As String, Optional properties As UndoItemProperties = UndoItemProperties.None)
		If item Is Nothing Then Throw New ArgumentNullException("item")
		If title Is Nothing Then Throw New ArgumentNullException("title")
		If ExecutingUndoRedo Then Exit Sub
		If Not EnableUndoRedo Then Throw New InvalidOperationException("Die Undo-Action kann nicht hinzugefügt werden, da EnableUndoRedo false ist.")

		OpenUndoContainer()
		With OpenedUndoContainer
			' The hidden state is captured before the atom is added. If adding it makes the
			' container visible, it now counts as a new step, so the redo history is
			' discarded.
			Dim hiddenUndoContainer = OpenedUndoContainerIsHidden
			.Atoms.Push(New URAtom(item, (properties And UndoItemProperties.SynchronousSequence) = UndoItemProperties.SynchronousSequence))
			' Once any item in the open container forbids merging, the container stays
			' unmergeable until it is closed. Closing resets the flag.
			CanIntegrateContainerIntoPrevious = CanIntegrateContainerIntoPrevious AndAlso
												Not MustUseNewUndoContainerForElem(item, properties)
			' The first title given to a container wins.
			If .Title Is Nothing Then .Title = title

			If Not OpenedUndoContainerIsHidden And hiddenUndoContainer Then
				DeleteAllRedoElements(False)
				OnUndoRedoListChanged()
			End If
		End With
		CloseUndoContainer()
	End Sub

	Private Function MustUseNewUndoContainerForElem(item As IUndoRedoable, properties As UndoItemProperties) As Boolean
		' Merging is allowed only if the item asked for it and its element already occurs in
		' the last closed container.
		Return (properties And UndoItemProperties.CanIntegrateInPreviousUndoContainer) <>
			UndoItemProperties.CanIntegrateInPreviousUndoContainer OrElse Not LastClosedContainerContainsRefElement(item)
	End Function

	Public Sub DeleteAllRedoElements()
		DeleteAllRedoElements(True)
	End Sub

	Private Sub DeleteAllRedoElements(sendEvent As Boolean)
		If RedoStack.Count > 0 Then
			' Redo versions are cleared once per distinct element before the steps themselves
			' are dropped.
			For Each elem In RefElementsSet(RedoStack)
				elem.ClearRedoVersions()
			Next
			RedoStack.Clear()
			If sendEvent Then OnUndoRedoListChanged()
		End If
	End Sub

#Region "Undo/Redo-Hauptstacks"

	Private ReadOnly RedoStack As New Stack(Of URContainer)
	Private ReadOnly UndoStack As New Stack(Of URContainer)

	''' <summary>
	''' Entfernt sämtliche anstehenden Undo- und Redo-Schritte. 
	''' Folgende undo/redo-Befehle sind wirkungslos und werden vom UndoManager ignoriert.
	''' </summary>
	Public Sub Clear()
		CloseAllUndoContainer()
		' Elements on both stacks lose all their versions, not just the redo ones.
		For Each entry In RefElementsSet(UndoStack.Concat(RedoStack))
			entry.ClearVersions()
		Next
		RedoStack.Clear()
		UndoStack.Clear()
		OnUndoRedoListChanged()
	End Sub

#End Region

#Region "Sonstiges"

	''' <summary>Überprüft, ob die Einträge in refElements direkt auf eine Markierte Version verweisen</summary>
	''' <param name="categories">Kategorien der Version, die durchsucht werden soll. Leeres Enumerable oder Nothing = Alle Kategorien</param>
	''' <returns>True, wenn alle refElements auf eine Markierte Version verweisen</returns>
	''' <remarks>
	''' Versionsbäume, welche Markierte Versionen beinhalten, zählen nicht! 
	''' Die einzigen Punkte die prüfenswert sind, sind IUndoable.IsMarkedVersion
	''' Versionsmarkierungen einzufügen haben nur bei einem neuen UndoItem, bzw. einer neuen UndoAction einen Sinn
	''' </remarks>
	Public ReadOnly Property IsMarkedVersion(Optional categories As IEnumerable(Of String) = Nothing,
											 Optional excludeCategories As IEnumerable(Of String) = Nothing) As Boolean
		Get
			If categories Is Nothing Then categories = {}
			If excludeCategories Is Nothing Then excludeCategories = {}
			Dim filter As Func(Of IUndoRedoable, Boolean) =
				Function(item As IUndoRedoable) (Not categories.Any OrElse categories.Intersect(item.Categories).Any) _
					AndAlso Not excludeCategories.Intersect(item.Categories).Any
			Dim allConsideredRefElems = New HashSet(Of IUndoRedoable)(RefElementsSet(UndoStack).Where(filter))
			' True only if every considered element is at its marked version and no element
			' marked last time has left the undo stack. An empty undo stack with nothing
			' marked yields True.
			Return allConsideredRefElems.All(Function(elem) elem.IsMarkedVersion) AndAlso
				allConsideredRefElems.IsSupersetOf(MarkedVersionRefElements.Where(filter))
		End Get
	End Property
	''' <summary>Enthält die RefElemente der MarkedVersions der zuletzt gemarkten Serie</summary>
	Private ReadOnly MarkedVersionRefElements As New HashSet(Of IUndoRedoable)

	Public Sub SetMarkedVersion()
		MarkedVersionRefElements.Clear()
		For Each refElem In RefElementsSet(UndoStack)
			MarkedVersionRefElements.Add(refElem)
			refElem.SetMarkedVersion()
		Next
	End Sub

	Public Sub SetMarkedVersion(categories As IEnumerable(Of String))
		' Only marks in the given categories are replaced. Marks in other categories are kept.
		MarkedVersionRefElements.RemoveWhere(Function(item) item.Categories.Intersect(categories).Any)
		For Each refElem In RefElementsSet(UndoStack).Where(Function(item) item.Categories.Intersect(categories).Any)
			MarkedVersionRefElements.Add(refElem)
			refElem.SetMarkedVersion()
		Next
	End Sub

#End Region
#Region "Undo/Redo-Containerverwaltung"

	''' <summary>Die Anzahl der bestehenden offenen Aufrufe auf Open</summary>
	Private UndoContainerCount As Integer = 0

	''' <summary>
	''' True, wenn ein offener UndoContainer existiert
	''' </summary>
	Public ReadOnly Property UndoContainerIsOpen As Boolean
		Get
			Return UndoContainerCount > 0
		End Get
	End Property

	''' <summary>
	''' Liefert die UndoContainer, der aktuell zum Einfügen von Atom-Elementen geöffnet ist
	''' </summary>
	Private ReadOnly Property OpenedUndoContainer As URContainer
		<DebuggerStepThrough()>
		Get
			' The open container is always the top of UndoStack.
			If UndoContainerIsOpen Then
				Try
					Return UndoStack.Peek
				Catch ex As InvalidOperationException
					Throw New InvalidOperationException("Inkonsistenz im UndoStack: es ist ein UndoContainer offen, " _
														& "doch dieser befindet sich nicht an erster Position im Stack.", ex)
				Catch ex As InvalidCastException
					Throw New InvalidOperationException("Inkonsistenz im UndoStack: es ist ein UndoContainer offen, " _
														& "doch dieser befindet sich nicht an erster Position im Stack.", ex)
				End Try
			Else
				Return Nothing
			End If
		End Get
	End Property

	Private ReadOnly Property OpenedUndoContainerIsHidden As Boolean
		<DebuggerStepThrough()>
		Get
			Return UndoContainerIsOpen AndAlso (OpenedUndoContainer.Atoms.Count = 0 OrElse OpenedUndoContainer.Title Is Nothing OrElse
												CanIntegrateContainerIntoPrevious)
		End Get
	End Property

	Private _CanIntegrateContainerIntoPrevious As Boolean = True

	''' <summary>
	''' Gibt an, ob der aktuell offene Container mit dem vorhergehenden Container sinnvoll zusammengefasst werden kann.
	''' </summary>
	''' <remarks>
	''' Soll vorwiegend bei automatischen Vorgängen stillschweigend eingegliedert werden können. 
	''' Manuell-Manuell sollen generell immer neue Container sein.
	''' Manuell-Automatisch ebenso.
	''' Automatisch-Automatisch nur wenn CanIntegrateContainerIntoPrevious=True
	''' </remarks>
	Private Property CanIntegrateContainerIntoPrevious As Boolean
		Get
			' A merge needs a closed container to merge into. With no container open, one
			' entry on the stack is enough. With one open, the stack needs at least two
			' entries, because the open container is on top.
			Return _CanIntegrateContainerIntoPrevious And (Not UndoContainerIsOpen And UndoStack.Count >= 1 Or UndoStack.Count >= 2)
		End Get
		Set(value As Boolean)
			_CanIntegrateContainerIntoPrevious = value
		End Set
	End Property

	Private Sub IntegrateAtomsInLastContainerInStack(atomsToIntegrate As URContainer)
		Dim lastContainerInStack = UndoStack.Peek()
		If lastContainerInStack Is atomsToIntegrate Then Throw New ArgumentException("Die Atome können nicht verschoben werden, " _
			& "da der Quell-UndoContainer dem Ziel-UndoContainer entspricht", "atomsToIntegrate")
		For Each atom In atomsToIntegrate.Atoms.Reverse
			lastContainerInStack.Atoms.Push(atom)
		Next
	End Sub
	''' <summary>
	''' Öffnet einen neuen Undo-Container. Nach beendigung von Einfügeoperationen ist die Routine CloseUndoContainer aufzurufen.
	''' </summary>
	''' <remarks>Mehrmalige Aufrufe dieser Methode sind ohne Auswirkungen, solange nicht CloseUndoContainer aufgerufen wurde.</remarks>
	Public Sub OpenUndoContainer(Optional title As String = Nothing)
		UndoContainerCount += 1
		If UndoContainerCount = 1 Then
			UndoStack.Push(New URContainer(title))
		Else
			If OpenedUndoContainer.Title Is Nothing Then OpenedUndoContainer.Title = title
		End If
	End Sub

	Public Sub CloseUndoContainer()
		CloseUndoContainer(False)
	End Sub

	Public Sub CloseUndoContainer(sealed As Boolean)
		If UndoContainerIsOpen Then
			' Only the outermost close finishes the container. Inner closes only lower the
			' nesting count.
			If UndoContainerCount = 1 Then
				Dim roc = OpenedUndoContainer
				Dim canIntegrate As Boolean = CanIntegrateContainerIntoPrevious
				If roc.Atoms.Count > 0 And roc.Title Is Nothing Then _
					Throw New InvalidProgramException("Es wurde kein Titel für den Container definiert.")

				' An empty container is dropped. A mergeable one is removed so that its atoms
				' can be moved onto the container beneath it.
				If roc.Atoms.Count = 0 OrElse canIntegrate Then _
					UndoStack.Pop()

				If canIntegrate Then IntegrateAtomsInLastContainerInStack(roc)
				' After a merge, the container that received the atoms is the one compressed.
				If roc.Atoms.Any Then CompressUndoContainer(UndoStack.Peek)

				CanIntegrateContainerIntoPrevious = True
			End If
			UndoContainerCount -= 1
		End If
	End Sub

	''' <summary>
	''' Entfernt bereits bei Close aufeinanderfolgende identische Versionen für je eine Ref-Element
	''' </summary>
	Private Shared Sub CompressUndoContainer(container As URContainer)
		' The atoms are split into runs at each synchronous-sequence atom. Versions are only
		' collapsed within a run, and the sequence atom itself is never dropped.
		Dim atomContainerElements As New List(Of List(Of URAtom))
		Dim currentElems As New List(Of URAtom)
		For Each elem In container.Atoms
			If elem.SynchronousSequence Then
				atomContainerElements.Add(currentElems)
				currentElems = New List(Of URAtom)
			Else
				currentElems.Add(elem)
			End If
		Next
		atomContainerElements.Add(currentElems)

		For Each atomList In atomContainerElements
			For Each elem In atomList.GroupBy(Function(x) x.RefElement).Where(Function(x) x.Count > 1)

				Dim refElem = elem.Key

				' Only the first and last atom of a group are kept. With four atoms of one
				' element in a run, the middle two are marked unused.
				Dim toDeleteVersion = elem.Skip(1).SkipLast(1).ToArray

				If toDeleteVersion.Any Then
					' The indices count every atom of this element in the whole container,
					' newest first. They are not limited to this run.
					Dim versionsToDelete = container.Atoms.Where(Function(x) x.RefElement Is refElem).
						ToList() '-> aktualisiert den atoms-Stack: nur relevante elemente
					refElem.MarkVersionsAsUnused(toDeleteVersion.Select(Function(x) versionsToDelete.IndexOf(x)).ToArray)
				End If
			Next
		Next
	End Sub

	Private Sub CloseAllUndoContainer()
		' The nesting is collapsed so that one close finishes the container whatever its
		' depth. With nothing open, the close is a no-op.
		If UndoContainerCount > 0 Then UndoContainerCount = 1
		CloseUndoContainer()
	End Sub

#End Region

	Public ReadOnly Property UndoTitles As IEnumerable(Of String)
		Get
			' A hidden open container is on top of the stack and gets no title of its own, so
			' it is skipped.
			Return selectTitle(UndoStack).Skip(If(OpenedUndoContainerIsHidden, 1, 0))
		End Get
	End Property
	Public ReadOnly Property RedoTitles As IEnumerable(Of String)
		Get
			Return selectTitle(RedoStack)
		End Get
	End Property

	''' <summary>
	''' Überprüft, ob das Refelement RefElement im letzten abgeschlossenen Undocontainer vorkommt
	''' </summary>
	''' <param name="refElement">Das zu überprüfende Element</param>
	''' <returns>
	'''   <c>true</c> if [last closed container contains reference element] [the specified reference element]; otherwise, <c>false</c>.
	''' </returns>
	Private Function LastClosedContainerContainsRefElement(refElement As IUndoRedoable) As Boolean
		If UndoStack.Count > 0 Then
			Dim container As URContainer
			If UndoContainerIsOpen Then
				container = UndoStack.ElementAt(1)
			Else
				container = UndoStack.Peek
			End If
			Return AtomicElems({container}).Any(Function(atomElem) atomElem.RefElement Is refElement)
		End If
		Return False
	End Function

	<DebuggerDisplay("Container {Title}, Atoms: {Atoms.Count}")>
	<DebuggerStepThrough()>
	Private NotInheritable Class URContainer
		Private ReadOnly _Items As Stack(Of URAtom)

		Public Sub New()
			_Items = New Stack(Of URAtom)
			Title = Nothing
		End Sub

		Public Sub New(title As String)
			Me.New()
			Me.Title = title
		End Sub

		Public ReadOnly Property Atoms As Stack(Of URAtom)
			Get
				Return _Items
			End Get
		End Property
		Public Property Title As String
	End Class

	Private Shared Function selectTitle(source As IEnumerable(Of URContainer)) As IEnumerable(Of String)
		Return source.Select(Function(elem) If(elem.Title Is Nothing, "(Kein Titel festgelegt)", elem.Title))
	End Function
	''' <summary>
	''' Ein Atom ist Teil eines Undo/Redo-Containers und verweist auf einen Variablen-Eintrag (OldReference)
	''' </summary>
	<DebuggerDisplay("Atom SynchronousSequence: {SynchronousSequence}, Ref = {RefElement}, Hash={HashCode}")>
	<DebuggerStepThrough()>
	Private NotInheritable Class URAtom

		Public Sub New(refElement As IUndoRedoable, synchronousSequence As Boolean)
			If refElement Is Nothing Then Throw New ArgumentException(
				"Refelement darf nicht Nothing sein. Verwende UndoRedoContainerElement, " _
				& "wenn dieses Element einen Container darstellen soll.")
			_RefElement = refElement
			_SynchronousSequence = synchronousSequence
		End Sub

		Public ReadOnly Property RefElement As IUndoRedoable
		Public ReadOnly Property SynchronousSequence As Boolean
		Private ReadOnly Property HashCode As Integer
			Get
				Return GetHashCode()
			End Get
		End Property
	End Class
	''' <summary>Ein sequentieller Enumerator der alle Elemente des übergebenen Stacks durchläuft. Dabei wird zuerst alles im ersten Container durchlaufen, dann alles im zweiten, etc.</summary>
	Private Shared Iterator Function AtomicElems(source As IEnumerable(Of URContainer), Optional reverseSubElems As Boolean = False) As IEnumerable(Of URAtom)
		For Each container In source
			For Each atom In If(reverseSubElems, container.Atoms.Reverse, container.Atoms)
				Yield atom
			Next
		Next
	End Function

	''' <summary>
	''' Yields each element once, in the order it is first met, newest container first.
	''' </summary>
	Private Shared Iterator Function RefElementsSet(source As IEnumerable(Of URContainer)) As IEnumerable(Of IUndoRedoable)
		Dim dic As New HashSet(Of IUndoRedoable)
		For Each atom In AtomicElems(source)
			Dim refElement = atom.RefElement
			If Not dic.Contains(refElement) Then
				Yield refElement
				dic.Add(refElement)
			End If
		Next
	End Function

#Region "Events"

	Public Event BeginUndoRedo As EventHandler(Of EventArgs)
	Public Event FinishUndoRedo As EventHandler(Of EventArgs)
	Public Event UndoRedoListChanged As EventHandler(Of EventArgs)

	Private Sub OnBeginUndoRedo()
		RaiseEvent BeginUndoRedo(Me, New EventArgs)
	End Sub

	Private Sub OnFinishUndoRedo()
		RaiseEvent FinishUndoRedo(Me, New EventArgs)
	End Sub

	Private Sub OnUndoRedoListChanged()
		RaiseEvent UndoRedoListChanged(Me, New EventArgs)
	End Sub

#End Region

End Class
