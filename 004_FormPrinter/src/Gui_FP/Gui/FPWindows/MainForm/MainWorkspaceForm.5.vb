' Handles several parts of the main editing window: hiding the data-connection mapping tab, the
' database record bar, the ribbon's edit actions and the custom-drawn property group panels. It
' also covers the toolbox list of new elements, dropping toolbox entries or image files onto the
' workspace, and switching between the cursor, split and merge tools. A toolbox entry reaches the
' page either by dragging it from LB_newElement onto AWS_Main, or by clicking it and then pressing
' the mouse on the workspace. Both paths end in DragDropElementInternal. NewElementSelItem and
' NewElementByClick hold the shared state between the list events and the workspace events.
' BeginUpdateFLP must run before EndUpdateFLP, because only the first call stores the panel's
' original position.
Imports System.ComponentModel
Imports System.Threading
Imports AppWorkspace
Imports AppWorkspace.AppWorkspace
Imports AppWorkspace.AppWorkspace.Filehandling
Imports FormPrinter.Gui_FP.Gui.Theme
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.Utils
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports FormPrinter.App.Common.Interfaces
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.DesignSupport
Imports FormPrinter.Gui_FP.Gui.SelControls.DataObjects
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils.DPI
Imports FormPrinter.App.Common.Utils.TaskUtils
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Gui.DLLConnect
Imports FormPrinter.Gui_FP.Gui.Theme.Global
Imports Utils = FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.FPWindows.MainForm
    'Regionen:

    'Datenbankverbündungen
    'Hauptmenüleiste
    'Panelinhalte
    'Neue Eigenschaften
    'Drucke
    Partial Public NotInheritable Class MainWorkspaceForm
        Inherits Form
        Implements IDataConnectMappingTab


#Region "Datenbankverbindungen"
        ''' <summary>
        ''' Runs when the mapping tab is hidden: it resets the active flag, refreshes the dependent
        ''' controls and drops the setup file data held for the tab.
        ''' </summary>
        Private Sub IDataConnectMappingTab_TabHide() Implements IDataConnectMappingTab.HideTab
            dataConenctMappingTabActive = False
            UpdateControlDependingFunctionality()
            _dataConnectSetupFileData = Nothing
            ' The data-connection mode is cleared when the mapping tab closes, and the left bar
            ' returns to the form editor.
            Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation) = False
            PGH_LeftBar.DisplayPanel = P_EditFormular
        End Sub

        ''' <summary>
        ''' Each handler is attached as a lambda, so it cannot be detached later, and every call
        ''' attaches one more set of handlers. A RecordChanged event from the view model redraws the
        ''' current record.
        ''' </summary>
        Private Sub Register_DatabaseConnection()
            AddHandler B_DatabaseSearch.Click, Sub() SearchIntoDatabase()
            AddHandler B_DatabaseNewRecord.Click, Sub() NewDatabaseRecord()
            AddHandler B_DatabaseSave.Click, Sub() SaveDatabseRecord()
            AddHandler TSM_DB_DeleteRecord.Click, Sub() DeleteCurrentRecord()
            AddHandler _databaseViewModel.RecordChanged, Sub() DisplayNewDatabaseRecord()
        End Sub

        ''' <summary>
        ''' The button's Location is relative to SP_Database. Adding the panel's location gives form
        ''' client coordinates, and adding the height puts the menu under the button. For example, a
        ''' button at (10,5) and 24 px high, in a panel at (200,40), opens the menu at client point
        ''' (210,69) before conversion to screen coordinates.
        ''' </summary>
        Private Sub B_DatensatzMoreManipulations_Click(sender As Object, e As EventArgs) Handles B_DatensatzMoreManipulations.Click
            CMS_DB_Options.Show(PointToScreen(B_DatensatzMoreManipulations.Location + New Size(SP_Database.Location) + New Size(0, B_DatensatzMoreManipulations.Height)))
        End Sub

        ''' <summary>
        ''' Only the new value is used. The view model takes the new connection, then the database
        ''' bar and title are refreshed for the currently open form.
        ''' </summary>
        Private Sub DatabaseConnectionChanged(oldValue As DatabaseProperties, newValue As DatabaseProperties)
            _databaseViewModel.SetConnection(newValue)
            UpdateDatabaseDependingApperance(Context.Formular)
        End Sub

        ''' <summary>
        ''' The menu entry only needs an open form. The record bar also needs a configured
        ''' connection and must not be in relation-mapping mode. AndAlso stops the chain before
        ''' DatabaseProperties is read when no form is open.
        ''' </summary>
        Private Sub UpdateDatabaseDependingApperance(formular As FormularProject)
            TSM_Datenbankanbindung.Enabled = formular IsNot Nothing
            SP_Database.Visible = formular IsNot Nothing AndAlso formular.DatabaseProperties.HasDatabaseConnection AndAlso Not Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation)
            UpdateTitle()
        End Sub

