' Supplies the program's images, two cursor files, a license schema and a key string as read-only
' module properties. Each value is rebuilt on every read and nothing is cached. Bitmap properties
' call Placeholder with a fixed size, the two cursor properties call BlankCursorFile, and the
' string properties return literals. Because every Get makes a new object, two reads of the same
' property never return the same Bitmap or array, and each caller owns what it receives.
' HideModuleName keeps the module name out of IntelliSense, so members read as My.Resources.Name.
Imports System.IO
Namespace My.Resources
   ''' <summary>
   ''' Ressourcen des FormPrinters. Die Originalbilder fehlen: jedes Bild ist ein leerer, transparenter
   ''' Platzhalter in der Größe, die sein Name nennt (16x16, wenn er keine nennt). Die Cursor sind leere
   ''' Cursor-Dateien; die Texte sind leer.
   ''' </summary>
   <HideModuleName>
   Friend Module Resources

      ''' <summary>
      ''' Creates a new 32-bit ARGB bitmap of the given pixel size. It holds a GDI+ image, so
      ''' whoever reads a property should dispose the result. A width or height of zero or less
      ''' makes the Bitmap constructor throw ArgumentException.
      ''' </summary>
      Private Function Placeholder(width As Integer, height As Integer) As Bitmap
         Return New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
      End Function

      ''' <summary>
      ''' Leere 32x32-Cursor-Datei (.cur: Kopf, ein Verzeichniseintrag, 1-Bit-DIB mit XOR- und AND-Maske,
      ''' die AND-Maske ganz gesetzt = durchsichtig).
      ''' </summary>
      Private Function BlankCursorFile() As Byte()
         ' Builds the cursor file in memory with BinaryWriter, which writes little-endian as the
         ' .cur format expects. The result is 326 bytes: a 22-byte directory followed by a
         ' 304-byte image.
         Using ms As New MemoryStream, w As New BinaryWriter(ms)
            ' The edge length feeds the directory entry, the header width and height, and the mask
            ' size, while the hotspot stays fixed at 16,16. A value above 255 would make CByte
            ' throw OverflowException in the directory entry.
            Const size As Integer = 32
            ' One 1-bit mask takes 32 × 32 = 1024 bits, and 1024 \ 8 = 128 bytes. Each 32-pixel
            ' row is 4 bytes, already a multiple of four, so no row padding is needed. The formula
            ' only holds while size is a multiple of 32.
            Dim maskBytes = size * size \ 8
            ' The image length is 40 (BITMAPINFOHEADER) + 8 (two-color table) + 128 (XOR mask) +
            ' 128 (AND mask) = 304. This value goes into the directory entry.
            Dim dibSize = 40 + 8 + maskBytes * 2
            ' ICONDIR
            w.Write(CShort(0)) : w.Write(CShort(2)) : w.Write(CShort(1))
            ' ICONDIRENTRY
            w.Write(CByte(size)) : w.Write(CByte(size)) : w.Write(CByte(2)) : w.Write(CByte(0))
            ' In a cursor directory entry, the planes and bit-count fields hold the hotspot x and
            ' y. Here that is the centre, 16,16, of the 32-pixel image.
            w.Write(CShort(16)) : w.Write(CShort(16)) ' Hotspot
            ' Writes the image length 304 and its offset 22. The offset is the 6-byte ICONDIR plus
            ' one 16-byte ICONDIRENTRY, so the image starts right after the directory. Each extra
            ' entry would push the offset back by 16.
            w.Write(dibSize) : w.Write(6 + 16)
            ' BITMAPINFOHEADER (Höhe doppelt: XOR + AND)
            w.Write(40) : w.Write(size) : w.Write(size * 2) : w.Write(CShort(1)) : w.Write(CShort(1))
            ' These fields are compression 0 (uncompressed), image size 256 for both masks
            ' together, no resolution, 2 colors used, and 0 important colors.
            w.Write(0) : w.Write(maskBytes * 2) : w.Write(0) : w.Write(0) : w.Write(2) : w.Write(0)
            ' Farbtabelle: schwarz, weiß
            w.Write(0) : w.Write(&HFFFFFF)
            ' The XOR mask is 128 zero bytes, so every pixel has color index 0.
            w.Write(New Byte(maskBytes - 1) {})
            ' The AND mask has every bit set. With AND 1 and XOR 0, each pixel leaves the screen
            ' beneath it unchanged, which makes the whole cursor see-through.
            Dim andMask(maskBytes - 1) As Byte
            For i = 0 To andMask.Length - 1 : andMask(i) = &HFF : Next
            ' The image stores the XOR mask before the AND mask. Swapping these two writes would
            ' give AND 0 and XOR 1, an opaque white square in color index 1.
            w.Write(andMask)
            ' ToArray copies the stream into a new array before the Using block disposes the
            ' stream and writer.
            Return ms.ToArray()
         End Using
      End Function

      ''' <summary>
      ''' Each read rebuilds the same 326-byte transparent cursor file. Grabhand_Close returns
      ''' identical bytes, so both cursors look the same.
      ''' </summary>
      Friend ReadOnly Property Grabhand_Open As Byte()
         Get
            Return BlankCursorFile()
         End Get
      End Property

      ''' <summary>
      ''' This is built anew on every read, exactly like Grabhand_Open.
      ''' </summary>
      Friend ReadOnly Property Grabhand_Close As Byte()
         Get
            Return BlankCursorFile()
         End Get
      End Property

      ''' <summary>
      ''' XSD der Demo-Lizenzdatei demo.xml: &lt;demo version="Editionskey" StartDate="xs:dateTime"/&gt;
      ''' (StartDate schreibt DemoLicenseData beim ersten Laden).
      ''' </summary>
      Friend ReadOnly Property DemoLicense As String
         Get
            ' The schema allows one root element named demo, with no child content and two
            ' required attributes. version must parse as xs:int and StartDate as xs:dateTime. A
            ' file missing either attribute, or with a non-integer version, fails validation. The
            ' string is concatenated anew on each read.
            Return "<?xml version=""1.0"" encoding=""utf-8""?>" &
               "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
               "<xs:element name=""demo""><xs:complexType>" &
               "<xs:attribute name=""version"" type=""xs:int"" use=""required""/>" &
               "<xs:attribute name=""StartDate"" type=""xs:dateTime"" use=""required""/>" &
               "</xs:complexType></xs:element></xs:schema>"
         End Get
      End Property

      ''' <summary> Öffentlicher Schlüssel der Lizenzprüfung: fehlt (leer). </summary>
      Friend ReadOnly Property public_key_fp_license As String
         Get
            Return ""
         End Get
      End Property

      ''' <summary>
      ''' Like every Bitmap property below, each read allocates a new image. A control that reads it
      ''' on every repaint creates a Bitmap each time, so keeping the first result saves GDI+
      ''' handles.
      ''' </summary>
      Friend ReadOnly Property Add As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Add_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property AddFile_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Align_left As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Align_right As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Arror_Right_Grey As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property arrow As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property ArrowOrangeBig As Bitmap
         Get
            ' This is the largest image here at 48 by 48: 48 × 48 × 4 bytes = 9216 bytes of pixel
            ' data per read.
            Return Placeholder(48, 48)
         End Get
      End Property

      Friend ReadOnly Property ArrowTransform As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property AutoAdjustZoom As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property back_disabled As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property back_hot As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property back_normal As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property back_pressed As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property base_binoculars_32 As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property closebutton As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property closebutton_dark As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Color_fontHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property ContinuousPaperPrinter As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Copy_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property CopyHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Cursor As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Cut_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property CutHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Database As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property DataConnect_Operations As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property DefaultPrinter As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property delete As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      ''' <summary>
      ''' At 32 by 32 this is 4096 bytes of pixel data per read, four times the 1024 bytes of a 16
      ''' by 16 image.
      ''' </summary>
      Friend ReadOnly Property Delete_32x32 As Bitmap
         Get
            Return Placeholder(32, 32)
         End Get
      End Property

      Friend ReadOnly Property Delete_Small As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property DeleteHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property DemoTabelle As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Druckdialog_Seitenausrichtung As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Druckereigenschaften As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Edit_RedoHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Edit_UndoHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Einscannen As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property ErrorIcon As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property FeedSheetScanner As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Find_VS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property FlatbedScanner As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Font_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Font_Location As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property FontColor_16x_Colorized As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property FontDialogHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Formular_Bearbeiten As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Formular_bearbeitenHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Formular_Clear As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Formular_neuHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Formular_Reset As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property GetPermissionHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Help As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Hinten_Horizontal_Landscape As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Hinten_Horizontal_Portrait As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Hinten_Vertikal_Landscape As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Hinten_Vertikal_Portrait As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Info_Small As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property information As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property InsertPictureHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Kalibrierung As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Keys As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property landscape_horizontal As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Landscape_PrintLandscape As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Landscape_PrintVertical As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property landscape_vertical As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Lock As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Logo As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Merge1 As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property MutiplePages As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property NewDocumentHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property NewFile_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property NewFile_32x As Bitmap
         Get
            Return Placeholder(32, 32)
         End Get
      End Property

      Friend ReadOnly Property NewRecordHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property NewSpreadsheet As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Nicht_mit_drucken_Location As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property OnePage As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property OpenFolder_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property OpenFolder_32x As Bitmap
         Get
            Return Placeholder(32, 32)
         End Get
      End Property

      Friend ReadOnly Property OpenImage As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property OpenSpreadsheet As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PaperLeftSide As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PaperRightSide As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Paste_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PasteHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Print_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Printer As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Printer_center As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Printer_left As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Printer_right As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Printersettings As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PrintOptimization As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PrintTextAndBackground_Horizontal As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PrintTextAndBackground_Vertical As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PrintTextAndBackground_VerticalPrintFlipped As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PrintTextOnly_Horizontal As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PrintTextOnly_HorizontalPrintFlipped As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PrintTextOnly_Vertical As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property PrintTextOnly_VerticalPrintFlipped As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property ProFormular As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Redo_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Refresh_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property RefreshArrow_Green As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property RefreshSpreadsheet As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property RenameRecordHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      ''' <summary>
      ''' At 20 by 20 this is 1600 bytes of pixel data per read, the same size as RotateRight_20x.
      ''' </summary>
      Friend ReadOnly Property RotateLeft_20x As Bitmap
         Get
            Return Placeholder(20, 20)
         End Get
      End Property

      Friend ReadOnly Property RotateRight_20x As Bitmap
         Get
            Return Placeholder(20, 20)
         End Get
      End Property

      Friend ReadOnly Property Save_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Scanner As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Seperator As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Seperator2 As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Size As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Split1 As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      ''' <summary>
      ''' At 24 by 24 this is 2304 bytes of pixel data per read, the same size as StatusOK_24x.
      ''' </summary>
      Friend ReadOnly Property StatusCriticalError_24x As Bitmap
         Get
            Return Placeholder(24, 24)
         End Get
      End Property

      ''' <summary>
      ''' At 32 by 32 this is the larger of the two StatusCriticalError images, alongside the 24 by
      ''' 24 one above.
      ''' </summary>
      Friend ReadOnly Property StatusCriticalError_32x As Bitmap
         Get
            Return Placeholder(32, 32)
         End Get
      End Property

      Friend ReadOnly Property StatusHelp_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property StatusInformation_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property StatusInformation_32x As Bitmap
         Get
            Return Placeholder(32, 32)
         End Get
      End Property

      Friend ReadOnly Property StatusOK_24x As Bitmap
         Get
            Return Placeholder(24, 24)
         End Get
      End Property

      Friend ReadOnly Property StatusOK_32x As Bitmap
         Get
            Return Placeholder(32, 32)
         End Get
      End Property

      Friend ReadOnly Property StatusWarning_32x As Bitmap
         Get
            Return Placeholder(32, 32)
         End Get
      End Property

      Friend ReadOnly Property SuggestedValues As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Tick As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property ToolTipFormularAnpassen As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property TryAutoRecognition As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Undo_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Vertical_PrintLandscape As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Vertical_PrintVertical As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Vorne_Horizontal_Landscape As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Vorne_Horizontal_Portrait As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Vorne_Vertikal_Landscape As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Vorne_Vertikal_Portrait As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property wand As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Zoom As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property Zoom_16x As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property ZoomHS As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      ''' <summary>
      ''' From here to the end, each property returns a 16 by 16 image of 1024 bytes, the size most
      ''' entries in this module use.
      ''' </summary>
      Friend ReadOnly Property NewTextBox As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property NewLabel As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property NewCheckBox As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property NewDateTimePicker As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

      Friend ReadOnly Property NewPictureBox As Bitmap
         Get
            Return Placeholder(16, 16)
         End Get
      End Property

   End Module
End Namespace
