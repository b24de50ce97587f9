' Lets the user join text boxes and check boxes into one text box by dragging a line, auto-detects
' fields on the selected page's background image, and pushes print-option control values to the
' selected controls. Merging is driven by mouse down, move and up in that order: down sets
' mergeStartTb and mergeLine, move fills mergeObjects and colours them, and up consumes all three
' fields and resets them. Auto-detection runs on a worker thread while the UI thread pumps
' messages, then adds the results to the page and records them in per-page hash sets. The font
' link reads those hash sets later. Most edits run inside an undo container so that each one
' undoes in a single step.
#Region "Imports"

Imports System.Drawing.Drawing2D
Imports System.Threading
Imports AppWorkspace
Imports AppWorkspace.AppWorkspace
Imports AppWorkspace.Objects
Imports AppWorkspace.Util
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Advertising
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.Dokumente
Imports FormPrinter.App.Core.Helper
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Gui
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.FPControls
Imports FormPrinter.Gui_FP.Gui.FPControls.ToolPanels
Imports FormPrinter.Gui_FP.Gui.FPWindows.AnalyseWindows
Imports FormPrinter.Gui_FP.Gui.FPWindows.Dialogs
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.Gui_FP.GuiLogic.BarcodeCreator
Imports FormPrinter.Gui_FP.GuiLogic.ThreadLauncher2
Imports FormPrinter.Gui_FP.GuiLogic.Util
Imports Log4NetExtensions
Imports SmartThreadPool

#End Region

