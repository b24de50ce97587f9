' Starts the program's main window on its own STA thread, with the same start-up tasks the program
' runs, and waits until it has finished loading. It then switches the licence to the Professional
' demo. MainWindowFixture is shared through xUnit's IClassFixture, so every test in a class drives
' the same window and the same global Context. Each test runs its whole body on the window's
' thread through Ui, where a timer cancels any modal dialog the body opens unless the optional
' answer callback handles it. NewFormularWithPage resets Context to a fresh form with one page.
' DropNewElement, Click and RaiseProtected deliver input through the protected handlers and window
' procedure the system would call.
Imports System.Threading
Imports AppWorkspace
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Bootstrap
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls

''' <summary>
''' The main window as Main builds it (StartupTasks before the GUI, then Application.Run on its own
''' UI thread); each test drives it through its menus, toolbar and strips.
''' </summary>
Public Class MainWindowFixture
   Implements IDisposable

   ''' <summary>
   ''' Assigned on the UI thread through its backing field _Form before the message loop starts.
   ''' After that, the tests only touch the form through Invoke on that thread.
   ''' </summary>
   Public ReadOnly Property Form As MainWorkspaceForm
   ''' <summary>
   ''' Marked as a background thread, so a window that is still open does not keep the test host
   ''' process alive.
   ''' </summary>
   Private ReadOnly uiThread As Thread

   Public Sub New()
      ' Set either by the form's Shown event or by a start failure, so the waiting thread is
      ' released in both cases.
      Dim ready As New ManualResetEventSlim(False)
      ' Written on the UI thread and read only after the wait. The Set/Wait pair of the event
      ' orders the write before the read.
      Dim startError As Exception = Nothing
      uiThread = New Thread(
         Sub()
            Try
               Dim tasks As New StartupTasks()
               ' The same tasks the program runs before its window becomes visible. They produce
               ' the MainForm used below.
               tasks.StartupTasksBeforeGuiVisible.Run()
               _Form = tasks.MainForm
               ' Shown is raised only once the message loop inside Application.Run is pumping, so
               ' Invoke calls made after the wait can be processed.
               AddHandler _Form.Shown, Sub() ready.Set()
               ' Blocks this thread until the form closes. The thread therefore lives as the
               ' window's message loop for the whole lifetime of the fixture.
               Application.Run(_Form)
            Catch ex As Exception
               startError = ex
               ready.Set()
            End Try
         End Sub)
      ' WinForms controls, the clipboard and drag and drop need a single-threaded apartment.
      uiThread.SetApartmentState(ApartmentState.STA)
      uiThread.IsBackground = True
      uiThread.Start()
      ' After 60 seconds the constructor continues either way. A start failure is still reported
      ' by the check that follows.
      ready.Wait(TimeSpan.FromSeconds(60))
      If startError IsNot Nothing Then Throw New InvalidOperationException("Hauptfenster konnte nicht gestartet werden", startError)
      ' The background start-up tasks (update check after one second) may still open messages.
      Thread.Sleep(3000)
      ' Load ends with opening the file named first on the command line (here an argument of the
      ' test host): its message is closed, and the tests begin once Load has finished.
      Dim loaded = False
      ' Polls up to 600 times at 100 ms, which is at most about 60 seconds. Each round first
      ' closes stray windows, such as the message from the command-line file, and then reads the
      ' flag. The loop leaves as soon as the flag is True; otherwise the constructor continues
      ' after the last round.
      For i = 1 To 600
         Ui(Sub()
               CloseOtherForms()
               ' CanCloseMainForm is a non-public instance property, so it is read by reflection.
               ' Its Object value is converted with CBool.
               loaded = CBool(GetType(MainWorkspaceForm).GetProperty("CanCloseMainForm", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Form))
            End Sub)
         If loaded Then Exit For
         Thread.Sleep(100)
      Next
      ' The program runs as Free; the tests try the licensed jobs as the demo of the needed edition,
      ' as TestFeatureInDemoModus does when the user chooses to test.
      Ui(Sub()
            CloseOtherForms()
            ' A demo licence for the Professional edition, which the later tests rely on for
            ' licensed commands.
            Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.ProfessionalEdition))
         End Sub)
   End Sub

   ''' <summary>
   ''' Runs the action on the window's thread; modal dialogs it opens are cancelled, except those
   ''' that answer (if given) answers as the user does (it returns True for them).
   ''' </summary>
   Public Sub Ui(action As Action, Optional answer As Func(Of Form, Boolean) = Nothing)
      ' The exception is caught inside the delegate so that the timer is always disposed. It is
      ' then rethrown on the calling thread, with the original exception kept as InnerException.
      Dim err As Exception = Nothing
      ' Invoke blocks the test thread until the action has finished on the UI thread.
      Form.Invoke(
         Sub()
            ' A WinForms timer ticks on the UI thread only while a message loop pumps. Here that
            ' is the nested loop of any modal dialog the action opens. Example: the action calls
            ' ShowDialog; about 200 ms later Tick runs CloseOtherForms, which sets Cancel and
            ' closes the dialog, so ShowDialog returns Cancel and the action carries on.
            Dim closer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub() CloseOtherForms(answer)
            closer.Start()
            Try
               action()
            Catch ex As Exception
               err = ex
            Finally
               ' Disposing the timer stops it before the delegate returns, so no tick reaches a
               ' dialog opened by later code.
               closer.Dispose()
            End Try
         End Sub)
      If err IsNot Nothing Then Throw New Exception(err.Message, err)
   End Sub

   ''' <summary>
   ''' Closes every open form except the main window. The callback is asked on every tick, and a
   ''' form it returns True for is left alone. The Zoom answer therefore sets its choice and
   ''' DialogResult, and ShowDialog ends with OK.
   ''' </summary>
   Private Sub CloseOtherForms(Optional answer As Func(Of Form, Boolean) = Nothing)
      ' ToArray takes a snapshot first, because closing a form removes it from
      ' Application.OpenForms while the loop runs.
      For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot Form).ToArray()
         If answer IsNot Nothing AndAlso answer(f) Then Continue For
         ' Setting the DialogResult before Close means a modal caller gets Cancel and not some
         ' other result.
         f.DialogResult = DialogResult.Cancel
         f.Close()
      Next
   End Sub

   ''' <summary>A new form with one empty page, in edit mode (what the new-form wizard leaves).</summary>
   Public Function NewFormularWithPage() As AppWorkspace.AppWorkspace.AppWorkspacePage
      ' Context is global and shared by all tests of the class. Each scenario therefore drops the
      ' previous project and creates a new FormularProject with default attributes.
      Context.Formular = Nothing
      Context.Formular = New FormularProject(Context.LicenseManager, New FormularAttributes)
      ' The page takes the form's current Format and Context.CanvasMargin. It is selected in the
      ' workspace so that drops and page commands target it.
      Dim page As New AppWorkspace.AppWorkspace.AppWorkspacePage(Context.Formular.Format, Context.CanvasMargin)
      Context.Formular.Pages.Add(page)
      Form.Workspace.SelectedPage = page
      ' The state with the one empty page becomes the marked version of the undo history. Every
      ' undo step a test counts comes after it.
      Context.Formular.UndoRedoManager.SetMarkedVersion()
      ' Edit mode makes dropped fields placeable and selectable instead of fillable.
      Context.Modus(SelectableControlBase.Modie.Edit) = True
      Return page
   End Function

   ''' <summary>Drags the entry of the "Neue Elemente" list onto the page, as the user does.</summary>
   Public Function DropNewElement(Of T As SelectableControlBase)() As T
      ' Single throws if the list has no entry, or more than one entry, for T.
      Dim entry = Form.LB_newElement.Items.Cast(Of MainWorkspaceForm.SelControlToolboxEntry)().Single(Function(e) e.ElementType Is GetType(T))
      ' Without AllowDrop the system never raises the drop on the page.
      Assert.True(Form.Workspace.AllowDrop)
      ' DragEventArgs carry screen coordinates, as the system delivers them. The point is
      ' therefore converted from the workspace's client point (60, 60).
      Dim screenPoint = Form.Workspace.PointToScreen(New Point(60, 60))
      Dim data As New DataObject(entry)
      ' Calls the protected OnDragDrop directly, with the toolbox entry object itself as the drag
      ' data. The system's drag loop is skipped, but the workspace's own drop handling runs.
      RaiseProtected(Form.Workspace, "OnDragDrop", New DragEventArgs(data, 0, screenPoint.X, screenPoint.Y, DragDropEffects.Move, DragDropEffects.Move))
      ' Last is used because fields of the same type dropped earlier stay on the page. The new
      ' field is taken to be the last one of its type in Objects.
      Return Form.Workspace.SelectedPage.Objects.OfType(Of T)().Last()
   End Function

   ''' <summary>A left click as the system delivers it (button down and up messages).</summary>
   Public Shared Sub Click(target As Control, x As Integer, y As Integer)
      ' WndProc is protected, so it is reached by reflection. The control's own message handling
      ' then runs as it would for a real click.
      Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
      ' The standard window messages for left button down (0x201) and left button up (0x202).
      For Each msg In {&H201, &H202}
         ' wParam is the left-button flag on the down message and 0 on the up message. lParam
         ' packs y into the high word and x into the low word: (5, 5) gives 0x00050005.
         ' Coordinates must fit in 16 bits. Reading Handle creates the window handle if it does
         ' not exist yet.
         wndProc.Invoke(target, {Message.Create(target.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr((y << 16) Or x))})
      Next
   End Sub

   ''' <summary>
   ''' The method is looked up on Control by the exact runtime type of e. For example,
   ''' MouseEventArgs finds OnMouseDown(MouseEventArgs). Invoke then dispatches virtually, so an
   ''' override in the target's class is what runs.
   ''' </summary>
   Public Shared Sub RaiseProtected(target As Control, method As String, e As EventArgs)
      GetType(Control).GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
   End Sub

   ''' <summary>
   ''' Runs on the UI thread: it clears the project, detaches the shared combo box and closes the
   ''' window.
   ''' </summary>
   Public Sub Dispose() Implements IDisposable.Dispose
      Try
         Ui(Sub()
               Context.Formular = Nothing
               ' The fields' shared column list outlives this window: the next fixture's window takes it.
               [Global].ControlDataConnectComboBox.Parent = Nothing
               ' Closing the main form ends Application.Run, and with it the UI thread.
               Form.Close()
            End Sub)
      Catch
      End Try
   End Sub
End Class

''' <summary>
''' Each test receives the same fixture window. Tests that need a form start with
''' NewFormularWithPage, because Context keeps what the previous test left.
''' </summary>
Public Class MainWindowTests
   Implements IClassFixture(Of MainWindowFixture)

   Private ReadOnly fx As MainWindowFixture

   Public Sub New(fixture As MainWindowFixture)
      fx = fixture
   End Sub

   Private ReadOnly Property Form As MainWorkspaceForm
      Get
         Return fx.Form
      End Get
   End Property

   <Fact>
   Public Sub TextBoxDroppedOnPage_TypedText_IsUndoneAndRedone()
      fx.Ui(Sub()
               Dim page = fx.NewFormularWithPage()
               Dim tb = fx.DropNewElement(Of SelTextBox)()
               Assert.Single(page.Objects.OfType(Of SelTextBox)())

               ' Typing happens in the form's fill mode, in the field's own text box: a click on it
               ' focuses it (and the field keeps the focus), the keys write its text.
               Context.Modus(SelectableControlBase.Modie.Edit) = False
               ' RefControl is the field's own text box, the one that takes focus and keys in fill
               ' mode.
               Dim box = DirectCast(tb, SelectableControl).RefControl
               MainWindowFixture.Click(box, 5, 5)
               Assert.True(tb.Focused)
               Assert.True(box.Focused)
               ' Assigning the text stands in for typing. The undo step is checked through the
               ' field, not through the box.
               box.Text = "Hallo"
               ' Removing the focus ends the edit. The next assert shows that the field's Text
               ' then holds what the box received.
               tb.Focused = False
               Assert.Equal("Hallo", tb.Text)

               ' The field started empty, so undoing the text step gives "" and redoing gives
               ' "Hallo" again.
               Form.TSM_Undo.PerformClick()
               Assert.Equal("", tb.Text)
               Form.TSM_Redo.PerformClick()
               Assert.Equal("Hallo", tb.Text)

               ' The drop itself is one step too.
               Form.TSM_Undo.PerformClick()
               ' Undo history trace: after the redo it holds the drop and the text. The first undo
               ' removes the text, and this second undo removes the dropped field.
               Form.TSM_Undo.PerformClick()
               Assert.Empty(page.Objects.OfType(Of SelTextBox)())
            End Sub)
   End Sub

   <Fact>
   Public Sub StoredTexts_TypedFirstLetter_CompletesToTheMatchingText()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim tb = fx.DropNewElement(Of SelTextBox)()
               ' Each stored text is a pair, here with the same string in both parts.
               tb.SuggestedValues = {("Berlin", "Berlin"), ("Hamburg", "Hamburg")}
               Context.Modus(SelectableControlBase.Modie.Edit) = False
               Dim box = DirectCast(DirectCast(tb, SelectableControl).RefControl, ModifiedRichTextBox)
               MainWindowFixture.Click(box, 5, 5)
               ' "H" as the system delivers a key (down, char, up): the completion keeps the typed
               ' letter and selects the completed rest.
               Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
               ' A keystroke as the system delivers it: WM_KEYDOWN (0x100), WM_CHAR (0x102),
               ' WM_KEYUP (0x101). The key messages carry the virtual key Keys.H; the character
               ' message carries the code of "H".
               For Each msg In {&H100, &H102, &H101}
                  wndProc.Invoke(box, {Message.Create(box.Handle, msg, New IntPtr(If(msg = &H102, AscW("H"c), CInt(Keys.H))), IntPtr.Zero)})
               Next
               ' "Hamburg" is the only stored text starting with "H", so it is completed.
               Assert.Equal("Hamburg", tb.Text)
               ' The caret stays after the typed "H", at position 1, and the rest "amburg" is
               ' selected. That is 7 − 1 = 6 characters.
               Assert.Equal(1, box.SelectionStart)
               Assert.Equal(6, box.SelectionLength)
            End Sub)
   End Sub

   <Fact>
   Public Sub StoredTextWithLineFeeds_ConfirmedInTheSingleLineDialog_StaysOneText()
      fx.Ui(Sub()
               ' A stored value whose text spans two lines, joined by a line feed.
               Using dialog As New Gui_FP.Gui.FPWindows.SuggestedValues With {.SuggestedValueList = {("Anschrift", "Hauptstraße 1" & vbLf & "Berlin")}}
                  ' Shown modelessly, so the OK click runs in the same call. Using disposes the
                  ' dialog afterwards.
                  dialog.Show()
                  dialog.B_OK.PerformClick()
                  ' Only the text before the line feed is kept, and it becomes both parts of the
                  ' pair, replacing the name "Anschrift".
                  Assert.Equal({("Hauptstraße 1", "Hauptstraße 1")}, dialog.SuggestedValueList)
               End Using
            End Sub)
   End Sub

   <Fact>
   Public Sub ToolboxEntry_ClickedThenPageClicked_PlacesTheField()
      fx.Ui(Sub()
               Dim page = fx.NewFormularWithPage()
               Dim list = Form.LB_newElement
               ' A point 5 pixels into the first item's rectangle, so the events land on that
               ' entry.
               Dim entryPoint = list.GetItemRectangle(0).Location + New Size(5, 5)
               ' Hovering selects the entry under the mouse, the click arms it, the click on the page places it.
               MainWindowFixture.RaiseProtected(list, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, entryPoint.X, entryPoint.Y, 0))
               MainWindowFixture.RaiseProtected(list, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, entryPoint.X, entryPoint.Y, 0))
               MainWindowFixture.RaiseProtected(list, "OnClick", EventArgs.Empty)
               ' Workspace client coordinates, passed straight to the protected handler.
               MainWindowFixture.RaiseProtected(Form.Workspace, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 50, 50, 0))
               Dim placed = page.Objects.OfType(Of SelectableControlBase)().Single()
               ' The placed field has the type of the first toolbox entry, whatever that entry is.
               Assert.IsType(DirectCast(list.Items(0), MainWorkspaceForm.SelControlToolboxEntry).ElementType, placed)

               ' Placing by click is one-shot: the next click on the page adds nothing.
               MainWindowFixture.RaiseProtected(Form.Workspace, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 80, 80, 0))
               Assert.Single(page.Objects.OfType(Of SelectableControlBase)())
            End Sub)
   End Sub

   <Fact>
   Public Sub ImageFileDroppedOnPage_BecomesAPictureField()
      ' A unique temporary name: the GUID's "N" format is 32 hex digits without dashes.
      Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "i6-drop-" & Guid.NewGuid().ToString("N") & ".png")
      Using bmp As New Bitmap(40, 20)
         bmp.Save(file, Imaging.ImageFormat.Png)
      End Using
      ' Declared outside the UI call so that the later polling calls can read the same page.
      Dim page As AppWorkspace.AppWorkspace.AppWorkspacePage = Nothing
      fx.Ui(Sub()
               page = fx.NewFormularWithPage()
               Dim screenPoint = Form.Workspace.PointToScreen(New Point(60, 60))
               Dim data As New DataObject(DataFormats.FileDrop, New String() {file})
               ' The effect starts as None. The assert after OnDragEnter shows that the workspace
               ' accepts a file drop by setting Move. The same arguments object then goes to
               ' OnDragDrop.
               Dim e As New DragEventArgs(data, 0, screenPoint.X, screenPoint.Y, DragDropEffects.Move, DragDropEffects.None)
               MainWindowFixture.RaiseProtected(Form.Workspace, "OnDragEnter", e)
               Assert.Equal(DragDropEffects.Move, e.Effect)
               MainWindowFixture.RaiseProtected(Form.Workspace, "OnDragDrop", e)
            End Sub)
      ' The file is read on a worker thread, the field is added on the window's thread.
      Dim picture As SelPictureBox = Nothing
      ' Polls up to 50 times at 100 ms, which is about 5 seconds, for the picture field added by
      ' the worker thread.
      For i = 1 To 50
         Thread.Sleep(100)
         fx.Ui(Sub() picture = page.Objects.OfType(Of SelPictureBox)().SingleOrDefault())
         If picture IsNot Nothing Then Exit For
      Next
      ' Deleted before the asserts, so the file is removed even if no picture appeared.
      IO.File.Delete(file)
      Assert.NotNull(picture)
      ' The image is read on the UI thread. Its size matches the 40 × 20 bitmap that was saved.
      fx.Ui(Sub() Assert.Equal(New Size(40, 20), picture.Image.Size))
   End Sub

   <Fact>
   Public Sub UndoToolbarDropDown_UndoesTheChosenNumberOfSteps()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               fx.DropNewElement(Of SelTextBox)()
               fx.DropNewElement(Of SelCheckBox)()
               Assert.True(Form.TSB_Undo.Enabled)
               ' The drop-down is opened, and the assert after it checks that it lists at least
               ' two undo steps.
               Form.TSB_Undo.ShowDropDown()
               Assert.True(Form.TSB_Undo.DropDownItems.Count >= 2)
               ' Clicking the second entry undoes two steps, the check box drop and the text box
               ' drop, which leaves the page empty and Redo enabled.
               Form.TSB_Undo.DropDownItems(1).PerformClick()
               Assert.Empty(Form.Workspace.SelectedPage.Objects.OfType(Of SelectableControlBase)())
               Assert.True(Form.TSB_Redo.Enabled)
            End Sub)
   End Sub

   <Fact>
   Public Sub PageAddedAndDeleted_ThroughMenuAndPageSlider()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               ' The new page is added as the second page and selected in the workspace.
               Form.TSM_NewPage.PerformClick()
               Assert.Equal(2, Context.Formular.Pages.Count)
               Assert.Same(Context.Formular.Pages(1), Form.Workspace.SelectedPage)

               ' The slider follows the workspace: the new page is the selected one there too.
               Assert.Same(Context.Formular.Pages(1), Form.PS_PageSlider.SelectedItems.LastSelectedPage)
               ' Deletes the page selected in the slider, which is the new one, so one page
               ' remains.
               Form.TSM_PS_löschen.PerformClick()
               Assert.Equal(1, Context.Formular.Pages.Count)

               ' Deleting a page is an undo step: undo brings the count back to 2.
               Form.TSM_Undo.PerformClick()
               Assert.Equal(2, Context.Formular.Pages.Count)
            End Sub)
   End Sub

   <Fact>
   Public Sub PageCopiedAndPasted_InThePageSlider_CarriesItsFields()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               fx.DropNewElement(Of SelTextBox)().Text = "Seite 1"
               Form.TSM_PS_Kopieren.PerformClick()
               Form.TSM_PS_Einfügen.PerformClick()
               Assert.Equal(2, Context.Formular.Pages.Count)
               Assert.Equal("Seite 1", Context.Formular.Pages(1).Objects.OfType(Of SelTextBox)().Single().Text)
               ' The pasted page holds its own field objects, not references to the copied page's
               ' fields.
               Assert.NotSame(Context.Formular.Pages(0).Objects(0), Context.Formular.Pages(1).Objects(0))
            End Sub)
   End Sub

   <Fact>
   Public Sub FieldCut_LeavesThePageForTheClipboard_AndUndoBringsItBack()
      fx.Ui(Sub()
               Dim page = fx.NewFormularWithPage()
               Dim tb = fx.DropNewElement(Of SelTextBox)()
               tb.Text = "Feld"
               ' Only the text box is selected, so the cut takes just that field.
               Form.Workspace.SelectedObjects.Clear()
               Form.Workspace.SelectedObjects.Add(tb)
               Assert.True(Form.TSM_Cut.Enabled)

               Form.TSM_Cut.PerformClick()
               Assert.Empty(page.Objects.OfType(Of SelTextBox)())
               ' The cut field is placed on the clipboard in the workspace's own object format.
               Assert.True(Clipboard.ContainsData(Form.Workspace.ClipboardType_Obj))

               Form.TSM_Undo.PerformClick()
               Assert.Equal("Feld", page.Objects.OfType(Of SelTextBox)().Single().Text)
            End Sub)
   End Sub

   <Fact>
   Public Sub DatePickerFormat_FromTheFieldStrip_IsWrittenToAllSelectedPickersInOneStep()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim first = fx.DropNewElement(Of SelDateTimePicker)()
               Dim second = fx.DropNewElement(Of SelDateTimePicker)()
               Dim oldFormat = first.Format
               Form.Workspace.SelectedObjects.Clear()
               Form.Workspace.SelectedObjects.Add(first)
               Form.Workspace.SelectedObjects.Add(second)
               ' With two date pickers selected, the strip shows the format property.
               Assert.True(Form.FLP_Format.Visible)

               ' Setting the strip text box writes the format to both selected pickers.
               Form.TB_DTP_Format.Text = "yyyy-MM-dd"
               Assert.Equal("yyyy-MM-dd", first.Format)
               Assert.Equal("yyyy-MM-dd", second.Format)

               ' One undo restores both pickers, so the change to two fields is a single step.
               Form.TSM_Undo.PerformClick()
               Assert.Equal(oldFormat, first.Format)
               Assert.Equal(oldFormat, second.Format)
            End Sub)
   End Sub

   <Fact>
   Public Sub DatePickerShowingAnUnreadableDate_KeepsItsErrorMark_WhenTheFormatChanges()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim dtp = fx.DropNewElement(Of SelDateTimePicker)()
               ' An unreadable record date arrives as the earliest date; the field shows ERROR!.
               dtp.Value = Date.MinValue
               Form.Workspace.SelectedObjects.Clear()
               Form.Workspace.SelectedObjects.Add(dtp)
               ' The format changes while the value is the earliest date.
               Form.TB_DTP_Format.Text = "yyyy-MM-dd"
               Assert.Equal("yyyy-MM-dd", dtp.Format)
               ' The value stays at Date.MinValue after the format change, so the field keeps
               ' showing its error mark.
               Assert.Equal(Date.MinValue, dtp.Value)
            End Sub)
   End Sub

   <Fact>
   Public Sub FieldStrip_ShowsOnlyThePropertiesOfTheSelectedKind()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim tb = fx.DropNewElement(Of SelTextBox)()
               Dim cb = fx.DropNewElement(Of SelCheckBox)()
               Form.Workspace.SelectedObjects.Clear()
               Form.Workspace.SelectedObjects.Add(tb)
               ' Only a text box is selected: the text-box property MaxLength is shown and the
               ' date format is hidden.
               Assert.True(Form.FLP_MaxLength.Visible)
               Assert.False(Form.FLP_Format.Visible)

               ' A check box mixed in: no text-box-only properties, no font.
               Form.Workspace.SelectedObjects.Add(cb)
               ' Any check box in the selection hides MaxLength. Properties common to all fields,
               ' such as skipping for print and export, stay visible.
               Assert.False(Form.FLP_MaxLength.Visible)
               Assert.True(Form.CB_SkipForPrintAndExport.Visible)

               ' Nothing selected: the strip is hidden.
               Form.Workspace.SelectedObjects.Clear()
               ' With nothing selected, the whole strip is hidden.
               Assert.False(Form.FLP_ElementProperties.Visible)
            End Sub)
   End Sub

   <Fact>
   Public Sub Zoom_ThroughContext_MovesSliderLabelAndWorkspace_AndIsClamped()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               ' The factor set on Context reaches the workspace, the zoom slider and the label.
               ' The label shows the factor times 100 with " %": 2 gives "200 %".
               Context.ScaleFactor = 2
               Assert.Equal(2.0F, Form.Workspace.LogicScaleFactor)
               Assert.Equal(2.0F, Form.ZC_Zoom.Value)
               Assert.Equal("200 %", Form.l_Zoom.Text)

               Context.ScaleFactor = 10
               ' 10 lies above the allowed zoom range, so the workspace is clamped to the range's
               ' upper bound.
               Assert.Equal(Context.ZoomRange.UpperBound, Form.Workspace.LogicScaleFactor)
            End Sub)
   End Sub

   <Fact>
   Public Sub ZoomDialog_AndFitToWindow_SetTheScaleFactor()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Context.ScaleFactor = 1
               ' Opens the zoom dialog, which the answer callback below fills in.
               Form.TSM_Zoom.PerformClick()
               ' 50 % in the dialog becomes the factor 0.5, and the label shows "50 %".
               Assert.Equal(0.5F, Context.ScaleFactor)
               Assert.Equal("50 %", Form.l_Zoom.Text)

               Form.B_AutoAdjustZoom.PerformClick()
               ' Fit to window sets the factor to what the workspace calculates as optimal for the
               ' current page and window size.
               Assert.Equal(Form.Workspace.CalculateOptimalScaleFactor(), Context.ScaleFactor)
               Assert.NotEqual(0.5F, Context.ScaleFactor)
            End Sub,
            Function(dialog)
               ' The user picks 50 % in the dialog and confirms.
               Dim zoom = TryCast(dialog, Gui_FP.Gui.FPWindows.Zoom)
               ' Any form other than the zoom dialog gets False, so the fixture's timer cancels
               ' it.
               If zoom Is Nothing Then Return False
               zoom.RB_50.Checked = True
               zoom.DialogResult = DialogResult.OK
               Return True
            End Function)
   End Sub

   <Fact>
   Public Sub ResetContent_ReturnsFieldsToTheirSavedText_InOneUndoStep()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim first = fx.DropNewElement(Of SelTextBox)()
               Dim second = fx.DropNewElement(Of SelTextBox)()
               first.Text = "eins"
               second.Text = "zwei"
               ' The saved text of both new fields is empty, so resetting clears both.
               Form.TSM_ResetContent.PerformClick()
               Assert.Equal("", first.Text)
               Assert.Equal("", second.Text)
               ' One undo restores both texts, so resetting several fields is a single step.
               Form.TSM_Undo.PerformClick()
               Assert.Equal("eins", first.Text)
               Assert.Equal("zwei", second.Text)
            End Sub)
   End Sub

   <Fact>
   Public Sub Exit_WithUnsavedChanges_AsksAndCancelKeepsTheWindow()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               fx.DropNewElement(Of SelCheckBox)()
               ' The question "save the changes?" is answered with Cancel (the fixture cancels every
               ' dialog): the window stays open with the form as it was.
               Form.TSM_Exit.PerformClick()
               ' The window is neither disposed nor hidden, and the dropped check box is still the
               ' page's only object.
               Assert.False(Form.IsDisposed)
               Assert.True(Form.Visible)
               Assert.Single(Context.Formular.Pages(0).Objects)
            End Sub)
   End Sub

   <Fact>
   Public Sub EditMode_TogglesLeftBarAndMenuCheck()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               ' The menu item and the toolbar button toggle the same mode. The form starts in
               ' edit mode, so the menu click turns it off and the button shows unchecked.
               Form.TSM_EditFormular.PerformClick()
               Assert.False(Context.Modus(SelectableControlBase.Modie.Edit))
               Assert.False(Form.TSB_EditFormular.Checked)
               ' The button click turns edit mode back on, and the menu item shows the check.
               Form.TSB_EditFormular.PerformClick()
               Assert.True(Context.Modus(SelectableControlBase.Modie.Edit))
               Assert.True(Form.TSM_EditFormular.Checked)
            End Sub)
   End Sub

   <Fact>
   Public Sub WithoutFormular_FormularCommandsAreDisabled()
      fx.Ui(Sub()
               ' With no project, the commands that need one are disabled and the title falls back
               ' to the program name.
               Context.Formular = Nothing
               Assert.False(Form.TSM_Save.Enabled)
               Assert.False(Form.TSM_NewPage.Enabled)
               Assert.False(Form.TSM_Undo.Enabled)
               Assert.Equal(Context.ProgrammName, Form.Text)
            End Sub)
   End Sub

   <Fact>
   Public Sub AltShiftRight_OnATextFieldWithoutFixedCells_DoesNotShrinkIt()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim tb = fx.DropNewElement(Of SelTextBox)()
               Form.Workspace.SelectedObjects.Clear()
               Form.Workspace.SelectedObjects.Add(tb)
               Dim width = tb.Width
               ' Alt+Shift+Right pressed on the workspace with the field selected. The following
               ' KeyUp releases Alt, whose key code is Keys.Menu.
               MainWindowFixture.RaiseProtected(Form.Workspace, "OnKeyDown", New KeyEventArgs(Keys.Right Or Keys.Shift Or Keys.Alt))
               MainWindowFixture.RaiseProtected(Form.Workspace, "OnKeyUp", New KeyEventArgs(Keys.Menu))
               ' A text field without fixed cells keeps at least its width.
               Assert.True(tb.Width >= width)
            End Sub)
   End Sub

   <Fact>
   Public Sub Editing_CutThenPaste_RightAlignedTyping_SelectedDateField()
      ' A cut then a paste are two undo steps.
      fx.Ui(Sub()
               Dim page = fx.NewFormularWithPage()
               Dim tb = fx.DropNewElement(Of SelTextBox)()
               Form.Workspace.SelectedObjects.Clear()
               Form.Workspace.SelectedObjects.Add(tb)
               ' Ctrl+X as typed: Ctrl goes down on the page, X fires the menu's shortcut.
               MainWindowFixture.RaiseProtected(Form.Workspace, "OnKeyDown", New KeyEventArgs(Keys.ControlKey Or Keys.Control))
               Form.TSM_Cut.PerformClick()
               Form.TSM_Paste.PerformClick()
               ' Trace: after the cut the page holds no text box, after the paste it holds one,
               ' and undoing the paste leaves none.
               Form.TSM_Undo.PerformClick()
               Assert.Empty(page.Objects.OfType(Of SelTextBox)())
            End Sub)

      ' A selected date field draws its text.
      fx.Ui(Sub()
               ' The zoom is fixed at 1 before the field's rectangle is converted and painted.
               Context.ScaleFactor = 1
               Dim page = fx.NewFormularWithPage()
               Dim dtp = fx.DropNewElement(Of SelDateTimePicker)()
               Form.Workspace.SelectedObjects.Clear()
               Form.Workspace.SelectedObjects.Add(dtp)
               dtp.Location = New PointF(10, 10)
               ' The field's rectangle in canvas coordinates, rounded to whole pixels.
               Dim field = Rectangle.Round(dtp.Rect)
               ' Converted to the workspace's control coordinates for that page, to match the
               ' painted bitmap.
               field.Location = Form.Workspace.CanvasClientPointToControlPoint(page, field.Location)
               Using bmp As New Bitmap(Form.Workspace.Width, Form.Workspace.Height), g = Graphics.FromImage(bmp)
                  ' Paints the whole workspace into a bitmap of its size through its protected
                  ' OnPaint.
                  MainWindowFixture.RaiseProtected(Form.Workspace, "OnPaint", New PaintEventArgs(g, New Rectangle(Point.Empty, bmp.Size)))
                  ' Counts opaque, nearly black pixels inside the field, with each channel below
                  ' 50. More than 20 means its text was drawn. The field must lie within the
                  ' bitmap, or GetPixel throws.
                  Dim textPixels = From x In Enumerable.Range(field.X, field.Width), y In Enumerable.Range(field.Y, field.Height)
                                   Let c = bmp.GetPixel(x, y) Where c.A = 255 AndAlso c.R < 50 AndAlso c.G < 50 AndAlso c.B < 50
                  Assert.True(textPixels.Count() > 20)
               End Using
            End Sub)

      ' A typed text in a right-aligned field is stored as typed.
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim tb = fx.DropNewElement(Of SelTextBox)()
               tb.Text = "Hallo 42"
               Form.Workspace.SelectedObjects.Clear()
               Form.Workspace.SelectedObjects.Add(tb)
               ' Right alignment is set on the selected field before switching to fill mode.
               Form.RMB_AlignRight.PerformClick()
               Context.Modus(SelectableControlBase.Modie.Edit) = False
               Dim box = DirectCast(tb, SelectableControl).RefControl
               MainWindowFixture.Click(box, 5, 5)
               ' The caret is placed after "Hallo", before " 42".
               tb.SelectionStart = 5
               Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
               ' Only WM_CHAR messages, one per character, are sent, and they insert at the caret.
               For Each c In "XYZ"
                  wndProc.Invoke(box, {Message.Create(box.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)})
               Next
               Assert.Equal(HorizontalAlignment.Right, tb.TextAlign)
               ' The typed characters stand where they were typed: "Hallo" + "XYZ" + " 42". Right
               ' alignment changes only how the text is shown.
               Assert.Equal("HalloXYZ 42", tb.Text)
            End Sub)
   End Sub
End Class