#End Region

#Region "Hauptmenüleiste"
        ''' <summary>
        ''' Tool buttons react on MouseDown rather than Click, so the tool changes as soon as the
        ''' button is pressed. The two-tab group panel tracks hover and selection itself through the
        ''' mouse handlers wired below.
        ''' </summary>
        Private Sub Register_EditStrip()
            AddHandler RMB_Format.Click, Sub() SelPage_ChangeFormat()
            AddHandler RMB_Formularschablone.Click, Sub() SelPage_ChangeSchablone()
            AddHandler RMB_PrintOptions.Click, Sub() ShowDruckoptionen()
            AddHandler RMB_Font.Click, Sub() ShowSelControlsFontDialog()
            AddHandler RMB_ForeColor.Click, Sub() ShowSelControlsForeColorDialog()
            AddHandler RMB_AlignLeft.Click, Sub() LeftAlignSelControls()
            AddHandler RMB_AlignCenter.Click, Sub() CenterAlignSelControls()
            AddHandler RMB_AlignRight.Click, Sub() RightAlignSelControls()
            AddHandler RMB_RotateLeft.Click, Sub() RotateSelControlsLeft()
            AddHandler RMB_RotateRight.Click, Sub() RotateSelControlsRight()
            AddHandler RMB_SuggestedValues.Click, Sub() ShowSuggestedValuesDialog()
            AddHandler GP_FormularProperties.DrawGroup, AddressOf DrawGroupPanel
            AddHandler GP_NewElementAutoDetection.DrawGroup, AddressOf DrawNewElementAutoDetectionPanel
            AddHandler GP_ElementProperties.DrawGroup, AddressOf DrawGroupPanel

            'Maus über Tabs positionieren und verlassen
            AddHandler GP_NewElementAutoDetection.MouseMove, Sub(sender, e) UpdateGB_NE_HoverTab(e.Location)
            ' On leave, the hover state is recomputed from the real pointer position converted to
            ' panel coordinates, so a pointer outside both tab rectangles clears the hover
            ' highlight.
            AddHandler GP_NewElementAutoDetection.MouseLeave, Sub(sender, e) UpdateGB_NE_HoverTab(GP_NewElementAutoDetection.PointToClient(MousePosition))

            'Tab anklicken
            AddHandler GP_NewElementAutoDetection.MouseDown,
                Sub(sender, e)
                    ' The hover tab is updated first, so a press without a preceding MouseMove
                    ' still finds the tab under the pointer. A press outside both tabs leaves the
                    ' selected tab unchanged.
                    If e.Button = MouseButtons.Left Then
                        UpdateGB_NE_HoverTab(e.Location)
                        If Not GP_NE_HoverTab = NEAT_Tab.None Then GP_NE_SelectedTab = GP_NE_HoverTab
                    End If
                End Sub


            'Werkzeuge Auswahl
            AddHandler RMB_CursorTool.MouseDown, Sub() SelectCursor()
            AddHandler RMB_SeperatorTool.MouseDown, Sub() SelectSplit()
            AddHandler RMB_MergeTool.MouseDown, Sub() SelectMerge()

            'Tooltips
            Dim createTooltip As Action(Of Control, String, String) =
                    Sub(target, title, caption)
                        ' ToolTipTitle belongs to a ToolTip component, not to a single control, so
                        ' each control gets its own instance to carry its own title. The timing
                        ' and icon are copied from TT_Info so all three tooltips behave alike.
                        Dim tT As New ToolTip

                        With TT_Info
                            tT.AutomaticDelay = .AutomaticDelay
                            tT.AutoPopDelay = .AutoPopDelay
                            tT.InitialDelay = .InitialDelay
                            tT.ReshowDelay = .ReshowDelay
                            tT.ToolTipIcon = .ToolTipIcon

                            tT.ToolTipTitle = title
                        End With

                        tT.SetToolTip(target, caption)
                    End Sub
            createTooltip(RMB_CursorTool, "Zeiger (Strg+1)",
                                  "Elemente auswählen, verschieben" & vbNewLine &
                                  "und Größe von Elementen ändern.")
            createTooltip(RMB_SeperatorTool, "Teilen (Strg+2)",
                                  "Teilt Textfelder in zwei Hälften." & vbNewLine &
                                  "Klicken Sie nach Auswahl dieses Tools auf" & vbNewLine &
                                  "die Stelle im Textfeld, an der es geteilt werden soll.")
            createTooltip(RMB_MergeTool, "Verbinden (Strg+3)",
                                  "Verschmilzt mehrere Textfelder auf einer Höhe mit einander." & vbNewLine &
                                  "Ziehen Sie die Maus nach Auswahl dieses Tools bei gedrückter Maustaste" & vbNewLine &
                                  "vom ersten zum letzten zu verschmelzendem Textfeld oder Kontrollkästchen.")
        End Sub

        ''' <summary>
        ''' The steps are ordered: the whole surface is cleared, then the title background is
        ''' filled, then the text is rendered on top, and then the footer is filled. Rendering the
        ''' text before the title fill would hide it. Both brushes are disposed after use.
        ''' </summary>
        Private Shared Sub DrawGroupPanel(sender As Object, e As GroupPanelDrawEventArgs)
            With e.Graphics
                .Clear(Style.CurrentStyle.LeftPanelBg)
                Using bb As Brush = Style.CurrentStyle.GroupPanelTitleBrush(e.TitleRectangle)
                    .FillRectangle(bb, e.TitleRectangle)
                End Using
                e.RenderText()
                Using footerBrush As New SolidBrush(Style.CurrentStyle.GroupPanelFooterBg)
                    .FillRectangle(footerBrush, e.FooterRectangle)
                End Using
            End With
        End Sub

