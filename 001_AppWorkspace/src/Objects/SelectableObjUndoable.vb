Option Explicit On
Option Infer Off

Imports AppWorkspace.Objects
Imports UndoRedo

Namespace Objects
    ''' <summary>
    ''' Each instance owns its own UndoRedo helper. A mouse or key gesture opens one undo container
    ''' on the way down and closes it on the way up, so everything changed during the gesture undoes
    ''' as one step.
    ''' </summary>
    Public MustInherit Class SelectableObjUndoable
        Inherits SelectableObject
        Implements IUndoRedoInitializable
        Implements AppWorkspace.ILoadSaveableItem
        Implements System.ICloneable

        'X zeigt an, ob Änderung über Undo-Container schon protokolliert wird
        'True = Undo-Container ist geöffnet
        'False = Undo-Container ist geschlossen
        'Note: Nichtöffentlich, damit der Wert nicht von außen manipuliert werden kann
        Private openedUndoContainerByMouseEvent As Boolean = False
        ''' <summary>
        ''' Separate flags make sure a container is closed only by the same kind of event that
        ''' opened it. If a container was already open at the down event, both flags stay False and
        ''' these handlers leave it open.
        ''' </summary>
        Private openedUndoContainerByKeyEvent As Boolean = False

        'Note: Jedes selectableControl erhält einen eigenen UndoRedo-Helper -> dessen alleiniger Lebensraum ist dieses Objekt / Control.
        ReadOnly Property URHelper As UndoRedo.UndoRedoClientHelper = UndoRedo.UndoRedoClientHelper.CreateInstance()

        'Client Methode zur Beachtung des Mengen-Addon
        Protected URItemRotate As IUndoItem(Of Single)

        Private UsedUndoRedoManager As UndoRedo.UndoRedoManager

        Public Overrides Property Owner As AppWorkspacePage
            Get
                Return MyBase.Owner
            End Get
            Set(Page As AppWorkspacePage)
                ' Moving to another page (or off the page, as a cut does) while a mouse- or
                ' key-opened container is open closes that container before the new owner is set.
                If ((Page IsNot Owner) AndAlso UndoContainerIsOpen) And (openedUndoContainerByMouseEvent Or openedUndoContainerByKeyEvent) Then
                    CloseUndoContainer()
                    openedUndoContainerByMouseEvent = False
                    openedUndoContainerByKeyEvent = False
                End If
                MyBase.Owner = Page
            End Set
        End Property
        Protected Sub New(ImpulsRedraw As Boolean)
            MyBase.New(ImpulsRedraw)
        End Sub

        Protected Overrides Overloads Sub Dispose(disposing As Boolean)
            Call URHelper.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Property Selected() As Boolean
            Get
                Return MyBase.Selected
            End Get
            Set(value As Boolean)
                ' Compared before the base setter runs, because afterwards Selected already equals
                ' value.
                Dim changes As Boolean = Not (value = Me.Selected)
                MyBase.Selected = value
                ' Only a change from selected to unselected cuts the running entry. Setting False
                ' again does nothing.
                If changes AndAlso Not value Then Me.CutAutoSyncLostSelection()
            End Set
        End Property

        Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
            ' Clone is an XML round trip, so only what SaveToXml writes is copied. The concrete
            ' type needs a public parameterless constructor for Activator.CreateInstance.
            Dim tmpstr As New SerXMLFileFormat("XML.SelectabelObjUndoable.Clone", "1.5", "SelectabebleObjUndoable")
            Call Me.SaveToXml(tmpstr)
            Dim ReturnObject As SelectableObjUndoable = DirectCast(Activator.CreateInstance(Me.GetType), SelectableObjUndoable)
            Call ReturnObject.LoadFromXml(tmpstr)
            Return ReturnObject
        End Function

        Protected Overrides Sub Object_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            ' With key repeat, KeyDown fires again and again, but only the first call opens the
            ' container.
            If Not UndoContainerIsOpen Then OpenUndoContainer() : openedUndoContainerByKeyEvent = True
            MyBase.Object_KeyDown(sender, e)
        End Sub

        Protected Overrides Sub Object_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)

            MyBase.Object_KeyUp(sender, e)
            ' Releasing Shift, Ctrl or Alt (Keys.Menu) keeps the container open. A held modifier
            ' plus several keys therefore stays one step until a non-modifier key is released.
            Dim skipContainerClose As Boolean = (e.KeyCode = Windows.Forms.Keys.ShiftKey OrElse e.KeyCode = Windows.Forms.Keys.ControlKey OrElse e.KeyCode = Keys.Menu)
            If Not skipContainerClose AndAlso UndoContainerIsOpen AndAlso openedUndoContainerByKeyEvent Then CloseUndoContainer() : openedUndoContainerByKeyEvent = False

            ' Runs on every key up, including modifier keys.
            Call Me.CutAutoSyncMouseUp()
        End Sub

        Protected Overrides Sub Object_MouseDown(sender As Object, e As CooperatedObjMouseEventArgs)

            If Not UndoContainerIsOpen Then OpenUndoContainer() : openedUndoContainerByMouseEvent = True
            MyBase.Object_MouseDown(sender, e)
        End Sub
        Protected Overrides Sub Object_MouseUp(sender As Object, e As CooperatedObjMouseEventArgs)
            ' The container is closed before the base handler runs, so changes made by the base
            ' MouseUp are outside this gesture's container.
            If UndoContainerIsOpen AndAlso openedUndoContainerByMouseEvent Then CloseUndoContainer() : openedUndoContainerByMouseEvent = False
            Call Me.CutAutoSyncMouseUp()
            MyBase.Object_MouseUp(sender, e)
        End Sub

        Public Overridable Overloads Sub LoadFromXml(Source As SerXMLFileFormat) Implements ILoadSaveableItem.LoadFromXml
            With Source
                ' Loading runs in Reset mode and always ends in Inactive, whatever mode was set
                ' before.
                URHelper.Mode = UndoRedo.URHelperMode.Reset
                Call LoadFromXMLInternal(Source)
                URHelper.Mode = UndoRedo.URHelperMode.Inactive
            End With
        End Sub

        Public Overridable Overloads Sub SaveToXml(Target As SerXMLFileFormat) Implements ILoadSaveableItem.SaveToXml
            With Target
                ' Only the short type name is written, without namespace.
                .SetString("Type", Me.GetType.Name)
                Call SaveToXmlInternal(Target)
            End With
        End Sub

        ''' <summary>
        ''' Every key read here must be written by SaveToXmlInternal. An override adding keys has to
        ''' add them on both sides.
        ''' </summary>
        Public Overridable Overloads Sub LoadFromXMLInternal(Source As SerXMLFileFormat)
            With Source
                RotatePoint = .GetPointF(DiffInfoKey_RotatePoint)
                Angle = .GetSingle(DiffInfoKey_Angle)
                AllowRotation = .GetBoolean(NameOf(AllowRotation))

                'Note: Bei gruppierten oder in einem Container liegenden SelObj wird der Drawlevel durch LayerContainer-Objekt gesetzt
                If Owner Is Nothing Then DrawLevel = .GetInteger(NameOf(DrawLevel))
                TabIndex = .GetInteger(NameOf(TabIndex))
            End With
        End Sub
        Public Overridable Overloads Sub SaveToXmlInternal(Target As SerXMLFileFormat)
            With Target
                .SetPointF(DiffInfoKey_RotatePoint, RotatePoint)
                .SetSingle(DiffInfoKey_Angle, Angle)

                .SetBoolean(NameOf(AllowRotation), AllowRotation)

                ' Always saved, but on load it is applied only when the object has no Owner.
                .SetInteger(NameOf(DrawLevel), DrawLevel)

                .SetInteger(NameOf(TabIndex), TabIndex)
            End With
        End Sub

        ''' <summary>
        ''' <para>Check if item was changed and if so, passes this information into UndoRedo-System</para>
        ''' <para>Item is only checked if UndoContainer is inactive</para>
        ''' </summary>
        Protected Overridable Function CheckForChanges(Of T)(URitem As IUndoItem(Of T), value As T, Optional alternateTitle As String = Nothing) As Boolean
            Return URHelper.CheckForChanges(Of T)(URitem, value, alternateTitle)

        End Function

        ''' <summary>
        ''' Cut current UndoRedoEntry on lost of selection
        ''' </summary>
        Protected Overridable Sub CutAutoSyncLostSelection()
        End Sub

        ''' <summary>
        ''' <para>Set the UndoRedo-Capabilities</para>
        ''' </summary>
        ''' <param name="manager">UndoRedoManager (may not be NULL)</param>
        ''' <exception cref="InvalidOperationException">UndoRedoManager already initialized</exception>
        Protected Sub InitializeUndoRedo(manager As UndoRedo.UndoRedoManager)
            If manager Is Nothing Then Throw New ArgumentNullException(NameOf(manager)) 'Note: UndoRedo-Control not present or initialized
            ' InitializeUndoRedoInternal runs only while the helper has no manager. A second call
            ' with the same manager does nothing, so handlers are not added twice.
            If URHelper.UndoRedoManager Is Nothing Then
                'Undo is not yet initialized
                _URHelper = UndoRedo.UndoRedoClientHelper.CreateInstance(manager)
                Call InitializeUndoRedoInternal()
            ElseIf URHelper.UndoRedoManager Is manager Then
                'Silence!
            Else
                'Note There's a new UR-Manager. Not supported!
                Throw New InvalidOperationException("UndoRedo wurde bereits mit einem anderen Manager initialisiert")
            End If
        End Sub
        Private Sub InterfaceInitializeUndoRedo(managerB As UndoRedo.UndoRedoManager) Implements IUndoRedoInitializable.InitializeUndoRedo
            Call InitializeUndoRedo(managerB)
        End Sub
        Protected Overridable Sub InitializeUndoRedoInternal()
            ' Until InitializeUndoRedo has run, URItemRotate is Nothing, and CutAutoSyncMouseUp,
            ' called from the key-up and mouse-up handlers, would fail. The lambda writes undone
            ' or redone values back into Angle.
            URItemRotate = URHelper.CreateURProperty(Angle,
                                         "Objekt drehen",
                                         Sub(newVal)
                                             Angle = newVal
                                         End Sub)
            'X entsprechend Neue Drehung auslesen und DI auslösen
            AddHandler CoreData.AngleChanged, Sub() CheckForChanges(URItemRotate, Angle)
        End Sub

        ''' <summary>
        ''' Cut current UndoRedoEntry on mouse up
        ''' </summary>
        Protected Overridable Sub CutAutoSyncMouseUp()
            URItemRotate.CutAutoSyncValue()
        End Sub

        ''' <summary>
        ''' Reads the helper's state, so it is also True for a container opened elsewhere.
        ''' </summary>
        Protected ReadOnly Property UndoContainerIsOpen As Boolean
            Get
                Return URHelper.UndoContainerIsOpen
            End Get
        End Property
        Protected Sub OpenUndoContainer(Optional containerTitle As String = Nothing)
            URHelper.OpenUndoContainer(containerTitle)
        End Sub
        Protected Sub CloseUndoContainer()
            URHelper.CloseUndoContainer()
        End Sub


    End Class
End Namespace
