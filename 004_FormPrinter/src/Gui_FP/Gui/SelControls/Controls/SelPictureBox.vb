' A selectable page element that shows a raster image, either scaled to fit with its aspect ratio
' kept or stretched to fill its rectangle. When no image is set, it draws a striped placeholder
' with a hint text instead. Images arrive from a file dialog, a dropped file, a data-connect path
' or XML, and each route ends in the Image setter. The setter resets the cached alpha flag, sizes
' the renderer's cache and passes the change to the undo item. Saving writes a possibly downscaled
' copy, as PNG when the image has transparency and JPEG otherwise. RenderContent draws for output
' and can take a per-record image path instead of the stored image.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports FormPrinter.App.Common
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.OutputTasks
Imports UndoRedo


Namespace Gui_FP.Gui.SelControls.Controls


<DebuggerDisplay("SelPictureBox Rect={Rect}")>
Public Class SelPictureBox
    Inherits SelectableControlBase

    ''' <summary>
    ''' Zoom keeps the aspect ratio and centers the image inside the bounds; StretchImage fills the
    ''' bounds exactly. XML and the undo item store the value as an Integer.
    ''' </summary>
    Enum SizeMode
        Zoom
        StretchImage
    End Enum
    Private _Image As Image
    ''' <summary>
    ''' Nothing means not computed yet. HasAlpha fills it lazily, the Image setter clears it, and
    ''' loading from XML can restore it without scanning pixels.
    ''' </summary>
    Private _hasAlpha As Boolean?
    Private _ImageFormat As SizeMode = SizeMode.Zoom
    ''' <summary>
    ''' Display renderer that always receives the same image as _Image. It is disposed together with
    ''' the control.
    ''' </summary>
    Private ReadOnly _TurboImageRenderer As New AppWorkspace.AppWorkspace.TurboImageRenderer(Nothing) With {.SupportAlphaImage = True}

#Region "Constructors"

    ''' <summary>
    ''' Do not use directly! Only created on by deserialization.
    ''' </summary>
    Public Sub New()

        ' Default 120x120 rectangle at the origin, with no owner.
        Me.New(Nothing, New Rectangle(0, 0, 120, 120), True)

    End Sub

    Public Sub New(ByVal rect As Rectangle)

        Me.New(Nothing, rect, True)

    End Sub

    ''' <summary>
    ''' Do not use from external code. The Object is not initialized properly only used on deserialization
    ''' </summary>
    Protected Sub New(ByVal owner As AppWorkspace.AppWorkspace.AppWorkspacePage, ByVal rect As RectangleF, ByVal Optional initializeComponents As Boolean = True)

        ' When False, nothing is set up and the caller must run InitializeComponents before the
        ' control is usable.
        If initializeComponents Then

            Me.InitializeComponents(owner,
                                 New CoreSelectableControl(rect),
                                 AppWorkspace.AppWorkspace.DrawPriority.Level2)

            ' Records the current image (still Nothing here) as the move-back snapshot that
            ' CanMoveBack compares against.
            Call MoveBackableContent_Save()

        End If

    End Sub

    Protected Overrides Sub InitializeComponents(ByVal owner As AppWorkspace.AppWorkspace.AppWorkspacePage, ByVal coreData As CoreBase, ByVal drawLevel As AppWorkspace.AppWorkspace.DrawPriority)
        Call MyBase.InitializeComponents(owner, coreData, drawLevel)

        MinimumSize = New Size(8, 8)

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        TurboImageRenderer.Dispose()

        Call MyBase.Dispose(disposing)

    End Sub