Namespace Gui_FP.Gui.FPWindows.MainForm
    ''' <summary>
    ''' Hauptansicht-Form
    ''' </summary>
    Partial Public NotInheritable Class MainWorkspaceForm
        Inherits System.Windows.Forms.Form

#Region "Merge von TBs"

        ''' <summary>
        ''' Initialisiert die Zusammenfügen-Features
        ''' </summary>
        Private Sub HandleMergeMouseDown(sender As Object, e As MouseEventArgs)
            ' Static, so this form instance creates the dotted pen once and reuses it for every
            ' merge line it draws.
            Static ny As Pen = New Pen(Color.FromArgb(192, 19, 19), 5) With {
                .DashStyle = DashStyle.Dot,
                .StartCap = LineCap.RoundAnchor,
                .EndCap = LineCap.RoundAnchor
                }

            ' Startpunkt checken
            Dim pos As PointF = AWS_Main.PointToCanvasClient(AWS_Main.PointToScreen(e.Location))
            ' The drag can only start on a SelTextBox under the cursor; on empty space
            ' mergeStartTb becomes Nothing and no line is created.
            mergeStartTb = GetMergeHoverObj(pos)

            ' ggf. vorhandene MergeLines entfernen, da hier in jedem Fall die Linien aus dem letzten Vorgang gelöscht werden sollen
            RemoveMergeLines()

            ' Without a start box mergeLine stays as RemoveMergeLines left it, so the move and up
            ' handlers treat the gesture as no drag.
            If Not mergeStartTb Is Nothing Then
                ' MergeLine erzeugen
                mergeLine = New MergeLine With {.LinePen = ny}
                ' Both endpoints start at the click position, so the line has zero length until
                ' the first mouse move.
                mergeLine.Endpoint(IEndContainer.Side.Startside) = pos
                mergeLine.Endpoint(IEndContainer.Side.Endside) = pos

                ' Merge-Linie einfügen
                Context.Formular.EnableUndoRedo = False
                ' The temporary line is added with undo recording switched off, so it never shows
                ' up as an undo step.
                Try
                    ' With no selected page the line is not drawn, but mergeLine is still set, so
                    ' the move and up handlers still run the merge.
                    If Not AWS_Main.SelectedPage Is Nothing Then
                        AWS_Main.SelectedPage.Objects.Add(mergeLine)
                    End If
                Finally
                    ' Set back to True in Finally, even if adding the line throws.
                    Context.Formular.EnableUndoRedo = True
                End Try

                ' bestehende Selektion aufheben
                AWS_Main.SelectedObjects.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Führt Aktionen im Bezug zum Zusammenfügen von Textblöcken aus
        ''' </summary>
        Private Sub HandleMergeMouseMove(sender As Object, e As MouseEventArgs)
            ' Konstanten festlegen
            Static mergeCursor As Cursor = New Cursor(Context.MainForm.GetType().Assembly.GetManifestResourceStream("FormPrinter.Merge.ico"))
            ' The same amber marks both the hovered start box and every box the line currently
            ' touches.
            Static cMergeObjectColor As Color = Color.FromArgb(255, 171, 3) ' Bernsteinfarbe

            Try
                ' Attribute
                Dim pos As PointF = AWS_Main.PointToCanvasClient(MousePosition)

                ' A non-Nothing mergeLine means a drag is in progress; otherwise the handler only
                ' shows hover feedback.
                If Not mergeLine Is Nothing Then
                    ' Zeichenvorgang für Linie unter Berücksichtigung der MergeLine-Restriktionen
                    Dim posStart As PointF = mergeLine.Endpoint(IEndContainer.Side.Startside)
                    ' The difference is stored as an Integer, so it is rounded before it is
                    ' compared with the clamp limit.
                    Dim dy As Integer = pos.Y - posStart.Y ' Abstand Startpunkt von der Maus

                    ' The end point may deviate from the start height by at most a 2° slope.
                    ' Example: 100 units to the right gives tan(2°)·100 ≈ 3.49.
                    Dim maxDeltaYDependsOnDeltaX As Single = Math.Tan(2 / 180 * Math.PI) * Math.Abs(posStart.X - pos.X)
                    ' A second cap of 60 % of the start box height. For a height of 20 the cap is
                    ' 12, so the example above stays at 3.49.
                    Dim maxDeltaYDependsOnControlHeight As Single = mergeStartTb.Height * 0.6
                    Dim maxDeltaY = Math.Min(maxDeltaYDependsOnDeltaX, maxDeltaYDependsOnControlHeight)

                    ' Example: with maxDeltaY 3.49 and the mouse 10 units below the start, the end
                    ' point is pinned to posStart.Y + 3.49.
                    If dy < -maxDeltaY Then
                        ' nach unten begrenzen
                        pos = New PointF(pos.X, posStart.Y - maxDeltaY)
                    ElseIf dy > maxDeltaY Then
                        ' nach oben begrenzen
                        pos = New PointF(pos.X, posStart.Y + maxDeltaY)
                    End If

                    ' The clamped point becomes the line end, and the rectangle between the two
                    ' end points chooses which boxes get merged.
                    mergeLine.Endpoint(IEndContainer.Side.Endside) = pos

                    ' bestimme die zu markieren Items.
                    Dim conditionedRectF As RectangleF = RectangleF.FromLTRB(Math.Min(pos.X, posStart.X),
                                                                         Math.Min(pos.Y, posStart.Y),
                                                                         Math.Max(pos.X, posStart.X),
                                                                         Math.Max(pos.Y, posStart.Y))
                    Console.WriteLine(conditionedRectF.Right.ToString())
                    ' The list is rebuilt from scratch on every move, so boxes the line no longer
                    ' touches drop out.
                    mergeObjects.Clear()
                    For Each ele In AWS_Main.SelPageObjects
                        ' Only text boxes and check boxes can be merged; other objects keep their
                        ' colour.
                        If TypeOf ele Is SelTextBox OrElse TypeOf ele Is SelCheckBox Then
                            Dim selControl = DirectCast(ele, SelectableControlBase)
                            ' The start box is always included, even when the flat rectangle of a
                            ' horizontal line does not reach it.
                            If selControl.Rect.IntersectsWith(conditionedRectF) Or selControl Is mergeStartTb Then
                                ' selektiertes Objekt oder neu markiertes Objekt
                                selControl.CustomNoThumbnailBackColor = cMergeObjectColor
                                ' mergeObjects therefore holds the start box whenever it is among
                                ' SelPageObjects, which HandleMergeMouseUp relies on.
                                mergeObjects.Add(ele)
                            Else
                                ' restliche Objekte
                                selControl.CustomNoThumbnailBackColor = Color.Transparent
                            End If
                        End If
                    Next
                Else
                    ' kein Zeichenvorgang
                    Dim tbHovered = GetMergeHoverObj(pos)

                    ' BackColor eventuell vorhanden markierte Objekte gleich wieder resetten
                    For Each ele In AWS_Main.SelPageObjects
                        ' Outside a drag, every selectable control's highlight is cleared first,
                        ' so only the box under the cursor stays marked.
                        Dim selControl = TryCast(ele, SelectableControlBase)
                        If Not selControl Is Nothing Then
                            selControl.CustomNoThumbnailBackColor = Color.Transparent
                        End If
                    Next

                    ' ImportantCursor shows the merge cursor only while a mergeable text box is
                    ' under the mouse.
                    If Not tbHovered Is Nothing Then
                        ' Button MouseOver - Cursor und Button markieren
                        AWS_Main.ImportantCursor = mergeCursor
                        tbHovered.CustomNoThumbnailBackColor = cMergeObjectColor
                    Else
                        AWS_Main.ImportantCursor = Cursors.Default
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Gibt das letzte SelTextbox, das zusammengefügt werden kann, für die jeweilige Position zurück.
        ''' </summary>
        ''' <param name="pos">Position an der das Objekt zu suchen ist</param>
        ''' <returns>zusammenzufügendes Objekt</returns>
        Private Function GetMergeHoverObj(pos As PointF) As SelTextBox
            ' A zero-size rectangle at the point. RectangleF.IntersectsWith uses strict
            ' comparisons, so only points inside a box hit it, not points on its edges.
            Dim posTopLeft As RectangleF = New RectangleF(pos, SizeF.Empty)
            ' LastOrDefault picks the last match in SelPageObjects order when boxes overlap, and
            ' returns Nothing when none matches.
            Return AWS_Main.SelPageObjects _
                .LastOrDefault(Function(ele) Not ele Is Nothing AndAlso (
                    TypeOf ele Is SelTextBox AndAlso DirectCast(ele, SelTextBox).Rect.IntersectsWith(posTopLeft)))
        End Function

        ''' <summary>
        ''' Fügt nach MouseUp alle markierten Objekte zu einer Textbox zusammen
        ''' </summary>
        Private Sub HandleMergeMouseUp()
            ' Verknüpfte Controls herausfinden
            If Not mergeLine Is Nothing Then
                ' Any failure in the merge, including the consistency check below, is reported to
                ' the user as a warning instead of being thrown.
                Try
                    ' ermittle
                    RemoveMergeLines()
                    ' The horizontal span starts with the start box and is widened to the
                    ' outermost left and right edges of all merge objects.
                    Dim leftPos As Single = mergeStartTb.Left
                    Dim rightPos As Single = mergeStartTb.Rect.Right
                    ' Sums MaxLength only over fixed-character-width text boxes; it is the weight
                    ' base for charWidthTotal.
                    Dim totalMaxLength As Integer = 0
                    ' Sums the widths of all merge objects; it is the weight base for the vertical
                    ' position.
                    Dim totalWidth As Single = 0

                    For Each ele In mergeObjects
                        If ele.Left < leftPos Then
                            leftPos = ele.Left
                        End If

                        If ele.Rect.Right > rightPos Then
                            rightPos = ele.Rect.Right
                        End If
                        totalWidth += ele.Width

                        Dim tempTB = TryCast(ele, SelTextBox)
                        If Not tempTB Is Nothing Then
                            If tempTB.CharWidthFixed Then
                                totalMaxLength += tempTB.MaxLength
                            End If
                        End If

                        ' The amber highlight is removed from every merged object, whether it is
                        ' kept or removed later.
                        ele.CustomNoThumbnailBackColor = Color.Transparent
                    Next

                    ' Nun Position und Maximallänge anpassen
                    Dim topPos As Single = 0
                    ' Top and bottom are width-weighted averages. Example: widths 40 and 60 with
                    ' tops 100 and 110 give 100·0.4 + 110·0.6 = 106.
                    Dim bottomPos As Single = 0
                    ' The combined character width is weighted by MaxLength. Example: MaxLength 4
                    ' and 6 with char widths 10 and 12 give 10·0.4 + 12·0.6 = 11.2.
                    Dim charWidthTotal As Single = 0

                    For Each ele As SelectableControlBase In mergeObjects
                        topPos += ele.Top * (ele.Width / totalWidth)
                        bottomPos += ele.Rect.Bottom * (ele.Width / totalWidth)

                        Dim tempTB = TryCast(ele, SelTextBox)
                        If Not tempTB Is Nothing Then
                            If tempTB.CharWidthFixed Then
                                charWidthTotal += tempTB.CharWidth * (tempTB.MaxLength / totalMaxLength)
                            End If
                        End If
                    Next

                    ' Maximallänge-Kombination nach Platzerfordernis und Eigenschaften anpassen
                    Context.Formular.UndoRedoManager.OpenUndoContainer("Elemente verbinden")

                    ' Everything from here until the container closes forms one undo step,
                    ' "Elemente verbinden".
                    Try
                        ' Only a start box with fixed character width gets a new MaxLength and an
                        ' adjusted width; otherwise it just spans leftPos..rightPos.
                        If mergeStartTb.CharWidthFixed Then
                            ' Guards the weighting above, which assumes the start box counted
                            ' towards totalMaxLength.
                            If Not mergeObjects.Contains(mergeStartTb) Then
                                Throw New InvalidOperationException("Inkonsistenter Zustand - die Merge-StartTb ist nicht in den MergeObjects enthalten.")
                            End If

                            ' Kann maximal so lang sein, wie in die Formularposition passt.
                            mergeStartTb.MaxLength = mergeStartTb.CharWidthMaxLength(charWidthTotal, rightPos - leftPos)

                            ' Kann zusätzlich maximal so lang sein, wie auf Seite vorhanden. Daher ggf. TB noch anpassen.
                            Dim startTbWidth As Single = mergeStartTb.CharWidthTbWidth(charWidthTotal, -1)

                            ' The tolerance compares floats. If the start box was the leftmost,
                            ' its left edge stays and the width grows to the right; otherwise the
                            ' right edge stays fixed.
                            If Math.Abs(mergeStartTb.Left - leftPos) < 0.0001 Then
                                ' linke Kante bleibt
                                rightPos = leftPos + startTbWidth
                            Else
                                ' rechte Kante bleibt
                                leftPos = rightPos - startTbWidth
                            End If
                        End If

                        ' The surviving start box takes over the combined rectangle; all other
                        ' merge objects are deleted next.
                        mergeStartTb.Rect = RectangleF.FromLTRB(leftPos, topPos, rightPos, bottomPos)

                        ' restliche Objekte entfernen
                        If Not AWS_Main.SelectedPage Is Nothing Then
                            ' Removes every merged object except the start box, inside the same
                            ' undo container.
                            AWS_Main.SelectedPage.Objects.RemoveRange(mergeObjects.Where(Function(elem) Not elem Is mergeStartTb).Cast(Of ISelectableObject)())
                        End If
                    Finally
                        ' Closed in Finally, so a failure part-way still leaves the container
                        ' balanced.
                        Context.Formular.UndoRedoManager.CloseUndoContainer()
                    End Try
                Catch ex As Exception
                    Context.Interactions.InformUser("Fehler beim Zusammenführen der Elemente", NotificationLevel.Warning)
                Finally
                    ' Cleanup runs on both success and failure, so a new drag always starts with
                    ' no line, an empty list and the default cursor.
                    RemoveMergeLines()
                    ' Clearing mergeLine ends the drag, so later mouse moves fall back to hover
                    ' feedback.
                    mergeLine = Nothing
                    mergeObjects.Clear()
                    AWS_Main.ImportantCursor = Cursors.Default
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Entfernt vorhandene MergeLines aus dem Formular
        ''' </summary>
        Private Shared Sub RemoveMergeLines()
            Context.Formular.EnableUndoRedo = False
            Try
                ' Scans every page, not just the selected one, so a line left on any page is
                ' removed.
                For Each p In Context.Formular.Pages
                    ' ToArray takes a snapshot, so removing items does not change the collection
                    ' being enumerated.
                    Dim lines = p.Objects.OfType(Of MergeLine)().ToArray()
                    For Each ln In lines
                        p.Objects.Remove(ln)
                    Next
                Next
            Finally
                ' Always set back to True afterwards, whatever its value was before the call.
                Context.Formular.EnableUndoRedo = True
            End Try
        End Sub