#Region "Fensterkontollfeld neue Elemente/Auto-Erkennung"

        ''' <summary>
        ''' The first tab runs from x = 0 to 2 px left of the second tab, so the two rectangles
        ''' never overlap. Its right edge follows the DPI scaling of the second tab.
        ''' </summary>
        Private ReadOnly Property GP_NE_Tab1 As Rectangle
            Get
                Return Rectangle.FromLTRB(0, 3, GP_NE_Tab2.Left - 2, GP_NewElementAutoDetection.TitleRectangle.Bottom)
            End Get
        End Property

        Private ReadOnly Property GP_NE_Tab2 As Rectangle
            Get
                ' The second tab starts at 74 px scaled by the Windows X factor, so at 150 % it
                ' starts at 111 and the first tab ends at 109. Its right edge moves in by 4 px
                ' while the edit panel shows no vertical scrollbar.
                Return Rectangle.FromLTRB(74 * SystemUtils.WindowsScaleFactor.X, 3, If(P_EditFormular.VerticalScroll.Visible, GP_NewElementAutoDetection.TitleRectangle.Right, GP_NewElementAutoDetection.TitleRectangle.Right - 4), GP_NewElementAutoDetection.TitleRectangle.Bottom)
            End Get
        End Property

        ''' <summary>
        ''' The selected tab is not stored. It is read back from whether the new-element list is
        ''' visible, so the getter never returns None. The setter swaps the visibility of the list
        ''' and the recognition panel, then repaints the tab strip.
        ''' </summary>
        Private Property GP_NE_SelectedTab As NEAT_Tab
            Get
                If LB_newElement.Visible Then Return NEAT_Tab.NewElement
                Return NEAT_Tab.AutoDetection
            End Get
            Set(value As NEAT_Tab)
                If value = GP_NE_SelectedTab Then Return
                LB_newElement.Visible = value = NEAT_Tab.NewElement
                P_AutoRecognition.Visible = value = NEAT_Tab.AutoDetection
                GP_NewElementAutoDetection.Invalidate()

                'Tool auf Cursor setzen, da Datepicker/Checkbox-button sonst Auswahl überschreibt
                If value = NEAT_Tab.NewElement Then SelectedTool = Tool.Cursor
            End Set
        End Property

        ''' <summary>
        ''' A repaint is requested only when the hovered tab actually changes, so mouse moves inside
        ''' the same tab cause no redraws.
        ''' </summary>
        Private Property GP_NE_HoverTab As NEAT_Tab
            Get
                Return _GP_NE_HoverTab
            End Get
            Set(value As NEAT_Tab)
                If value = GP_NE_HoverTab Then Return
                _GP_NE_HoverTab = value
                GP_NewElementAutoDetection.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' A point in the 2 px gap between the tabs, or outside the title area, maps to None. At
        ''' 100 % scaling, x = 73 lies in neither tab.
        ''' </summary>
        Private Sub UpdateGB_NE_HoverTab(pos As Point)
            If GP_NE_Tab1.Contains(pos) Then
                GP_NE_HoverTab = NEAT_Tab.NewElement
            ElseIf GP_NE_Tab2.Contains(pos) Then
                GP_NE_HoverTab = NEAT_Tab.AutoDetection
            Else
                GP_NE_HoverTab = NEAT_Tab.None
            End If
        End Sub

        ''' <summary>
        ''' The hover fill is drawn before the active fill, so a tab that is both hovered and
        ''' selected shows the active colour. The panel's Text must hold the two captions separated
        ''' by '|': for example "A|B" puts A on the first tab and B on the second, and text(1) needs
        ''' that separator to exist.
        ''' </summary>
        Private Sub DrawNewElementAutoDetectionPanel(sender As Object, e As GroupPanelDrawEventArgs)
            With e.Graphics
                Dim r As GroupPanel = GP_NewElementAutoDetection
                .Clear(Style.CurrentStyle.LeftPanelBg)
                Using bb As Brush = Style.CurrentStyle.GroupPanelTitleBrush(e.TitleRectangle)
                    .FillRectangle(bb, e.TitleRectangle)
                End Using
                Dim tab1 = GP_NE_Tab1
                Dim tab2 = GP_NE_Tab2
                'Hintergrund der Tabs zeichnen
                If GP_NE_HoverTab = NEAT_Tab.NewElement Then
                    .FillRectangle(Style.CurrentStyle.HoverTabBrush, tab1)
                ElseIf GP_NE_HoverTab = NEAT_Tab.AutoDetection Then
                    .FillRectangle(Style.CurrentStyle.HoverTabBrush, tab2)
                End If
                Dim fillTab As Action(Of Rectangle) = Sub(r2) .FillRectangle(Style.CurrentStyle.ActiveTabBrush, r2)
                If GP_NE_SelectedTab = NEAT_Tab.NewElement Then
                    fillTab(tab1)
                ElseIf GP_NE_SelectedTab = NEAT_Tab.AutoDetection Then
                    fillTab(tab2)
                End If
                Dim text = r.Text.Split("|"c)
                ' The captions are inset 8 px (first tab) or 5 px (second tab) on the left and 3
                ' px on the right. They are kept to one line and end in an ellipsis when the tab
                ' is too narrow.
                TextRenderer.DrawText(e.Graphics, text(0), r.Font, Rectangle.FromLTRB(tab1.Left + 8, tab1.Top, tab1.Right - 3, tab1.Bottom), r.ForeColor, TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter)
                TextRenderer.DrawText(e.Graphics, text(1), r.Font, Rectangle.FromLTRB(tab2.Left + 5, tab2.Top, tab2.Right - 3, tab2.Bottom), r.ForeColor, TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter)
                Using footerBrush As New SolidBrush(Style.CurrentStyle.GroupPanelFooterBg)
                    .FillRectangle(footerBrush, e.FooterRectangle)
                End Using
            End With
        End Sub

#End Region

#Region "FLP Elementeigenschaften animation"

        ''' <summary>
        ''' The panel's original Left is captured only on the first call, so later calls do not
        ''' store an already shifted position. When the panel is visible, a snapshot of it is shown
        ''' in PB_EPBlende at the same bounds. The panel itself is moved past its own right edge,
        ''' e.g. Left 10 and Width 200 gives Left 260.
        ''' </summary>
        Private Sub BeginUpdateFLP()
            If Not initialFLPLLeft.HasValue Then initialFLPLLeft = FLP_ElementProperties.Left
            If FLP_ElementProperties.Visible Then
                PB_EPBlende.Bounds = FLP_ElementProperties.Bounds
                ' A new bitmap is created on each call. EndUpdateFLP disposes of it again.
                Dim img As Image = New Bitmap(FLP_ElementProperties.Width, FLP_ElementProperties.Height)
                FLP_ElementProperties.DrawToBitmap(CType(img, Bitmap), New Rectangle(0, 0, img.Width, img.Height))
                PB_EPBlende.Image = img
                PB_EPBlende.Visible = True
            End If
            FLP_ElementProperties.Left = FLP_ElementProperties.Right + 50
        End Sub

        ''' <summary>
        ''' This requires a previous BeginUpdateFLP call, since reading Value of an empty Nullable
        ''' throws. It hides the snapshot, disposes of its image and moves the panel back to its
        ''' stored position.
        ''' </summary>
        Private Sub EndUpdateFLP()
            PB_EPBlende.Visible = False
            If PB_EPBlende.Image IsNot Nothing Then PB_EPBlende.Image.Dispose()
            FLP_ElementProperties.Left = initialFLPLLeft.Value
        End Sub