#End Region


    Public Overrides Property EditValue As Boolean
        Get

            Return MyBase.EditValue

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property


    Public Overrides ReadOnly Property TabStop As Boolean
        Get
            Return Me(Modie.ConfigDataConnectRelation)
        End Get
    End Property

    ''' <summary>
    ''' With an image set, snapping uses the area the image actually covers. For example, in Zoom
    ''' mode a 200x100 image in a 100x100 rectangle snaps to a centered 100x50 band.
    ''' </summary>
    Protected Overrides Function GetSnapingRec(ByVal ideaRect As RectangleF) As RectangleF

        If Image Is Nothing Then
            Return MyBase.GetSnapingRec(ideaRect)
        Else
            Return GetRenderImageBounds(Image, ideaRect)
        End If

    End Function

    Public Overrides ReadOnly Property HasDrawableContent As Boolean
        Get
            Return Image IsNot Nothing
        End Get
    End Property


    Public Property Image As Image
        Get
            Return _Image
        End Get
        Set(ByVal value As Image)
            ' Reference comparison: assigning the same object again adds no undo entry, builds no
            ' cache and triggers no redraw.
            If value IsNot Image Then
                TurboImageRenderer.Image = value
                _Image = value
                _hasAlpha = Nothing

                If Image IsNot Nothing Then

                    'Use 2.3 times bigger cache images to avoid quality los
                    'This factor was empiric get  = Image optical equal to photoshop on
                    Dim scaleFactor = Math.Min(Width * 2.3F / Image.Width, Height * 2.3F / Image.Height)
                    Dim renderSize = New Size(CInt(Image.Width * scaleFactor), CInt(Image.Height * scaleFactor))

                    ' A cache is built only when it would be smaller than the source in both
                    ' dimensions; otherwise no cache is requested.
                    If (Image.Width > renderSize.Width) AndAlso (Image.Height > renderSize.Height) Then
                        Call TurboImageRenderer.GenerateCacheImage(renderSize)
                    End If

                End If

                ' The undo item receives the new image before the redraw.
                Call CheckForChanges(URItemImage, value)
                Call RedrawIfNecessary()

            End If
        End Set
    End Property

    Protected ReadOnly Property HasAlpha As Boolean
        Get
            ' Computed at most once per image, because the setter clears the cached value on every
            ' change.
            If Not _hasAlpha.HasValue Then
                Try

                    ' DirectCast of Nothing yields Nothing and leads to False. A non-Bitmap image
                    ' throws here and ends in the catch, which treats it as having alpha.
                    Dim bmp = DirectCast(Image, Bitmap)
                    If bmp Is Nothing Then _hasAlpha = False : Return False
                    If bmp.PixelFormat = PixelFormat.Format32bppArgb Then
                        ' Locks the whole bitmap in its own format so the raw pixel bytes can be
                        ' read in a single copy.
                        Dim data = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.[ReadOnly], bmp.PixelFormat)
                        Dim chan = New Byte(data.Stride * data.Height - 1) {}
                        Marshal.Copy(data.Scan0, chan, 0, chan.Length)
                        ' In 32bppArgb each pixel is four bytes in B, G, R, A order, so every
                        ' alpha byte sits at index 3 + 4n. The first alpha value below 255 ends
                        ' the scan.
                        For c = 3 To chan.Length - 1 Step 4
                            If chan(c) <> &HFF Then
                                bmp.UnlockBits(data)
                                _hasAlpha = True
                                Return True
                            End If
                        Next

                        ' The bits are unlocked on both exit paths before returning.
                        bmp.UnlockBits(data)
                        _hasAlpha = False
                        Return False

                    Else

                        ' For paletted images, flag bit 1 is the palette's HasAlpha flag, and it
                        ' alone decides the result.
                        If bmp.Palette.Entries.Count > 0 Then
                            Return (bmp.Palette.Flags And 1) = 1
                        End If

                        ' Without palette entries, the pixel format alone decides.
                        Select Case bmp.PixelFormat

                            Case PixelFormat.Format16bppArgb1555, _
                               PixelFormat.Format32bppArgb, _
                               PixelFormat.Format32bppPArgb, _
                               PixelFormat.Format64bppArgb, _
                               PixelFormat.Format64bppPArgb, _
                               PixelFormat.Format8bppIndexed, _
                               PixelFormat.Alpha, _
                               PixelFormat.PAlpha

                                _hasAlpha = True

                            Case Else
                                _hasAlpha = False
                        End Select
                    End If
                Catch ex As Exception
                    ' Any failure counts as alpha, so saving picks PNG, which keeps transparency.
                    _hasAlpha = True
                End Try

            End If

            Return _hasAlpha.Value

        End Get
    End Property

    Public Property ImageFormat As SizeMode
        Get
            Return _ImageFormat
        End Get
        Set(ByVal value As SizeMode)
            ' Only real changes reach the undo item, which stores the value as an Integer, and
            ' only real changes redraw.
            If value <> ImageFormat Then
                _ImageFormat = value
                Call CheckForChanges(URItemImageFormat, CInt(value))
                Call RedrawIfNecessary()
            End If
        End Set
    End Property


    Private ReadOnly Property TurboImageRenderer As AppWorkspace.AppWorkspace.TurboImageRenderer
        Get
            Return _TurboImageRenderer
        End Get
    End Property


    Protected ReadOnly Property ContextMenuItemChoosePicture As ToolStripMenuItem
        Get
            ' Each access creates a new menu item, so click handlers attached to one item never
            ' carry over to the next menu.
            Dim result = New ToolStripMenuItem("Bild ändern", My.Resources.InsertPictureHS)


            Return result
        End Get
    End Property

    Protected ReadOnly Property ContextMenuItemDeletePicture As ToolStripMenuItem
        Get
            Dim result = New ToolStripMenuItem("Bild löschen", My.Resources.delete)


            Return result
        End Get
    End Property

    Protected Overrides Sub GenerateContextMenu(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.CooperatedContextMenuEventArgs)
        Call MyBase.GenerateContextMenu(sender, e)

        ' Picture entries are offered only when this control is focused or is the only selected
        ' object.
        If Me.Focused OrElse (Me.Selected AndAlso Owner.SelectedObjects.Count = 1) Then
            Dim menuDataItems() As AppWorkspace.AppWorkspace.MenuData.MenuDataItem = {}

            ' The callback receives the created menu item and wires its Click event to the file
            ' dialog.
            Dim menuDataItemChoosePicture = New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("Choose Picture",
                                                                                   ContextMenuItemChoosePicture,
                                                                                   Sub(obj)
                                                                                       AddHandler obj.Click, Sub(a, b) ChoosePicture()

                                                                                   End Sub)

            ' The delete entry appears only when there is an image to remove.
            If Image Is Nothing Then
                menuDataItems = {menuDataItemChoosePicture}
            Else
                menuDataItems = {menuDataItemChoosePicture,
                    New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("Delete Picture", ContextMenuItemDeletePicture, Sub(obj)
                                                                                                               AddHandler obj.Click, Sub(a, b) HandleDeletePicture()

                                                                                                           End Sub)
                }
            End If

            ' Both calls use the same "ObjectSpecific" group key, so MoveMenuItem acts on the
            ' entries registered just before.
            Call e.ContextMenuData.ConfirmItems("ObjectSpecific", menuDataItems)
            Call e.ContextMenuData.MoveMenuItem("ObjectSpecific", 0)

        End If

    End Sub

    Protected Overrides Sub CheckForContextmenuShortcut(ByVal e As KeyEventArgs)

        ' Ctrl+P opens the picture dialog only for a single selection. The base shortcut handling
        ' runs afterwards in every case.
        If Me.Selected Then
            If e.Control AndAlso
                    e.KeyCode = Keys.P AndAlso
                    Owner.SelectedObjects.Count = 1 Then

                Call Me.ChoosePicture()

            End If
        End If

        Call MyBase.CheckForContextmenuShortcut(e)

    End Sub

    Private Sub HandleDeletePicture()
        ' Goes through the setter so that undo recording and redraw happen.
        Image = Nothing
    End Sub

    Protected Overrides Sub DataConnectContentChanged()
        Call MyBase.DataConnectContentChanged()

        ' The data-connect value is resolved to an absolute path. A missing file leaves newImage
        ' as Nothing.
        Dim path = Record.ResolveToAbsolutePath(DataConnectContent)
        Dim newImage As Image = Nothing

        Try
            If IO.File.Exists(path) Then
                newImage = Image.FromFile(path)
            End If

            ' An empty path does not count as invalid. A non-empty path that yields no image, or
            ' any load exception, sets the flag that the placeholder reads.
            _flagInvalidDataConnectPfad = (newImage Is Nothing AndAlso path <> "")
        Catch ex As Exception
            _flagInvalidDataConnectPfad = True
        End Try

        ' Always assigned, so an invalid path clears a previously shown image.
        Image = newImage
    End Sub

    Protected Overrides Sub Object_DragOver(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.ObjDragEventArgs)

        ' Only a control whose rectangle contains the pointer claims the event, and it marks the
        ' event handled so no other control processes it.
        If Not e.Handled AndAlso Me.Rect.Contains(e.Location(Me)) Then

            e.Handled = True

            Try
                ' Only the first dropped file is checked. Non-file data throws and is ignored,
                ' leaving the drag effect unchanged.
                Dim path = CStr(e.Data.GetData(DataFormats.FileDrop)(0))
                If IsPicture(path) Then
                    e.Effect = DragDropEffects.Move
                End If

            Catch ex As Exception
            End Try

        End If

    End Sub

    Protected Overrides Sub Object_DragDrop(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.ObjDragEventArgs)

        If Not e.Handled AndAlso Me.Rect.Contains(e.Location(Me)) Then

            e.Handled = True

            Try
                Dim path = CStr(e.Data.GetData(DataFormats.FileDrop)(0))
                If IsPicture(path) Then
                    Call LoadImage(path)
                End If

            Catch ex As Exception
            End Try

        End If

        ' The base handler runs even when this control handled the drop.
        Call MyBase.Object_DragDrop(sender, e)
    End Sub

    Protected Overrides Sub Object_DoubleClick(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventArgs)

        ' The rotate-point comparison makes a double click start the dialog only when the rotate
        ' point has not changed since mouse down; holding Ctrl also skips it.
        If (Me.Selected OrElse Me.Focused) AndAlso
                (Me.MouseOverObj(e) AndAlso
                                         Not e.Handled AndAlso
                                         Control.ModifierKeys <> Keys.Control) AndAlso
                MouseDownCoreData.RotatePoint = Me.RotatePoint Then

            ' While the modal dialog is open, incoming mouse moves are not passed to base
            ' handling. The flag is cleared once the dialog returns.
            _ignoreMouseMove = True
            ChoosePicture()
            _ignoreMouseMove = False

            e.Handled = True

        End If

        Call MyBase.Object_DoubleClick(sender, e)

    End Sub

    Private _ignoreMouseMove As Boolean = False

    Protected Overrides Sub Object_MouseMove(ByVal sender As Object, ByVal e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
        If Not _ignoreMouseMove Then

            Call MyBase.Object_MouseMove(sender, e)

        End If
    End Sub

    Public Overrides Sub LoadFromXMLInternal(ByVal xmlHelperSource As AppWorkspace.SerXMLFileFormat)

        With xmlHelperSource

            ' Image must be assigned before HasAlpha is read: the setter clears _hasAlpha, so the
            ' reverse order would discard the stored flag.
            ImageFormat = CType(.GetInteger("ImageFormat"), SizeMode)

            Image = .GetImage("Image")

            If .ContainsElement("HasAlpha") Then
                _hasAlpha = .GetBoolean("HasAlpha")
            End If

        End With

        Call MyBase.LoadFromXMLInternal(xmlHelperSource)
    End Sub

    Public Overrides Sub SaveToXmlInternal(ByVal xmlHelperTarget As AppWorkspace.SerXMLFileFormat)
        Call MyBase.SaveToXmlInternal(xmlHelperTarget)

        With xmlHelperTarget

            Call .SetInteger("ImageFormat", CInt(ImageFormat))

            ' Transparency selects PNG; opaque images use JPEG. The extension text goes along with
            ' the format.
            Dim imFormat = If(HasAlpha, System.Drawing.Imaging.ImageFormat.Png, System.Drawing.Imaging.ImageFormat.Jpeg)
            Dim imFormatDescription = If(HasAlpha, "png", "jpg")
            Dim compressedImage = Me.GetCompressedImage
            Call .SetImage("Image", compressedImage, imFormat, imFormatDescription)
            ' Only the temporary downscaled copy is disposed, never the control's own image.
            If compressedImage IsNot Image Then compressedImage.Dispose()

            Call .SetBoolean("HasAlpha", HasAlpha)

        End With

    End Sub


    ''' <summary>
    ''' Returns either the current image itself or a new bitmap reduced to 2.3 times the control
    ''' size. The caller must dispose the result only when it differs from Image. Returns Nothing
    ''' when there is no image.
    ''' </summary>
    Private Function GetCompressedImage() As Image


        Dim result As Image = Nothing

        If Image Is Nothing Then Return Nothing


        ' Alpha images keep an alpha channel in the copy; others use 24-bit RGB.
        Dim targetPixelFormat = If(HasAlpha, PixelFormat.Format32bppArgb, PixelFormat.Format24bppRgb)


        '1. zoomfaktor größer 1 oder der image ist weniger als 100 kleiner, dann benutze den image direkt
        Dim scaleFactor = Math.Min(Width * 2.3F / Image.Width, Height * 2.3F / Image.Height)
        ' Largest difference in pixels between control size and image size along either axis.
        Dim deviation = CInt(Math.Max(Math.Abs(Width - Image.Width), Math.Abs(Height - Image.Height)))





        Dim cacheSize = New Size(CInt(Image.Width * scaleFactor), CInt(Image.Height * scaleFactor))


        ' Example, control 100x100: a 1000x800 image gives scale min(0.23, 0.2875) = 0.23 and
        ' deviation 900, so a 230x184 copy is made. A 150x150 image gives scale 1.53, so the
        ' original is kept. For a 50x50 control, a 130x130 image gives scale 0.88 but deviation
        ' 80, so it is also kept.
        If (scaleFactor >= 1.0F Or deviation <= 100) Then
            result = Image
        Else

            'wenn oben nicht der Fall, erstelle ein optimiertes Bild in Zielgröße
            Dim bm As Bitmap
            bm = New Bitmap(cacheSize.Width, cacheSize.Height, targetPixelFormat)
            ' The copy is marked at 220 DPI.
            bm.SetResolution(220, 220)
            Using gr = Graphics.FromImage(bm)
                Call gr.DrawImage(Image, 0, 0, cacheSize.Width, cacheSize.Height)
            End Using

            result = bm
        End If


        Return result


    End Function


    ''' <summary>
    ''' Image captured by MoveBackableContent_Save and restored by MoveBackableContent_MoveBack.
    ''' </summary>
    Protected _moveBackableContentImage As Image = Nothing

    Public Overrides ReadOnly Property CanMoveBack As Boolean
        Get
            ' Reference comparison: any assignment of a different image object since the last save
            ' enables moving back.
            Return MyBase.CanMoveBack OrElse (Not _moveBackableContentImage Is Image)
        End Get
    End Property

    Public Overrides Sub MoveBackableContent_Save()
        _moveBackableContentImage = Image
        Call MyBase.MoveBackableContent_Save()
    End Sub

    Public Overrides Sub MoveBackableContent_MoveBack()
        Image = _moveBackableContentImage
        Call MyBase.MoveBackableContent_MoveBack()
    End Sub

    Protected Overrides Sub InitializeUndoRedoInternal()
        With URHelper

            ' Image changes are filed under the frontend undo category and format changes under
            ' the backend category. Each setter lambda routes through the public property.
            URItemImage = .CreateURProperty(Image,
                                            "Bild ändern",
                                            Sub(newVal) Me.Image = newVal,
                                            {Context.UndoCategory_FontendChange},
                                            True,
                                            False,
                                            True)

            URItemImageFormat = .CreateURProperty(CInt(ImageFormat),
                                                  "Bildformat",
                                                  Sub(newVal) ImageFormat = CType(newVal, SizeMode),
                                                  {Context.UndoCategory_BackendChange},
                                                  False,
                                                  False,
                                                  True)

        End With

        MyBase.InitializeUndoRedoInternal()
    End Sub

    ''' <summary>
    ''' The data-connect property shares the image's undo item, because the data-connect content
    ''' determines the image.
    ''' </summary>
    Protected Overrides ReadOnly Property UndoRedoItemOfDataConnectProperty As UndoRedo.IUndoRedoable
        Get
            Return URItemImage
        End Get
    End Property

    Public Overrides Sub RenderObjectInternal(ByVal e As AppWorkspace.AppWorkspace.RenderEventArgs)
        If Image IsNot Nothing Then

            ' Bounds are computed in already-scaled coordinates. Automatic scaling is switched off
            ' during the draw so they are not scaled twice, then switched back on.
            Dim renderBounds = GetRenderImageBounds(Image, New RectangleF(Left * e.ScaleFactor.X, Top * e.ScaleFactor.Y, Width * e.ScaleFactor.X, Height * e.ScaleFactor.Y))
            e.AutoScale = False
            TurboImageRenderer.RenderImage(e.Graphics, renderBounds)
            e.AutoScale = True

        ElseIf Not e.IsThumbnail Then

            With e.Graphics

                ' Placeholder: inside the control's clip, the graphics are rotated -45° about the
                ' rotate point, and 3-unit stripes in two translucent grays alternate.
                .SetClip(Rect)
                Dim m = .Transform
                m.RotateAt(-45, Me.RotatePoint)
                .Transform = m

                Dim c1 = Color.FromArgb(120, 70, 70, 70)
                Dim c2 = Color.FromArgb(120, 100, 100, 100)

                ' The diagonal length makes the stripes cover the rectangle after rotation.
                ' Example: 30x40 gives a diagonal of 50, offsets of 10 and 5, and ceil(50/3) = 17
                ' stripes.
                Dim len = CSng(Math.Sqrt(Math.Pow(Height, 2) + Math.Pow(Width, 2)))

                Dim offsetX = (len - Width) / 2
                Dim offsetY = (len - Height) / 2

                For c = 0 To CInt(Math.Ceiling(len / 3)) - 1
                    Dim thisColor = If(c Mod 2 = 0, c1, c2)
                    Using stripeBrush As New SolidBrush(thisColor)
                        .FillRectangle(stripeBrush, Left - offsetX, Top - offsetY + c * 3, Width + offsetX * 2, 3)
                    End Using
                Next

                .ResetClip()


                e.AutoRotate = True

                .TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                Dim sf = New StringFormat()
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.Word

                Dim txtFirstLine = ""
                Dim txtInSmallText = ""
                ' The invalid-path message appears only when a record relation exists and the last
                ' resolved path failed.
                If (Not HasDataConnectRecordRelation OrElse Not _flagInvalidDataConnectPfad) Then
                    txtFirstLine = "Bild durch Doppelklick oder DragDrop hinzufügen"
                    txtInSmallText = " oder DragDrop hinzufügen"
                Else
                    txtFirstLine = "Der Pfad in der Quellzelle ist ungültig"
                    txtInSmallText = "Quellzelle ist ungültig"
                End If

                Dim f As Font = Nothing
                Dim textBerecih As Size

                Dim fStartSize As Integer = 18

                ' Tries 18, 15, 12 and 9 pt. The wrap width is the smaller of the rectangle width
                ' and the short text's width, so the long line wraps at about that width. The loop
                ' stops at the first size whose wrapped height fits.
                Do
                    f = New Font("Arial", fStartSize)


                    Dim minW = Math.Min(Me.Rect.Width, .MeasureString(txtInSmallText, f).Width)
                    textBerecih = New Size(CInt(minW), CInt(Me.Rect.Height))

                    Dim size = .MeasureString(txtFirstLine, f, textBerecih.Width, sf)

                    If size.Height < textBerecih.Height Then
                        Exit Do
                    Else

                        ' At 9 pt the font is kept even if the text does not fit. The text is then
                        ' top-aligned with ellipsis trimming, and the height is cut to whole
                        ' lines, e.g. a 50-unit height with 14-unit lines becomes 42.
                        If fStartSize = 9 Then
                            sf.LineAlignment = StringAlignment.Near
                            sf.Trimming = StringTrimming.EllipsisCharacter
                            textBerecih.Height = CInt(Math.Truncate(Me.Rect.Height / f.Height) * f.Height)
                        Else
                            f.Dispose()
                        End If
                    End If


                    fStartSize -= 3
                Loop While (fStartSize >= 9)

                ' Horizontally centered within the control and anchored at its top edge.
                e.Graphics.DrawString(txtFirstLine, f, Brushes.Black,
                                      New RectangleF(New PointF(Me.Rect.Left + Math.Max(0, (Me.Rect.Width - textBerecih.Width) / 2), Me.Rect.Top),
                                                     textBerecih), sf)

                f.Dispose()


            End With

        End If

    End Sub

    ''' <summary>
    ''' Renders the content using DataConnect or using the given image. This ignores if DataConnectRecord is relevanz
    ''' (is used before processing final render)
    ''' </summary>
    ''' <param name="context">The context  = Image was get. This controls the render target</param>
    ''' <param name="content">The content to query. Uses DataConnectIndex Column</param>
    Public Overrides Sub RenderContent(ByVal context As IRenderable, ByVal Optional content As IRecordContent = Nothing)

        Dim img As Image = Nothing

        ' With a record and a valid column, the cell's path is loaded per record. A blank path or
        ' a load failure draws nothing.
        If content IsNot Nothing AndAlso DataConnectColumnIndex > -1 Then
            'use image-path from db
            Try
                Dim imgPath = content(DataConnectColumnIndex)
                If imgPath.Trim() <> "" Then
                    img = Image.FromFile(imgPath)
                End If
            Catch ex As Exception

            End Try

        Else
            'get image from Image Property
            img = Image

        End If

        If img IsNot Nothing Then
            context.DrawImage(img, GetRenderImageBounds(img, Rect))
            ' Only images loaded here are disposed; the control's own image stays alive.
            If img IsNot Image Then img.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' Example in Zoom mode: a 200x100 image in 100x100 bounds at the origin gives factor min(0.5,
    ''' 1) = 0.5 and the result 100x50 at y = 25. Any other mode throws.
    ''' </summary>
    Private Function GetRenderImageBounds(ByVal srcImage As Image, ByVal maxBounds As RectangleF) As RectangleF

        Dim result As RectangleF

        Select Case ImageFormat

            Case SizeMode.Zoom

                Dim zoomFaktor = Math.Min(maxBounds.Width / srcImage.Width, maxBounds.Height / srcImage.Height)
                result = New RectangleF(0, 0, srcImage.Width * zoomFaktor, srcImage.Height * zoomFaktor)

                result.X = maxBounds.Left + (maxBounds.Width - result.Width) / 2
                result.Y = maxBounds.Top + (maxBounds.Height - result.Height) / 2

            Case SizeMode.StretchImage

                result = maxBounds

            Case Else
                Throw New NotImplementedException

        End Select

        Return result

    End Function

    ''' <summary>
    ''' Set by DataConnectContentChanged and read by the placeholder to choose its hint text.
    ''' </summary>
    Private _flagInvalidDataConnectPfad As Boolean = False


    Public Sub ChoosePicture()

        Try


            Using opf As New OpenFileDialog()
                opf.Filter = "Alle Bildformate (*.Jpg,*.Bmp,*.Png,*.Tif, *.Gif|*.Jpg;*.Bmp;*.Png;*.Tif;*.Tiff;*.Gif|Alle Dateien (*.*)|*.*"

                ' The dialog title differs depending on whether an image is already shown.
                opf.Title = If(Image Is Nothing, "Bild wählen", "neues Bild wählen")
                If opf.ShowDialog() = DialogResult.OK Then

                    URItemImage.CutAutoSyncValue()
                    LoadImage(opf.FileName, True)

                End If

            End Using

        Catch ex As Exception
        End Try

    End Sub

    Private Sub LoadImage(ByVal path As String, Optional showWaitCursor As Boolean = False)

        ' A wait cursor is shown only when requested and when an owner with a workspace exists;
        ' And and AndAlso evaluate left to right here.
        showWaitCursor = showWaitCursor And Owner IsNot Nothing AndAlso Owner.AppWorkspace IsNot Nothing

        If showWaitCursor Then Owner.AppWorkspace.Cursor = Cursors.WaitCursor
        ' The previous image is kept so it can be reassigned if loading fails.
        Dim imageBackup = Image

        Try
            Dim newImg = Image.FromFile(path)
            ' When bound to a record, the data-connect content stores the path relative to the
            ' record.
            If HasDataConnectRecordRelation Then DataConnectContent = Record.MakeRelativePath(path)
            Me.Image = newImg
        Catch ex As Exception
            If showWaitCursor Then Owner.AppWorkspace.Cursor = Cursors.Default
            ' Image.FromFile also throws OutOfMemoryException for files it cannot decode, so those
            ' also show the "too large" message.
            If TypeOf ex Is OutOfMemoryException Then
                MsgBox("Das Bild kann nicht geladen werden, da es zu groß ist. Bitte reduzieren Sie die Größe oder Auflösung des Bildes und laden Sie es anschließend erneut in den FormPrinter.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            Else
                MsgBox("Beim Laden des Bildes ist ein Fehler aufgetreten. Möglicherweise kann das Bild nicht gelesen werden oder es ist zu groß.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            End If

            Me.Image = imageBackup
        End Try

        If showWaitCursor Then Owner.AppWorkspace.Cursor = Cursors.Default

    End Sub

    Private Function IsPicture(ByVal path As String) As Boolean

        Try

            ' The text after the last dot, lower-cased, must be one of five extensions, so
            ' "photo.PNG" passes. A name with no dot, or with a dot as its last character, returns
            ' False.
            Dim index = path.LastIndexOf(".", StringComparison.Ordinal)

            If 0 <= index AndAlso index < path.Length - 1 Then
                Dim fileEndong = path.Substring(index).Substring(1).ToLower()

                Return (fileEndong = "jpg") OrElse
                        (fileEndong = "bmp") OrElse
                        (fileEndong = "png") OrElse
                        (fileEndong = "tif") OrElse
                        (fileEndong = "gif")
            End If

        Catch ex As Exception
        End Try


        Return False

    End Function


#Region "UndoRedo"

    ''' <summary>
    ''' Created in InitializeUndoRedoInternal and passed to CheckForChanges by the Image and
    ''' ImageFormat setters.
    ''' </summary>
    Protected URItemImage As IUndoItem(Of Image)
    Protected URItemImageFormat As IUndoItem(Of Integer)

#End Region
End Class
End Namespace