#End Region

#Region "Transfer-Lock steuern"

        ''' <summary>
        ''' Hebt die Selektion von Objekten auf
        ''' </summary>
        Private Sub DeselectSelObjects(sender As Object, e As EventArgs)
            ' Klick auf freie Fläche -> eventuelle Schablonenmarkierung aufheben
            If AWS_Main.SelectedObjects.Count > 0 Then
                ' Clearing only when something is selected skips needless work on clicks that
                ' change nothing.
                AWS_Main.SelectedObjects.Clear()
            End If
        End Sub

#End Region

#Region "Auto-Erkennung von Feldern (Text-/Kontrollkästchen)"

        ''' <summary>
        ''' Initialisierung der Hashsets, falls noch nicht vorhanden
        ''' </summary>
        ''' <param name="page">aktuelle formularseite</param>
        Private Sub InitializeAutoRecognizedHashset(page As AppWorkspacePage)
            ' Keine Hashsets vorhanden, die auto-erkannte TextBoxen oder Kontrollkästchen gruppiert sind
            If Not autoRecognizedCheckboxes.ContainsKey(page) Then
                ' Each page gets its own three sets, created on first use, so later lookups by
                ' page cannot fail on a missing key.
                autoRecognizedCheckboxes.Add(page, New HashSet(Of SelectableControlBase))
            End If

            If Not autoRecognizedLineTBs.ContainsKey(page) Then
                autoRecognizedLineTBs.Add(page, New HashSet(Of SelectableControlBase))
            End If

            If Not autoRecognizedRectTBs.ContainsKey(page) Then
                autoRecognizedRectTBs.Add(page, New HashSet(Of SelectableControlBase))
            End If
        End Sub

        ''' <summary>
        ''' Startet den Auto-Rekognition-Vorgang in einem Thread
        ''' </summary>
        Private Sub AutoRecognizeSelPage() Handles RMB_AutoRecognition.Click
            ' True, falls der Vorgang aktiv ist
            Static autoDetectActive As Boolean = False

            ' The internal routine pumps messages with Application.DoEvents, so a second click
            ' could re-enter; this flag turns that into a no-op.
            If Not autoDetectActive Then
                autoDetectActive = True
                Try
                    AutoRecognizeSelPageInternal()
                    ' Recorded whenever the internal routine returns without throwing, including
                    ' its early exits for a missing template, cancellation or no result.
                    Context.Config.SetPerformedAction(PerformedActions.PerformAutoRecogning)
                Finally
                    ' Reset in Finally, so an exception does not leave auto-detection blocked for
                    ' good.
                    autoDetectActive = False
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Kapselung des Auto-Recognizer-Vorgangs. Window-State-sicher.
        ''' </summary>
        Private Sub AutoRecognizeSelPageInternal()
            ' Without a form or the feature permission, nothing happens at all.
            If Not Context.Formular Is Nothing AndAlso Context.LicenseManager.HasPermissionAfterPromotion(Features.AutoRegognition) Then
                Dim page As AppWorkspacePage = AWS_Main.SelectedPage
                ' Using the tool with a demo licence sets a flag on the form project.
                If Context.LicenseManager.License.IsDemo Then
                    ' Nach Möglichkeit nicht mehr demofähig
                    Context.Formular.Flags(FormularProject.FormularProjectFlags.UsedProfessionalTestEditionTools) = True
                End If

                ' Für Kontrolle etwaiger Performancebelastungen
                Dim toCheckPerformance = New Stopwatch()
                ' The elapsed time decides which message a cancellation shows; the 5000 ms
                ' threshold is below.
                toCheckPerformance.Start()

                ' Rückgabewerte des Threads
                Dim returnedCheckBoxes As HashSet(Of SelectableControlBase) = Nothing
                ' The worker thread's closure fills these locals; they are read only after Join
                ' confirms the thread has ended.
                Dim returnedLineTBs As HashSet(Of SelectableControlBase) = Nothing
                Dim returnedRectTBs As HashSet(Of SelectableControlBase) = Nothing

                ' Benutzer-informieren
                Me.Cursor = Cursors.WaitCursor

                ' Detection needs the page's background image; without one the user is sent to
                ' pick a template and nothing else runs.
                If page.BackgroundImage Is Nothing Then
                    ' muss auch hier sein
                    MsgBox("Bitte wählen Sie zunächst eine Formularschablone, bevor Sie die Auto-Erkennung starten.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                    SelPage_ChangeSchablone()
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                ' Struktur vorbereiten
                InitializeAutoRecognizedHashset(page)

                ' Auto-DetectionVorgang anstoßen
                Dim recResult = -1
                ' Flags the worker thread sets instead of throwing, because exceptions on that
                ' thread would not reach this method.
                Dim analyzeErrorOccured = False
                Dim analyzeCancelled As Boolean = False
                Dim outOfMemoryExceptionOccured As Boolean = False
                ' The dialog's cancel callback signals this token, which is passed to
                ' RecognizeFields.
                Dim tokenSource As CancellationTokenSource = New CancellationTokenSource
                Dim ts As Thread = New Thread(Sub()
                                                  Try
                                                      ' The resolution and pixel bounds of the template
                                                      ' are passed in, and the three buckets come back
                                                      ' through the ByRef-style arguments.
                                                      recResult = RecognizeFields(App.Common.Utils.Extensions.Resolution(page.BackgroundImage),
                                                                        page.BackgroundImage.GetBounds(GraphicsUnit.Pixel),
                                                                        returnedRectTBs,
                                                                        returnedLineTBs,
                                                                        returnedCheckBoxes,
                                                                        tokenSource,
                                                                        Sub(fieldsDetected)
                                                                            ' nichts tun
                                                                        End Sub)
                                                  Catch ex As RecognitionRestartException
                                                      ' Wird ausgelöst, wenn Rekognition mindestens einmal wiederholt werden musste. Übergebe bestes Ergebnis.
                                                      recResult = ex.BestRecognitionResult
                                                      ' When detection had to restart, the exception
                                                      ' carries the best result found, and it is used like
                                                      ' a normal return.
                                                      returnedRectTBs = ex.BestRecognitionRectBucket
                                                      returnedLineTBs = ex.BestRecognitionLineBucket
                                                      returnedCheckBoxes = ex.BestRecognitionCheckBoxes
                                                  Catch ex As AnalyseCancelledException
                                                      ' Wenn der Benutzer die Analyse abbricht.
                                                      analyzeCancelled = True
                                                  Catch ex As OutOfMemoryException
                                                      ' Kann die Analyse nicht fertig durchgeführt werden, weil nicht genügend Arbeitsspeicher verfügbar ist.
                                                      analyzeErrorOccured = True
                                                      ' Out of memory sets both flags, so it gets its own
                                                      ' message instead of the generic error text.
                                                      outOfMemoryExceptionOccured = True
                                                  Catch ex As Exception
                                                      ' unbekannter Fehler
                                                      analyzeErrorOccured = True
                                                  End Try
                                              End Sub)

                Dim procWindow = New ProcessWindow()

                procWindow.ProcessStatus = "Formular wird analysiert..."
                ' If the thread cannot start, the method resets the cursor and leaves; the dialog
                ' is never shown.
                If Not ThreadLauncher2.StartThreadWithFailMsg(ts) Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                ' The dialog runs without blocking, and its cancel action only signals the token;
                ' the thread decides when to stop.
                procWindow.ShowDialogAsync(1000, New Rectangle(Me.Location, Me.Size), Sub()
                                                                                          tokenSource.Cancel()
                                                                                      End Sub)

                ' geschlossen, wenn Thread und Dialog beendet sind
                While Not ts.Join(50)
                    ' Polls every 50 ms and pumps messages, so the progress dialog and the cancel
                    ' button keep responding.
                    Application.DoEvents()
                End While
                procWindow.CloseDialog()
                ' Focus returns to the main form after the progress dialog closes.
                Me.Focus()
                Me.Cursor = Cursors.Default

                ' Analyse ggf. beendet?
                If analyzeCancelled Then
                    ' abhängig vom Zeitpunkt unterschiedlich melden
                    If toCheckPerformance.ElapsedMilliseconds >= 5000 Then
                        MsgBox("Der Analysevorgang wurde abgebrochen. Wenden Sie sich an den Support, falls die Analyse nur bei diesem Formular so lange dauert; möglicherweise ist die Analyse in eine Endlosschleife geraten.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                    Else
                        MsgBox("Der Analysevorgang wurde abgebrochen.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                    End If
                    ' On cancellation or error nothing is added to the page, and the undo history
                    ' stays unchanged.
                    Exit Sub
                ElseIf analyzeErrorOccured Then
                    If outOfMemoryExceptionOccured Then
                        MsgBox("Für die Analyse ist nicht genügend Arbeitsspeicher verfügbar.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    Else
                        MsgBox("Bei der Analyse ist ein unbekannter Fehler aufgetreten. Manchmal kann es helfen, das Formular erneut einzuscannen.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    End If
                    Exit Sub
                End If

                ' An empty result produces one of three messages, chosen by whether this page
                ' already holds auto-detected elements.
                If Not returnedCheckBoxes.Any() AndAlso
                        Not returnedLineTBs.Any() AndAlso
                        Not returnedRectTBs.Any() Then
                    ' nicht erfolgreich
                    If Not (Not autoRecognizedCheckboxes(page).Any() AndAlso Not autoRecognizedLineTBs(page).Any()) OrElse
                        autoRecognizedRectTBs(page).Any() Then
                        ' bereits etwas gefunden
                        MsgBox("Es wurden keine weiteren Elemente gefunden.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                    Else
                        ' noch nichts gefunden
                        If page.Objects.Count > 0 AndAlso recResult > 0 Then
                            ' recResult>0: Positionen sind durch vorhandene Elemente blockiert
                            MsgBox("Es konnten keine Textfelder oder Kontrollkästchen gefunden werden, deren Positionen nicht durch ein bereits vorhandenes Element im Formular blockiert sind." & vbNewLine &
                                   "Entfernen Sie ggf. zunächst die vorhandenen Elemente aus der Formularseite und führen Sie dann die Auto-Erkennung erneut aus.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                        Else
                            ' normaler Misserfolgsfall
                            MsgBox("Es wurden keine geeigneten Linien oder Rechtecke erkannt. Wenn die Schrift im Formular eher klein ist, hilft es möglicherweise, die Schriftgröße zu veringern (Link unterhalb des Auto-Erkennung-Buttons)." & vbNewLine &
                                   "Wenden Sie sich an den Support, wenn Sie der Meinung sind, dass die Erkennung grob fehlerhaft ist.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                        End If

                    End If
                    Exit Sub
                End If

                ' Einfügen von Objekten in der Seite
                Me.Cursor = Cursors.WaitCursor

                ' protokollieren, dass Elemente in der jeweiligen Gruppe aus der Auto-Erkennung stammen
                Context.Formular.UndoRedoManager.OpenUndoContainer("Auto-Erkennung")
                ' All three kinds are added inside one "Auto-Erkennung" undo container, so a
                ' single undo removes the whole batch.
                page.Objects.AddRange(returnedLineTBs.Cast(Of ISelectableObject)())
                page.Objects.AddRange(returnedRectTBs.Cast(Of ISelectableObject)())
                page.Objects.AddRange(returnedCheckBoxes.Cast(Of ISelectableObject)())

                ' Each added element is also recorded in the page's sets, which the font link uses
                ' to find auto-detected text boxes later.
                For Each cb In returnedCheckBoxes
                    autoRecognizedCheckboxes(page).Add(cb)
                Next

                For Each lTB In returnedLineTBs
                    autoRecognizedLineTBs(page).Add(lTB)
                Next

                For Each rTB In returnedRectTBs
                    autoRecognizedRectTBs(page).Add(rTB)
                Next

                ' Fertigstellung
                Context.Formular.UndoRedoManager.CloseUndoContainer()
                Me.Cursor = Cursors.Default

                ' The stopwatch only decides the cancellation message; its final value is not used
                ' after this.
                toCheckPerformance.Stop()
            End If
        End Sub

        ''' <summary>
        ''' Ändert die Schriftart der auto-erkannten Textfelder der aktuellen Seite und bietet bei kleinerer Schrift eine erneute Erkennung an.
        ''' </summary>
        Private Sub LL_AutoDetectionFont_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_AutoRecognitionFont.LinkClicked
            ' The whole action requires the auto-detection permission; without it the link does
            ' nothing.
            If Context.LicenseManager.HasPermissionAfterPromotion(Features.AutoRegognition) Then
                ' Lizenz vorhanden
                Dim page As AppWorkspacePage = AWS_Main.SelectedPage

                ' nur die Seite, auf der wir uns gerade befinden
                Dim newFont As Font = Global.FormPrinter.Gui_FP.Gui.Dialogs.Dialogs.ShowDialog_Font(Context.Formular.LastSettedFont)

                ' A cancelled dialog (Nothing) or the same font leaves everything unchanged.
                If Not newFont Is Nothing AndAlso Not newFont.Equals(Context.Formular.LastSettedFont) Then
                    ' A new detection run is offered only when the new font is smaller in height
                    ' than the previous one.
                    Dim reRunAllowed As Boolean = newFont.Height < Context.Formular.LastSettedFont.Height

                    ' mehrere Änderungen protokollieren
                    Context.Formular.UndoRedoManager.OpenUndoContainer()
                    ' Storing the new font and restyling the boxes form one undo step.
                    Try
                        ' Größe der Schriftart ändern
                        Dim oldFont As Font = Context.Formular.LastSettedFont
                        ' The new font is stored before the boxes change, and the old one is kept
                        ' so ChangeFont gets both.
                        Context.Formular.LastSettedFont = newFont
                        ' Makes sure the page's sets exist before they are read, even if detection
                        ' never ran on this page.
                        InitializeAutoRecognizedHashset(page)

                        ' Ändert die Schriftart für alle auto-erkannten Textfelder der Seite
                        ChangeFont(autoRecognizedLineTBs(page).Concat(autoRecognizedRectTBs(page)),
                                   newFont,
                                   oldFont)
                    Finally
                        ' mehrere Änderungen protokollieren
                        Context.Formular.UndoRedoManager.CloseUndoContainer()
                    End Try

                    ' Ist eine Kleinere Schriftgröße eingeführt worden, ist eine Neuanalyse sogar erwünscht
                    If autoRecognizedCheckboxes.ContainsKey(page) AndAlso reRunAllowed Then
                        If MsgBox("Soll erneut nach Elementen im Formular gesucht werden?", MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then
                            ' Goes through the reentrancy guard, so this cannot start while
                            ' another detection run is active.
                            AutoRecognizeSelPage()
                        End If
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Startet bei Klick auf den Freischalten-Link die Lizenzfreischaltung für die Auto-Erkennung
        ''' </summary>
        Private Shared Sub PB_LicenseAutoRecognition_MouseDown(sender As Object, e As MouseEventArgs) Handles PB_LicenseAutoRecognition.MouseDown
            ' Only clicks with X from 28 up to but not including 138 and Y from 75 up to but not
            ' including 102 on the picture box count.
            If e.X >= 28 And e.X < 138 AndAlso e.Y >= 75 And e.Y < 102 Then
                ' "Jetzt freischalten"-Link
                Context.LicenseManager.HasPermissionAfterPromotion(Features.AutoRegognition)
            End If
        End Sub

#End Region

#Region "Druckoptionen aktualisieren"

        Private Sub HandleSkipForPrintAndExportFlagChanged() Handles CB_SkipForPrintAndExport.CheckedChanged
            ' While FlagUpdateControlDependingFunctionality is set, the checkbox change is not
            ' copied to the controls and no undo container is opened.
            If Not FlagUpdateControlDependingFunctionality Then
                ' Werte durchreichen.
                Context.Formular.UndoRedoManager.OpenUndoContainer()
                ' Every selected control gets the same value, grouped into one undo step.
                For Each ctrl In SelectedFocusedControls
                    ctrl.SkipForPrintAndExport = CB_SkipForPrintAndExport.Checked
                Next
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End If
        End Sub

        Private Sub ChangeTextAlign(newAlign As HorizontalAlignment)
            If Not FlagUpdateControlDependingFunctionality Then
                ' Werte durchreichen.
                Context.Formular.UndoRedoManager.OpenUndoContainer()
                For Each ctrl In SelectedFocusedControls
                    ' Controls that do not implement IAlignable are skipped without an error.
                    If TypeOf ctrl Is IAlignable Then
                        DirectCast(ctrl, IAlignable).TextAlign = newAlign
                    End If
                Next
                Context.Formular.UndoRedoManager.CloseUndoContainer()
                ' Refreshes the dependent UI from the new state after the alignment change.
                UpdateControlDependingFunctionality()
            End If
        End Sub

        Private Sub HandleNeedContentFlagChanged() Handles CB_NeedContent.CheckedChanged
            If Not FlagUpdateControlDependingFunctionality Then
                ' Werte durchreichen.
                Context.Formular.UndoRedoManager.OpenUndoContainer()
                ' OfType filters out selected controls that have no NeedContent property.
                For Each ctrl In SelectedFocusedControls.OfType(Of INeedContent)()
                    ctrl.NeedContent = CB_NeedContent.Checked
                Next
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End If
        End Sub

        Private Sub HandleMaxLengthCB_Changed() Handles CB_MaxLength.CheckedChanged
            If Not FlagUpdateControlDependingFunctionality Then
                UpdateTextBoxMaxLenth()
            End If
        End Sub

        ''' <summary>
        ''' With nothing selected, the spinner value is not pushed anywhere.
        ''' </summary>
        Private Sub HandleMaxLengthChanged() Handles NUP_Zeichenbegrenzung.ValueChanged
            If Not FlagUpdateControlDependingFunctionality AndAlso SelectedFocusedControls.Length > 0 Then
                ' A positive limit ticks the checkbox and zero unticks it. If the state flips, the
                ' checkbox handler runs UpdateTextBoxMaxLenth once before the call below.
                If NUP_Zeichenbegrenzung.Value > 0 Then
                    CB_MaxLength.CheckState = CheckState.Checked
                Else
                    CB_MaxLength.CheckState = CheckState.Unchecked
                End If
                UpdateTextBoxMaxLenth()
            End If
        End Sub

#End Region

    End Class

End Namespace
