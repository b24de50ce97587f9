' Shows a start window listing recently opened forms with a preview image, and lets the user open
' one, create a new form, or open a file through a dialog. Selecting a list item sets the
' Thumbnail property, which follows that item's ThumbnailChanged event and picks the image to
' show. HandleThumbnailChanged stores that image in _thumbnailImage and signals _thumbnailChanged.
' A background thread started on Shown waits for the signal and cross-fades the picture box from
' the old image to the new one. The constructor must set Thumbnail before the thread starts,
' because the thread reads _thumbnailImage's size as its first step.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration.Settings
Imports FormPrinter.Gui_FP.Gui.Theme

Namespace Gui_FP.Gui.FPWindows
Public Class Launcher


	'Bildobjekt mit Thumbnaildaten
	Private _ThumbnailImg As Image

	'Thumbnailgröße
	Private ReadOnly _thumbnailImgSize As Size

	'gezeigtes Thumbnailbild
	Private _thumbnailImage As Image

	'zugrunde liegendes Ojbekt
	Private _Thumbnail As FilePreview


	'Thread zum Wegblenden des alten Bildes.
	Private ReadOnly _animateThumbnailChangeThread As Thread = New Thread(AddressOf FadeThumbnailThread)

	'Event, sobalt sich das Thumbnailbild geändert hat
	Private ReadOnly _thumbnailChanged As AutoResetEvent = New AutoResetEvent(False)

	Public Sub New()
		InitializeComponent()
		Me.StartPosition = FormStartPosition.CenterScreen
		' List rows are drawn by this form, so their height is scaled by the Windows display
		' factor to keep text from clipping on high-DPI screens.
		LB_LastOpened.ItemHeight *= SystemUtils.WindowsScaleFactor.Y

		' The picture box size is captured once, and every preview, placeholder and fade frame is
		' built at this size.
		_thumbnailImgSize = PB_Thumbnail.Size
		' Setting Nothing always runs HandleThumbnailChanged, so _thumbnailImage holds the empty
		' placeholder and the event is already signalled before the fade thread first reads it.
		Me.Thumbnail = Nothing
	End Sub

	Private Sub Startbildschirm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		_animateThumbnailChangeThread.Name = "Launcher_AnimationBlendingThread"
		' Mono closes no owned window when its owner closes, so the thread must not keep the program alive.
		_animateThumbnailChangeThread.IsBackground = True
		' If the thread cannot start, the list still works, but previews never appear.
		If Not ThreadLauncher.StartThread(_animateThumbnailChangeThread) Then _
			MsgBox("Die Vorschau der Formulare konnte nicht erstellt werden. Zu wenig Arbeitsspeicher.",
				   MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)

		With [Global].Style.CurrentStyle
			.SetRibbonButtonStyle(RMB_NewFormular)
			.SetRibbonButtonStyle(RMB_OpenFormular)
		End With
		LB_LastOpened.Items.Clear()
		' The entries are FilePreview objects; the handlers below cast SelectedItem back to that
		' type.
		LB_LastOpened.Items.AddRange(Context.Config.LastOpenForms.ToArray())
		CB_ShowStartupWindow.Checked = Context.Config(FlagProperties.ShowStartupWindow)
		L_No_Items.Visible = LB_LastOpened.Items.Count = 0
		Me.Focus()
		' Selecting the first entry raises SelectedIndexChanged, which loads that entry's preview
		' straight away.
		If LB_LastOpened.Items.Count > 0 Then _
			LB_LastOpened.SelectedIndex = 0
		LB_LastOpened.Focus()
		' The update window keeps focus if it is open, so the start window does not cover it.
		If My.Forms.Updates.Visible Then _
			My.Forms.Updates.Focus()
	End Sub
	Private Sub Startbildschirm_DisposedOrClosed(sender As Object, e As EventArgs) _
		Handles Me.FormClosed, Me.Disposed
		' The fade thread ends through its ThreadInterruptedException catch when it is
		' interrupted, including while it blocks in WaitOne or Sleep.
		_animateThumbnailChangeThread.Interrupt()
		' Disposed is raised by Dispose itself, so disposing again from there would recurse.
		If Not Disposing AndAlso Not IsDisposed Then MyBase.Dispose()
	End Sub

	Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
											   ByVal keyData As System.Windows.Forms.Keys) As Boolean
		' Escape closes the window and is reported as handled, so no control processes it further.
		If keyData = Keys.Escape Then
			Me.Close()
			Return True
		End If
		Return MyBase.ProcessCmdKey(msg, keyData) Or keyData = Keys.Escape
	End Function

	Private Sub neue_Vorlage(sender As Object, e As EventArgs) _
		Handles RMB_NewFormular.Click

	End Sub
	Private Sub Vorlage_öffnen(sender As Object, e As EventArgs) _
		Handles RMB_OpenFormular.Click

	End Sub

	'Lädt eine vorhandenes Formular
	Private Sub Vorlage_öffnen() _
		Handles RMB_OpenFormular.Click
		Dim _path As String = Dialogs.Dialogs.ShowDialog_OpenFormular()
		If _path IsNot Nothing Then
			LadeFormular(_path)
		End If
	End Sub
	Private Sub neue_Vorlage() _
		Handles RMB_NewFormular.Click
		' The window closes before the new project is created, so the wait cursor is shown only
		' briefly.
		Me.Cursor = Cursors.WaitCursor
		Me.Close()
		Context.MainForm.Formular_NewProject()
	End Sub

	Private Sub LadeFormular(path As String)
		' The window stays open when opening fails, so the user can pick another entry.
		If Context.MainForm.Formular_Open(path) Then _
			Me.Close()
	End Sub

	'Hebt die ListboxItems bei MouseOver auf
	Private Sub LB_LastForms_MouseMove(sender As Object, e As MouseEventArgs) _
		Handles LB_LastOpened.MouseMove
		' IndexFromPoint returns -1 when the pointer is below the last row; the hand cursor marks
		' a real hit, and left clicks use it to decide whether to open.
		Dim _index As Integer = LB_LastOpened.IndexFromPoint(e.Location)
		If LB_LastOpened.Items.Count = 0 Then _
			_index = -1
		LB_LastOpened.Cursor = If(_index = -1, Cursors.Default, Cursors.Hand)
		' With no hit, the last row stays selected instead of clearing the selection. For example,
		' with 3 items the index becomes 2; with no items it stays -1.
		If _index = -1 Then _
			_index = LB_LastOpened.Items.Count - 1
		LB_LastOpened.SelectedIndex = _index
	End Sub

	'Room benutzerdifinert zu zeichnen
	Private Sub LB_LastForms_DrawItem(sender As Object, e As DrawItemEventArgs) _
		Handles LB_LastOpened.DrawItem
		' Each row's background is cleared first, because the styled draw call uses a transparent
		' back colour.
		Using _drawBrush = New SolidBrush(LB_LastOpened.BackColor)
			e.Graphics.FillRectangle(_drawBrush, e.Bounds)
		End Using

		With LB_LastOpened
			Dim flag As Boolean = True
			' DrawItem can be raised with index -1 for an empty list; only the background is
			' painted then.
			If e.Index > -1 Then
				[Global].Style.CurrentStyle.DrawStyledItem(e, .Items(e.Index).ToString(), Color.Transparent, If(flag, .ForeColor, Color.Gray))
			End If


		End With
	End Sub

	'Bührt Enter und öffnet das ausgewählte Formular
	Private Sub LB_LastForms_KeyDown(sender As Object, e As KeyEventArgs) _
		Handles LB_LastOpened.KeyDown
		If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
			OpenSelectedFormular()
		End If
	End Sub

	'Löst das Klickevent auf LB_lastForms aus
	Private Sub LB_LastForms_MouseDown(sender As Object, e As MouseEventArgs) _
		Handles LB_LastOpened.MouseDown
		' A left click opens the form only when the pointer is over a row; any other button opens
		' the context menu at the click point.
		If e.Button = MouseButtons.Left Then
			If LB_LastOpened.Cursor = Cursors.Hand Then _
				OpenSelectedFormular()
		Else
			CMS_LastForms.Show(LB_LastOpened.PointToScreen(e.Location))
		End If
	End Sub

	'Lädt das ausgewählte Formular
	Private Sub OpenSelectedFormular()
		If LB_LastOpened.SelectedItem IsNot Nothing Then
			' If building FileInfo throws, for example on a malformed path, existsflag stays True
			' and opening is still attempted with the stored path.
			Dim existsflag As Boolean = True
			Dim item As FilePreview = CType(LB_LastOpened.SelectedItem, FilePreview)
			Dim dateiname As String = LB_LastOpened.SelectedItem.ToString
			Try
				Dim fileinfo = New FileInfo(item.Path)
				existsflag = fileinfo.Exists
				dateiname = fileinfo.Name
			Catch ex As Exception

			End Try
			If existsflag Then
				LadeFormular(CType(LB_LastOpened.SelectedItem, FilePreview).Path)
			Else
				' The user is only offered removal of the stale entry; nothing is removed without
				' confirmation.
				If MsgBox("Die Datei """ & dateiname & """ existiert nicht mehr. Möchten Sie den Verweis darauf aus der ""Zuletzt geöffnet""-Liste entfernen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then RemoveSelItem()
			End If
		End If
	End Sub

	'Ändert die Vorschau des Ausgewählten Items
	Private Sub LB_LastOpened_SelectedIndexChanged(sender As Object, e As EventArgs) _
		Handles LB_LastOpened.SelectedIndexChanged
		Try
			TT_Simple.Hide(LB_LastOpened)
			' The full path appears as a tooltip only when the pointer is over a row, not when the
			' selection changes by keyboard.
			TT_Simple.SetToolTip(LB_LastOpened, If(LB_LastOpened.Cursor = Cursors.Hand AndAlso LB_LastOpened.SelectedItem IsNot Nothing, CType(LB_LastOpened.SelectedItem, FilePreview).Path, ""))
			Me.Thumbnail = CType(LB_LastOpened.SelectedItem, FilePreview)
		Catch ex As Exception
			'Catch all, die nicht handelbaren Exceptions zu fangen
		End Try
	End Sub

	'Lädt das ausgewählte Formular
	Private Sub CMS_FormularÖffnen_Click(sender As Object, e As EventArgs) _
		Handles CMS_FormularÖffnen.Click
		OpenSelectedFormular()
	End Sub

	'Öffnet den Pfad des ausgewählten Listenelements im Explorer
	Private Sub OpenSelItemPath() _
		Handles TSM_OpenFormularPath.Click
		Try
			Dim path As String = CType(LB_LastOpened.SelectedItem, FilePreview).Path
			If File.Exists(CType(LB_LastOpened.SelectedItem, FilePreview).Path) Then
				' The /select switch opens an Explorer window with the file highlighted.
				Process.Start("explorer.exe", String.Format("/e,/select,""{0}""", path))
			Else
				MsgBox("Das Formular kann nicht mehr in folgendem Pfad gefunden werden:" & vbCrLf & vbCrLf & path, MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
			End If
		Catch ex As Exception
			MsgBox("Der Formularpfad konnte nicht geöffnet werden.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
		End Try
	End Sub

	'Entfernt das Listenelement aus der Liste
	Private Sub RemoveSelItem() _
		Handles CMS_remove.Click
		If LB_LastOpened.SelectedItem Is Nothing Then Return
		' The entry is removed from the configuration as well as from the list, so it does not
		' return the next time the window opens.
		Context.Config.RemoveLastOpenForm(CType(LB_LastOpened.SelectedItem, FilePreview).Path)
		LB_LastOpened.Items.Remove(LB_LastOpened.SelectedItem)
		' After a removal, the first remaining entry is selected, or none if the list is empty.
		LB_LastOpened.SelectedIndex = If(LB_LastOpened.Items.Count > 0, 0, -1)
		L_No_Items.Visible = LB_LastOpened.Items.Count = 0
	End Sub

	''' <summary>
	''' Ermittelt das angezeigte Thumbnailobjekt
	''' </summary>
	Public Property Thumbnail As FilePreview
		Get
			Return _Thumbnail
		End Get
		Set(value As FilePreview)
			' Setting Nothing always refreshes the image, even when the value was already Nothing.
			' A different non-null preview switches the subscription; an equal preview is ignored.
			If value Is Nothing OrElse Not value.Equals(Me.Thumbnail) Then
				' The handler is created once and reused, so RemoveHandler gets the same delegate
				' that AddHandler attached, and the old preview stops notifying this form.
				Static thumbnailChangedHandler As EventHandler(Of EventArgs) = Sub(sender As Object, e As EventArgs)
																				   HandleThumbnailChanged()
																			   End Sub
				If Me.Thumbnail IsNot Nothing Then _
					RemoveHandler Me.Thumbnail.ThumbnailChanged, thumbnailChangedHandler
				_Thumbnail = value
				If Me.Thumbnail IsNot Nothing Then _
					AddHandler Me.Thumbnail.ThumbnailChanged, thumbnailChangedHandler
				Me.HandleThumbnailChanged()
			End If
		End Set
	End Property

	''' <summary>
	'''   Signalisiert, dass sich ein Bild geändert hat. Das Control wir nicht neu zeichnen, wenn es in der Zwischenzeit
	'''   deaktiviert wurde oder der Thread nicht in der Lage war, eine Vorschau des gleichen Bildes zu erstellen.
	''' </summary>
	Private Sub HandleThumbnailChanged()
		' There are three cases: no entry gives the empty image; an entry without an image gives
		' "not available" once its thumbnail is up to date and "pending" until then; otherwise the
		' image is scaled into a framed thumbnail.
		If Me.Thumbnail Is Nothing Then
			_thumbnailImage = Me.EmptyThumbnailImg
		ElseIf Me.Thumbnail.Thumbnail Is Nothing Then
			_thumbnailImage = If(Me.Thumbnail.ThumbnailUpToDate,
										  Me.NotAvailableThumbnailImage, Me.PendingThumbnailImg)
		Else
			_thumbnailImage = MakeThumbnailImg(Me.Thumbnail.Thumbnail, _thumbnailImgSize)
		End If
		' The fade thread wakes on this signal. The AutoResetEvent keeps a signal set while no one
		' waits, so a change made during a fade still starts the next fade.
		_thumbnailChanged.Set()
	End Sub


	''' <summary>
	''' Erstellt eine Thumnail-Bild
	''' </summary>
	''' <param name="img">Image</param>
	''' <param name="thumbnailSize">Rendergröße</param>
	Private Shared Function MakeThumbnailImg(img As Image, thumbnailSize As Size) As Image
		If img Is Nothing Then Throw New ArgumentNullException("img")
		Dim thumb As Bitmap = New Bitmap(thumbnailSize.Width, thumbnailSize.Height)
		Using g As Graphics = Graphics.FromImage(thumb)
			Dim shadowMargin As Padding = New Padding(3, 3, 4, 4).Multiply(SystemUtils.WindowsScaleFactor.X)
			' The renderer is built once for the whole program, using the margin from the first
			' call.
			Static shadowFrameRenderer As ShadowFrameRenderer = New ShadowFrameRenderer(shadowMargin)

			' The smaller of the two ratios keeps the aspect ratio. For example, an 800x400 image
			' in a 200x150 box gives min(0.25, 0.375) = 0.25, so 200x100 before the shadow margin
			' is removed.
			Dim relativeSize As Double = Math.Min(CDbl(thumbnailSize.Width) / img.Width, CDbl(thumbnailSize.Height) / img.Height)
			Dim contentSize As Size = img.Size.Multiply(CSng(relativeSize)).Shrink(shadowMargin)
			' The leftover space is split evenly, so the framed image is centred; in that example
			' the spare height falls equally above and below.
			Dim contentFrame = New RectangleF(New PointF(CSng((thumbnailSize.Width - contentSize.Width) / 2D), CSng((thumbnailSize.Height - contentSize.Height) / 2D)), contentSize)
			shadowFrameRenderer.RenderShadowFrame(g, contentFrame)
			g.DrawImage(img, contentFrame)

		End Using
		Return thumb
	End Function
	''' <summary>
	'''   zeigt Bild an, wie bei nicht vorhandenem Thumbnail
	''' </summary>
	Private ReadOnly Property EmptyThumbnailImg As Image
		Get
			' Each placeholder is rendered once on first use and reused, so switching between
			' entries does not rebuild them.
			Static emptyImg As Image = GenerateErrorThumbnail("", _thumbnailImgSize)
			Return emptyImg
		End Get
	End Property

	''' <summary>
	'''   Zeigt Bild an, wenn der Thumbnail für dieses Bild nicht erstellt werden kann.
	''' </summary>
	Private ReadOnly Property NotAvailableThumbnailImage As Image
		Get
			Static notAvailableImg As Image = GenerateErrorThumbnail("Keine Vorschau verfügbar", _thumbnailImgSize)
			Return notAvailableImg
		End Get
	End Property

	''' <summary>
	'''   Zeigt Bild an, wenn es nicht mehr vorliegt
	''' </summary>
	Private ReadOnly Property PendingThumbnailImg As Image
		Get
			Static pendingImg As Image = GenerateErrorThumbnail("Vorschau wird geöffnet...", _thumbnailImgSize)
			Return pendingImg
		End Get
	End Property

	''' <summary>
	'''   Erstellt Bild mit Ladehinweis bei nicht abgefragtem Bild
	''' </summary>
	Private Shared Function GenerateErrorThumbnail(message As String, size As Size)
		Dim thumbimg As Image = New Bitmap(size.Width, size.Height)
		Using g = Graphics.FromImage(thumbimg)
			Using font As New Font("Arial", 10), sf = New StringFormat With {.Alignment = StringAlignment.Center,
																			 .LineAlignment = StringAlignment.Center}
				g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
				' The message is centred both ways in the full bitmap, with black antialiased text
				' on a transparent background.
				g.DrawString(message, font, Brushes.Black, New Rectangle(0, 0, thumbimg.Width, thumbimg.Height), sf)
			End Using
		End Using
		Return thumbimg
	End Function

	''' <summary>
	'''   Wartet darauf, dass sich das Thumbnailbild ändert und mischt zwischen dem bisheringen und neuen Bild.
	''' </summary>
	Private Sub FadeThumbnailThread()
		Try
			' bmp is the working canvas; its size comes from the placeholder set in the
			' constructor, which matches the picture box.
			Using bmp As Bitmap = New Bitmap(_thumbnailImage.Width, _thumbnailImage.Height)
				' The picture box always gets its own clone, so the thread can keep drawing into
				' bmp while the UI thread paints.
				Me.PB_Thumbnail.Invoke(New MethodInvoker(Sub() Me.PB_Thumbnail.Image = bmp.Clone()))
				Do
					_thumbnailChanged.WaitOne()
					' The target image is taken once, so the fade can detect a newer change by
					' comparing references.
					Dim newImg As Image = _thumbnailImage
					Using oldClone As Image = bmp.Clone()
						Using g As Graphics = Graphics.FromImage(bmp)
							' Alpha steps through 0.25, 0.5, 0.75 and 1.0, giving four frames
							' about 20 ms apart. The old image fades out at 1 - alpha as the new
							' one fades in.
							Dim alpha As Single = 0.25F
							Do
								g.Clear(Color.Transparent)
								Using oldFrame As Image = SetImageAlpha(oldClone, 1 - alpha), newFrame As Image = SetImageAlpha(newImg, alpha)
									g.DrawImage(oldFrame, Point.Empty)
									g.DrawImage(newFrame, Point.Empty)
								End Using
								' The frame being replaced is disposed only after the picture box
								' has switched to the new clone, so the UI never paints a disposed
								' bitmap.
								Dim oldImg As Bitmap = DirectCast(Me.PB_Thumbnail.Image, Bitmap)
								Dim clone As Bitmap = bmp.Clone()
								Me.PB_Thumbnail.Invoke(New MethodInvoker(Sub() Me.PB_Thumbnail.Image = clone))
								If oldImg IsNot Nothing Then oldImg.Dispose()
								oldImg = Nothing

								Thread.Sleep(20)
								' A newer image stops this fade early. The next fade then starts
								' from the half-blended canvas, and the pending signal wakes it at
								' once.
								If (newImg IsNot _thumbnailImage) Then Exit Do
								alpha += 0.25F
							Loop Until alpha > 1
						End Using
					End Using
					' Update forces an immediate repaint once a fade ends.
					Me.PB_Thumbnail.Invoke(New MethodInvoker(Sub() Me.PB_Thumbnail.Update()))
				Loop
			End Using
		Catch ex As ThreadInterruptedException
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	'''   Setzt die Alphawerte des übergebenen Bildes
	''' </summary>
	Private Shared Function SetImageAlpha(image As Image, alpha As Single) As Image
		Dim bmp As Bitmap = New Bitmap(image.Width, image.Height, Imaging.PixelFormat.Format32bppArgb)
		Using imageAttributes As ImageAttributes = New ImageAttributes
			' This is an identity matrix except for the alpha row, which multiplies each pixel's
			' alpha by the given value and leaves colours unchanged.
			Dim newColorMatrix As Imaging.ColorMatrix = New Imaging.ColorMatrix(New Single()() _
								{New Single() {1, 0, 0, 0, 0},
								 New Single() {0, 1, 0, 0, 0},
								 New Single() {0, 0, 1, 0, 0},
								 New Single() {0, 0, 0, alpha, 0},
								 New Single() {0, 0, 0, 0, 1}})
			imageAttributes.SetColorMatrix(newColorMatrix)
			' libgdiplus gives new bitmaps a resolution of 0, which SetResolution refuses.
			If image.HorizontalResolution > 0 Then bmp.SetResolution(image.HorizontalResolution, image.VerticalResolution)

			Using g As Graphics = Graphics.FromImage(bmp)
				g.DrawImage(image, New Rectangle(0, 0, bmp.Width, bmp.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imageAttributes)
			End Using
		End Using
		Return bmp
	End Function

	Private Sub CB_ShowStartupWindow_CheckedChanged(sender As Object, e As EventArgs) Handles CB_ShowStartupWindow.CheckedChanged
		' Changes to the checkbox are saved only while the window is visible.
		If Me.Visible Then
			Context.Config(FlagProperties.ShowStartupWindow) = CB_ShowStartupWindow.Checked
			Context.Config.Save_async()
		End If
	End Sub

End Class
End Namespace