#End Region

#End Region

#Region "Panelinhalte"
        ''' <summary>
        ''' Opens the setup window with the page-format setup file. No further argument is passed.
        ''' </summary>
        Private Sub SelPage_ChangeFormat()
            Dialogs.Dialogs.ShowDialog_SetupWindow(Dialogs.Dialogs.GetSetupFile_Format(), Nothing)
        End Sub

        Private Sub SelPage_ChangeSchablone()
            Dialogs.Dialogs.ShowDialog_SetupWindow(Dialogs.Dialogs.GetSetupFile_FormularSchablone(), Nothing)
        End Sub

        ''' <summary>
        ''' Click-to-place mode: while it is on, the workspace shows a cross cursor, and the next
        ''' MouseDown on AWS_Main inserts the selected entry.
        ''' </summary>
        Private Property NewElementByClick As Boolean
            Get
                Return _newElemenByClick
            End Get
            Set(value As Boolean)
                _newElemenByClick = value
                If value Then
                    AWS_Main.ImportantCursor = Cursors.Cross
                Else
                    AWS_Main.ImportantCursor = Cursors.Default
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is the entry highlighted in the list, set by hovering, pressing, dragging or
        ''' clicking. If the list's own selection already equals the new value, only that row is
        ''' repainted. Otherwise, setting SelectedItem causes the redraw. Leaving a non-empty
        ''' previous entry always ends click-to-place mode and repaints its row.
        ''' </summary>
        Private Property NewElementSelItem As SelControlToolboxEntry
            Get
                Return _newElementSelItem
            End Get
            Set(value As SelControlToolboxEntry)
                If value = _newElementSelItem Then Return
                Dim lastValue = NewElementSelItem
                _newElementSelItem = value
                If DirectCast(LB_newElement.SelectedItem, SelControlToolboxEntry) = value Then
                    'Der eben noch hier ausgewählte wird nun  unter nem Cursor weggerissen 
                    ' => ListBox bleibt im gehightlightetem zustand
                    'Also: Wenn das gewünschte Item selected ist, das HighlightNeuzeichnen anstossen
                    If value <> Nothing Then LB_newElement.Invalidate(LB_newElement.GetItemRectangle(LB_newElement.Items.IndexOf(value)))
                Else
                    'Item setzen, was ein allgemeines Redraw verursacht
                    LB_newElement.SelectedItem = value
                End If

                'Das lasValue nicht selected ist, invalidaten (falls != Value, leider kann er nicht wissen, ob doppelt von LastValue oder Value)
                If lastValue <> SelControlToolboxEntry.Empty() Then
                    NewElementByClick = False
                    LB_newElement.Invalidate(LB_newElement.GetItemRectangle(LB_newElement.Items.IndexOf(lastValue)))
                End If

                'Beschreibung neu setzen
                TT_InfoForList.Active = False
                ' The list tooltip is switched off and on around the change so the new entry's
                ' description is shown.
                TT_InfoForList.SetToolTip(LB_newElement, value.Description)
                TT_InfoForList.Active = True
            End Set
        End Property

        ''' <summary>
        ''' The press position is kept as the origin for the drag threshold. Click-to-place mode is
        ''' cancelled, and the entry under the pointer is selected.
        ''' </summary>
        Private Sub LB_newElement_MouseDown(sender As Object, e As MouseEventArgs) Handles LB_newElement.MouseDown
            newElementMouseDownPos = e.Location
            NewElementByClick = False
            SetSelItemByPos(e.Location)
        End Sub

        Private Sub LB_newElement_MouseMove(sender As Object, e As MouseEventArgs) Handles LB_newElement.MouseMove
            If e.Button = MouseButtons.Left Then
                ' A drag starts once the pointer is at least 2 px (straight-line distance) away
                ' from the press point. For example, (10,10) to (11,12) gives √5 ≈ 2.24 and starts
                ' the drag, while (11,11) gives √2 ≈ 1.41 and does not. The entry itself is the
                ' drag data.
                If LB_newElement.SelectedIndex >= 0 AndAlso Math.Sqrt((e.X - newElementMouseDownPos.X) ^ 2 + (e.Y - newElementMouseDownPos.Y) ^ 2) >= 2 Then
                    LB_newElement.DoDragDrop(DirectCast(LB_newElement.SelectedItem, SelControlToolboxEntry), DragDropEffects.Move)
                End If
            Else
                ' Without a held button, hovering follows the pointer, unless a click has already
                ' locked the choice.
                If Not NewElementByClick Then SetSelItemByPos(e.Location)
            End If
        End Sub

        ''' <summary>
        ''' IndexFromPoint returns a negative index when no item is under the point, and that case
        ''' is handled like leaving the list.
        ''' </summary>
        Private Sub SetSelItemByPos(pos As Point)
            Dim mouseIndex = LB_newElement.IndexFromPoint(pos)

            If mouseIndex >= 0 And mouseIndex < LB_newElement.Items.Count Then
                Dim tmp = DirectCast(LB_newElement.Items(mouseIndex), SelControlToolboxEntry)
                NewElementSelItem = tmp
            Else
                'Cursor ist außerhalb -> Simuliere Mausverlassen
                LB_newElement_MouseLeave()
            End If
        End Sub

        ''' <summary>
        ''' The MouseDown before this click has already selected the entry under the pointer. A
        ''' non-empty entry switches click-to-place mode on.
        ''' </summary>
        Private Sub LB_newElement_Click(sender As Object, e As EventArgs) Handles LB_newElement.Click
            If NewElementSelItem <> SelControlToolboxEntry.Empty() Then NewElementByClick = True
        End Sub

        ''' <summary>
        ''' When the drag ends by drop or cancel, the highlight is cleared, which also ends
        ''' click-to-place mode through the property setter.
        ''' </summary>
        Private Sub LB_newElement_QueryContinueDrag(sender As Object, e As QueryContinueDragEventArgs) Handles LB_newElement.QueryContinueDrag
            If (e.Action And (DragAction.Drop Or DragAction.Cancel)) <> 0 Then
                NewElementSelItem = New SelControlToolboxEntry
            End If
        End Sub

        ''' <summary>
        ''' The highlight is kept while click-to-place mode is on or while the left button is held,
        ''' because a drag may leave the list.
        ''' </summary>
        Private Sub LB_newElement_MouseLeave() Handles LB_newElement.MouseLeave
            If Not NewElementByClick AndAlso MouseButtons <> MouseButtons.Left Then NewElementSelItem = New SelControlToolboxEntry
        End Sub

        ''' <summary>
        ''' The row is highlighted when it equals NewElementSelItem, not the ListBox's own
        ''' selection. A negative index is skipped.
        ''' </summary>
        Private Sub LB_newElement_DrawItem(sender As Object, e As DrawItemEventArgs) Handles LB_newElement.DrawItem
            If e.Index < 0 Then Return
            Style.CurrentStyle.DrawStyledNewElementItem(e, DirectCast(LB_newElement.Items(e.Index), SelControlToolboxEntry), NewElementSelItem = DirectCast(LB_newElement.Items(e.Index), SelControlToolboxEntry))
        End Sub

        'Wird für Neue Elemente verwendet
        Private Sub AWS_Main_DragEnter(sender As Object, e As DragEventArgs) Handles AWS_Main.DragEnter
            ' A toolbox entry is accepted only as the sole data format and only when a page is
            ' selected. Files are accepted only in edit mode, and only the first file's extension
            ' is checked. For example, "Photo.PNG" gives "png" and is accepted. A name without a
            ' dot makes Substring throw, and the exception is swallowed without setting the effect
            ' here.
            If e.Data.GetFormats.Count = 1 AndAlso TypeOf e.Data.GetData(e.Data.GetFormats()(0)) Is SelControlToolboxEntry AndAlso AWS_Main.SelectedPage IsNot Nothing Then
                'Update bzw Einfügen eines Control aus der Sammlung der SelControls
                e.Effect = DragDropEffects.Move
            ElseIf Context.Modus(SelectableControlBase.Modie.Edit) AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
                'Einfügen eines Bildes
                Try
                    Dim str As String = CType(e.Data.GetData(DataFormats.FileDrop), String())(0)
                    str = str.Substring(str.LastIndexOf(".", StringComparison.Ordinal)).Substring(1).ToLower()

                    If str = "jpg" Or str = "bmp" Or str = "png" Or str = "gif" Then
                        e.Effect = DragDropEffects.Move
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                Catch ex As Exception
                End Try
            Else
                e.Effect = DragDropEffects.None
            End If
        End Sub

        ''' <summary>
        ''' A toolbox entry is placed at the drop's screen position, moved by 1 px. A dropped file
        ''' is turned into an image element on a separate thread, again using only the first file.
        ''' </summary>
        Private Sub AWS_Main_DragDrop(sender As Object, e As DragEventArgs) Handles AWS_Main.DragDrop
            Dim obj = e.Data.GetData(e.Data.GetFormats()(0))
            If TypeOf obj Is SelControlToolboxEntry Then
                DragDropElementInternal(DirectCast(obj, SelControlToolboxEntry), New Point(e.X - 1, e.Y - 1))
            ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim t As New Thread(Sub()
                                        NewImageElement(CType(e.Data.GetData(DataFormats.FileDrop), String())(0), New Point(e.X, e.Y), AWS_Main)
                                    End Sub)
                ThreadLauncher2.StartThreadWithFailMsg(t)
            End If
        End Sub

        ''' <summary>
        ''' Despite its name, this handles MouseDown. In click-to-place mode it inserts the entry at
        ''' the pointer's screen position, then clears the selection, which also ends the mode
        ''' through the NewElementSelItem setter.
        ''' </summary>
        Private Sub AWS_Main_Click(sender As Object, e As MouseEventArgs) Handles AWS_Main.MouseDown
            If NewElementByClick Then
                DragDropElementInternal(NewElementSelItem, New Point(MousePosition.X - 1, MousePosition.Y - 1))
                NewElementSelItem = New SelControlToolboxEntry
            End If
        End Sub

        ''' <summary>
        ''' The screen point is converted to canvas coordinates, and the rotation point is set half
        ''' the element's size past it. For example, (100,50) with a 40×20 outline gives (120,60).
        ''' The new element takes the form's last used font and colour. It is then added to the
        ''' page, becomes the only selected object, and the workspace gets the focus. Any exception,
        ''' including a missing page, is shown in a message box.
        ''' </summary>
        Private Sub DragDropElementInternal(obj As SelControlToolboxEntry, pos As Point)
            Try
                Dim tmp As ISelectableObject = DirectCast(obj.CreateInstance(), ISelectableObject)
                Dim cnvsPnt = AWS_Main.PointToCanvasClient(New Point(pos.X, pos.Y))
                Dim outline As RectangleF = DirectCast(tmp, SelectableControlBase).Rect
                tmp.RotatePoint = New PointF(cnvsPnt.X + outline.Width / 2, cnvsPnt.Y + outline.Height / 2)
                DirectCast(tmp, SelectableControlBase).Font = Context.Formular.LastSettedFont
                DirectCast(tmp, SelectableControlBase).ForeColor = Context.Formular.LastSettedColor
                If AWS_Main.SelectedPage Is Nothing Then Throw New InvalidOperationException("Es ist keine Seite ausgewählt")
                AWS_Main.SelectedPage.Objects.Add(tmp)
                AWS_Main.SelectedObjects.Clear()
                AWS_Main.SelectedObjects.Add(tmp)
                AWS_Main.Focus()
            Catch ex As Exception
                MsgBox("Beim Hinzufügen eines neuen Objektes ist der folgende Fehler aufgetreten:" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            End Try
        End Sub

#Region "Tools: Zeiger - Teilen - Verbinden"
        ''' <summary>
        ''' The MouseUp handler is a Static lambda, so the same delegate instance is reused. That
        ''' lets RemoveHandler detach exactly what AddHandler attached.
        ''' </summary>
        Public Property SelectedTool As Tool
            Get
                Return _SelectedTool
            End Get
            Set(ByVal value As Tool)
                Static HandleMergeMouseUpEventHandler As MouseEventHandler = Sub(s, e) HandleMergeMouseUp()
                If value = SelectedTool Then Return
                ' A tool value that is non-zero as a Boolean is kept only with the
                ' auto-recognition permission. Otherwise the setter falls back to the cursor tool.
                If value AndAlso Not Context.LicenseManager.HasPermissionAfterPromotion(Features.AutoRegognition) Then value = Tool.Cursor
                _SelectedTool = value
                UpdatePressedToolButton()

                Context.Modus(SelectableControlBase.Modie.SplitTb) = (value = Tool.Split)

                ' The merge tool takes over mouse input: dragging is handled by the merge
                ' handlers, rubber-band selection and object selection are turned off, and any
                ' selection change is passed to DeselectSelObjects.
                If value = Tool.Merge Then
                    AddHandler AWS_Main.MouseDown, AddressOf HandleMergeMouseDown
                    AddHandler AWS_Main.MouseMove, AddressOf HandleMergeMouseMove
                    AddHandler AWS_Main.MouseUp, HandleMergeMouseUpEventHandler

                    AddHandler AWS_Main.SelectedObjectsChanged, AddressOf DeselectSelObjects
                    AWS_Main.ShowRubberband = False
                    AWS_Main.ObjectsCanSelect = False
                Else
                    ' Any other tool first finishes a pending merge gesture, then detaches the
                    ' merge handlers. Removing handlers that were never attached does nothing.
                    ' Selection behaviour and the cursor are restored, and the merge highlight
                    ' colour is reset on every object of the page.
                    HandleMergeMouseUp()

                    RemoveHandler AWS_Main.MouseDown, AddressOf HandleMergeMouseDown
                    RemoveHandler AWS_Main.MouseMove, AddressOf HandleMergeMouseMove
                    RemoveHandler AWS_Main.MouseUp, HandleMergeMouseUpEventHandler

                    RemoveHandler AWS_Main.SelectedObjectsChanged, AddressOf DeselectSelObjects
                    AWS_Main.ShowRubberband = True
                    AWS_Main.ObjectsCanSelect = True
                    AWS_Main.ImportantCursor = Cursors.Default

                    For Each element In AWS_Main.SelPageObjects
                        DirectCast(element, SelectableControlBase).CustomNoThumbnailBackColor = Color.Transparent
                    Next
                End If
                ' The split and merge tools start with an empty selection.
                If value <> Tool.Cursor Then AWS_Main.SelectedObjects.Clear()
            End Set
        End Property

        ''' <summary>
        ''' Exactly the button that matches the current tool is shown as pressed.
        ''' </summary>
        Private Sub UpdatePressedToolButton()
            RMB_CursorTool.IsPressed = SelectedTool = Tool.Cursor
            RMB_SeperatorTool.IsPressed = SelectedTool = Tool.Split
            RMB_MergeTool.IsPressed = SelectedTool = Tool.Merge
        End Sub

#End Region

#End Region
    End Class
End Namespace
