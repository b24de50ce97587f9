' Converts a legacy binary FMP form stream into the structure produced by SerXMLFileFormat.
' Convert_FMP_to_FMPX creates a fresh converter, and Load_FMP fills its state from a fixed
' sequence of BinaryFormatter objects: the page format, the general font, the flag bits, the zoom
' factor and a list of pages holding DummyControls. Each stored control arrives as a Type plus a
' SerializeableCopyAttributes pair of lists. ConvertFromFile shifts and resizes those lists in
' place, and CopyListToControls dequeues them in fixed order into a DummyControl. Get_FMPX only
' reads the state left by Load_FMP, so it must run afterwards, and it wraps any failure as
' SaveFMPXException.
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports AppWorkspace
Imports FormPrinter.App.Core.DataModel.FMPKonverter

Namespace App.Core.DataModel

    ''' <summary>
    ''' Serialisierung von FormPrinter FMP-Dateien (Version 1.x)
    ''' </summary>
    Public Class FMPKonverter

        ''' <summary>
        ''' Glyph size used by CB_Konvertierungsfaktor to find the checkbox centre: half of 13 is
        ''' 6.5 in each direction.
        ''' </summary>
        Private Shared ReadOnly PrefferedCheckBoxSize As New Size(13, 13)

        ''' <summary>
        ''' The BitVector32 indexer used in Load_FMP takes a bit mask, not a bit position, so masks
        ''' 1, 2 and 4 each address one bit; Data is exported unchanged as Flags1.
        ''' </summary>
        Private GeneralProperties As BitVector32
        ''' <summary>
        ''' Page size taken from the stored PaperSize, with width and height swapped for landscape
        ''' files.
        ''' </summary>
        Private Property Format As Size
        Private Property GeneralFont As Font
        ''' <summary>
        ''' Stays 0 unless the extended settings block of a newer file is read; written out as
        ''' ZoomFactor.
        ''' </summary>
        Private Property ScaleFactor As Single
        ''' <summary>
        ''' Page 0 is always created by Load_FMP; further pages exist only for files whose version
        ''' is above 1.1.0.
        ''' </summary>
        Private Property Seiten As New List(Of Page)

        ''' <summary>
        ''' A new instance per call keeps pages and controls from one file out of the next
        ''' conversion; the stream is closed by Load_FMP whether loading succeeds or fails.
        ''' </summary>
        Public Shared Function Convert_FMP_to_FMPX(ByVal FMPStream As FileStream) As Object()

            ' Load_FMP fills the instance state, and Get_FMPX then reads it, so the two calls must
            ' stay in this order.
            Dim ConverterInstanz As New FMPKonverter
            ConverterInstanz.Load_FMP(FMPStream)
            Return ConverterInstanz.Get_FMPX()

        End Function

#Region "Serialisierung laden FMP (Version 1)"

        ''' <summary>
        ''' Each Deserialize call consumes exactly one object, so the order of reads here must match
        ''' the order in which the file was written; one skipped or extra read shifts every later
        ''' value and usually ends in a cast failure reported as LoadFMPException 5.
        ''' </summary>
        Private Sub Load_FMP(ByVal SerializationStream As FileStream)

            Try

                ' Values are read into typed variables or properties without explicit casts, so a
                ' stored object of the wrong type fails at the assignment.
                Dim f As New BinaryFormatter
                Dim Verse As Version, Anzahl_Page As Integer
                Dim ErrorCorrection As Boolean = 0 'Korrektur Flag

                ' The binder must be in place before the first Deserialize so that legacy type
                ' names resolve to the nested types below.
                f.Binder = New VersionBinder

                'Add first Page
                Seiten.Add(New Page)

                'Get file Version + PrintDocument()
                f.Deserialize(SerializationStream)
                ' The preceding object is read and discarded; the PaperSize may arrive as
                ' PaperSizeModifized through the binder, which still fits this variable.
                Dim PS As PaperSize = f.Deserialize(SerializationStream)
                Dim Landscape As Boolean = f.Deserialize(SerializationStream)
                ' Example: a PaperSize of 827 x 1169 with Landscape True gives Format 1169 x 827.
                Format = If(Landscape, New Size(PS.Height, PS.Width), New Size(PS.Width, PS.Height))

                'Get background image
                Seiten.Item(0).Formularschablone = f.Deserialize(SerializationStream)
                ' The image object is always present in the stream and is followed by a Boolean;
                ' when that Boolean is False, the image just read is dropped.
                If Not f.Deserialize(SerializationStream) Then Seiten.Item(0).Formularschablone = Nothing

                'Get GeneralFont
                f.Deserialize(SerializationStream)
                ' The object before the font is skipped; the page receives a clone, so the page
                ' font and GeneralFont are separate objects.
                Me.GeneralFont = ConvertFontToDisplay(f.Deserialize(SerializationStream))
                Seiten.Item(0).GeneralFont = Me.GeneralFont.Clone

                'Get Number of controls
                Dim Anzahl_Controls As Integer = f.Deserialize(SerializationStream)

                'Add Controls
                For p As Integer = 0 To Anzahl_Controls - 1

                    ' Each control is stored as a Type followed by its attribute lists; a count of
                    ' 0 adds no controls to page 0.
                    Dim c As New Page.DummyControl
                    c.Type = ConvertTypeToControlTypeString(f.Deserialize(SerializationStream))
                    ' ConvertFromFile changes this same instance and returns it.
                    Dim SerializableControl As OldDataStructuresForFMP.SerializeableCopyAttributes = f.Deserialize(SerializationStream)

                    'Konvertierung in Release 2
                    SerializableControl = ConvertFromFile(SerializableControl, c.Type)

                    ' Fills the DummyControl from the converted lists, including the TextBox
                    ' height recomputation.
                    CopyListToControls(c, SerializableControl)
                    Seiten.Item(0).Controls.Add(c)

                Next

                'Print Setting 1.0.3.0
                Try
                    ' Files written without these two Booleans end here; if either read fails,
                    ' both bits are cleared, even when the first read had succeeded.
                    GeneralProperties(2) = f.Deserialize(SerializationStream)
                    GeneralProperties(4) = f.Deserialize(SerializationStream)
                Catch ex As Exception
                    GeneralProperties(2) = False
                    GeneralProperties(4) = False
                End Try

                'Version check FMP-file
                Try
                    ' A missing version becomes 0.0, which fails the check below, so everything
                    ' after it is treated as absent.
                    Verse = f.Deserialize(SerializationStream)
                Catch ex As Exception
                    Verse = New Version("0.0")
                End Try

                ' Only versions strictly greater than 1.1.0, for example 1.1.1 or 1.2, carry the
                ' extra pages and extended settings read below.
                If Verse > New Version("1.1.0") Then

                    'Version Check - is the current program version compatible with this file version
                    'Try to improve Correction Error Rate
                    Dim File_Version As Version = f.Deserialize(SerializationStream)

                    'Do not load files created by a newer application version. This migt reduce but not prevent
                    'flase whitespace issues.
                    If File_Version > My.Application.Info.Version Then Throw New LoadFMPException(4,
                                                                                                  "Das Formular ist nicht mit der Version des Konvertierungs-DLL kompatibel - es wird mindestens Version " &
                                                                                                  File_Version.ToString & " benötigt.", File_Version.ToString)


                    'Get the number of Pages
                    Anzahl_Page = f.Deserialize(SerializationStream)

                    'Add each page
                    For p As Integer = 1 To Anzahl_Page - 1

                        'Add page
                        Seiten.Add(New Page)

                        'Get Background_image
                        If f.Deserialize(SerializationStream) Then Seiten(p).Formularschablone = f.Deserialize(SerializationStream)

                        'Get page font
                        Seiten.Item(p).GeneralFont = ConvertFontToDisplay(f.Deserialize(SerializationStream))

                        'Get Number of controls
                        Anzahl_Controls = f.Deserialize(SerializationStream)

                        'Add controls
                        For r As Integer = 0 To Anzahl_Controls - 1

                            ' The page count includes page 0, which is already loaded, so the loop
                            ' starts at 1; each page was just appended, so its index equals p, and
                            ' its controls are read in the same sequence as those of page 0.
                            Dim c As New Page.DummyControl
                            c.Type = ConvertTypeToControlTypeString(f.Deserialize(SerializationStream))
                            Dim SerializableControl As OldDataStructuresForFMP.SerializeableCopyAttributes = f.Deserialize(SerializationStream)

                            'Konvertieren zu Release 2
                            SerializableControl = ConvertFromFile(SerializableControl, c.Type)

                            CopyListToControls(c, SerializableControl)
                            Seiten(p).Controls.Add(c)

                        Next

                    Next

                    'Mindestens! bis Version 4.7
                    'Zooming area
                    Try
                        'GeneralPrintSettings
                        Dim LetzeAnzahl As Integer = f.Deserialize(SerializationStream)
                        ' The extended block starts with a value count; 2 is how many of its
                        ' values this code reads itself (flag and scale). Any failure in this
                        ' block is swallowed by the inner Catch, and whatever was loaded so far is
                        ' kept.
                        Dim LetzterIndex As Integer = 2
                        ' Mask 1 is the lowest bit of GeneralProperties, next to masks 2 and 4 set
                        ' earlier.
                        GeneralProperties(1) = f.Deserialize(SerializationStream)
                        ScaleFactor = f.Deserialize(SerializationStream)

                        ' Skips the values this code does not know, e.g. a count of 5 skips three
                        ' objects (indices 2, 3 and 4).
                        For i As Integer = LetzterIndex To LetzeAnzahl - 1
                            f.Deserialize(SerializationStream)
                        Next

                        'ControlData
                        Anzahl_Controls = f.Deserialize(SerializationStream)
                        ' Controls of all pages are flattened in page order, because the
                        ' per-control data that follows is numbered across pages; a count larger
                        ' than this list raises an exception that the inner Catch absorbs.
                        Dim cList As New List(Of Page.DummyControl)
                        For Each p As Page In Seiten
                            cList.AddRange(p.Controls)
                        Next

                        For c = 0 To Anzahl_Controls - 1
                            ' PropertyCount includes the TextAlign value that is read for
                            ' TextBoxes.
                            Dim PropertyCount As Integer = f.Deserialize(SerializationStream)
                            Dim LetzterPropertyCount As Integer = 0
                            Dim DummyC As Page.DummyControl = cList(c)

                            ' Boxing the enum and calling ToString gives "TextBox", the same
                            ' string stored in DummyControl.Type.
                            If DummyC.Type = DirectCast(Names.TextBox, ValueType).ToString Then
                                'Spezielle Eigenschaften der TextBox
                                DummyC.TextBox_TextAlign = f.Deserialize(SerializationStream)
                                LetzterPropertyCount += 1
                            End If

                            'Unbekannte Property kopieren!
                            For p = 0 To PropertyCount - LetzterPropertyCount - 1
                                ' Example: a TextBox with PropertyCount 3 reads TextAlign and then
                                ' skips 2 objects; any other control type with PropertyCount 3
                                ' skips 3.
                                f.Deserialize(SerializationStream)
                            Next

                        Next

                    Catch ex As Exception
                        'Datei einfach ohne zusätzliche Eigenschaften übernehmen
                    End Try


                End If

            Catch ex As LoadFMPException
                ' Rethrown unchanged so that the version error keeps position 4 instead of being
                ' wrapped as position 5.
                Throw
            Catch ex As Exception
                ' Any other failure, including cast errors and the ArgumentException from
                ' ConvertTypeToControlTypeString, is reported as position 5 with the cause kept as
                ' the inner exception.
                Throw New LoadFMPException(5, "Der übergebene Stream ist keine gültige FormPrinter FMP-Dateistream.", ex)
            Finally
                ' The stream is closed on every path, including success, so the caller cannot
                ' reuse it afterwards.
                SerializationStream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Konvertiert aus kompatiblen Alten Formatversion Controlklassen in das Release 2 - Format
        ''' </summary>
        Private Shared Function ConvertFromFile(ByVal SerializableList As OldDataStructuresForFMP.SerializeableCopyAttributes, ByVal RefControlType As String) As OldDataStructuresForFMP.SerializeableCopyAttributes

            ' In GeneralProperties, index 0 holds the location, 1 the size and 6 the font; the
            ' offsets below are added to the location as fixed pixel amounts.
            Dim LabelOffset As New Point(6, 5)
            Dim NormalOffset As New Point(3, 2)

            'Lese einzeigenschaftsspezifische Werte
            Dim InchFontSize As Single = DirectCast(SerializableList.GeneralProperties(6), Font).SizeInPoints

            'Korrigiere Zeichensatzdarstellung
            SerializableList.GeneralProperties(6) = ConvertFontToDisplay(SerializableList.GeneralProperties(6))

            'Konvertiere Positionen
            Select Case True

                ' Select Case True takes the first true case. A TextBox is adjusted only when
                ' SpecialProperties(1) is FixedSingle; a borderless TextBox and any other type not
                ' listed pass through unchanged.
                Case RefControlType = Names.TextBox.ToString AndAlso SerializableList.SpecialProperties(1) = BorderStyle.FixedSingle 'TextBox

                    ' The font was already replaced by ConvertFontToDisplay above, so the sizes
                    ' used here come from the converted World-unit font.
                    With DirectCast(SerializableList.GeneralProperties(6), Font)

                        'Punktgröße
                        Dim RefFontSize As Single = .SizeInPoints
                        ' Example: a location of (100, 50) becomes (106, 55).
                        SerializableList.GeneralProperties(0) = DirectCast(SerializableList.GeneralProperties(0), Point) + CType(LabelOffset, Size)

                        'Höhe angleichen
                        If DirectCast(SerializableList.GeneralProperties(1), Size).Height = DirectCast(SerializableList.GeneralProperties(4), Size).Height Then
                            ' When the heights of entries 1 and 4 are equal, the height becomes
                            ' the font size in points converted to an integer; in both branches
                            ' the width shrinks by 2.
                            SerializableList.GeneralProperties(1) = New Size(DirectCast(SerializableList.GeneralProperties(1), Size).Width - 2, RefFontSize)
                        Else
                            ' Otherwise the height shrinks by four times the system border height,
                            ' e.g. by 4 when that border is 1 pixel.
                            SerializableList.GeneralProperties(1) = New Size(DirectCast(SerializableList.GeneralProperties(1), Size).Width - 2, DirectCast(SerializableList.GeneralProperties(1), Size).Height - SystemInformation.BorderSize.Height * 4)
                        End If

                        'Preferred Size Angleichen
                        SerializableList.GeneralProperties(4) = New Size(DirectCast(SerializableList.GeneralProperties(4), Size).Width, .Height)

                    End With

                    ' The border is set to None after the shift; CopyListToControls later dequeues
                    ' this entry without using it.
                    SerializableList.SpecialProperties(1) = BorderStyle.None

                    ' Pads the list to five entries (MustFilled False, TextAlign Left), so that
                    ' the five dequeues for a TextBox in CopyListToControls find values; existing
                    ' entries are kept.
                    If SerializableList.SpecialProperties.Count < 4 Then SerializableList.SpecialProperties.Add(False)
                    If SerializableList.SpecialProperties.Count < 5 Then SerializableList.SpecialProperties.Add(HorizontalAlignment.Left)

                ' Labels only move, e.g. (100, 50) becomes (103, 52).
                Case RefControlType = Names.Label.ToString 'Labels

                    'Punktdarstellung anpassen - Label
                    SerializableList.GeneralProperties(0) = DirectCast(SerializableList.GeneralProperties(0), Point) + CType(NormalOffset, Size)

                ' Entry 8 is replaced by a uniform padding of 3, and the location is shifted by
                ' the offset measured for that padding.
                Case RefControlType = Names.CheckBox.ToString 'CheckBox

                    SerializableList.GeneralProperties(8) = New Padding(3)
                    SerializableList.GeneralProperties(0) = DirectCast(SerializableList.GeneralProperties(0), Point) + CType(CB_Konvertierungsfaktor(CType(SerializableList.GeneralProperties(8), Padding)), Size)

            End Select

            ' Returns the same list object it was given, now changed.
            Return SerializableList

        End Function

        ''' <summary>
        ''' Computed anew on each access: measures "X" in Arial 8.25 on a 96 dpi bitmap and aligns
        ''' the text centre against the centre of the padded 13 x 13 checkbox glyph.
        ''' </summary>
        Private Shared ReadOnly Property CB_Konvertierungsfaktor(ByVal CB_Padding As Padding) As Point
            Get
                ' The font, bitmap and graphics are created here and disposed before returning.
                Dim tF As New Font("Arial", 8.25!)
                Dim b As New Bitmap(3, 3)
                b.SetResolution(96, 96)
                Dim g As Graphics = Graphics.FromImage(b)

                'TESTE OPTIMALEN PADDING-VALUE
                'Ziel ist denselben Text mit denselben Font und denselben Besitzproportionierung darzustellen.
                'Da beides als unterschiedliche zeichen eingebunden werden, muss durch den manuellen Vergleich
                'ein Faktor ermittelt werden um sie darzustellen.

                Dim Result As Point
                ' Example with an assumed measured width of 12 and padding 3: 6 + 6 - (3 + 6.5) =
                ' 2.5, which CInt rounds to 2. With a height of 14: 4 + 7 - 9.5 = 1.5, which
                ' rounds to 2.
                With g.MeasureString("X", tF)
                    'Unterschied bestimmen (Aus Konstanten Überprüfung (8.25! / 22) - Checkbox hat die logische Formatierung 0)
                    Dim tmpLeftOffset As Integer = CInt(6 + .Width / 2 - (CB_Padding.Left + PrefferedCheckBoxSize.Width / 2))
                    Dim tmpTopOffset As Integer = CInt(4 + .Height / 2 - (CB_Padding.Top + PrefferedCheckBoxSize.Height / 2))
                    'Verwende den bekannten Faktor
                    Result = New Point(tmpLeftOffset, tmpTopOffset)

                End With

                g.Dispose()
                b.Dispose()
                tF.Dispose()
                Return Result

            End Get
        End Property

#End Region

        ''' <summary>
        ''' Point-unit fonts become World-unit fonts sized in pixels at 96 per inch; fonts in any
        ''' other unit are copied with the same family, size, style and unit, so the result is
        ''' always a new Font object.
        ''' </summary>
        Private Shared Function ConvertFontToDisplay(ByVal RefFont As Font) As Font
            'Kontrolle, ob die Zeichensatzdarstellung DPI-abhänig ist
            If RefFont.Unit = GraphicsUnit.Point Then
                'DPI abhängig -> Laufwerks-DPI - Einheit ausgleichen (beachtet Einheiten besser)

                Return New Font(RefFont.FontFamily, CSng(GetRoundedFontSize(RefFont.Size) * (96 / 72)), RefFont.Style, GraphicsUnit.World)

            Else
                'Schriftart in Auswahleinstellung umwandeln

                Return New Font(RefFont.FontFamily, RefFont.Size, RefFont.Style, RefFont.Unit)

            End If
        End Function

        ''' <summary>
        ''' Rounds a point size down so that it covers a whole number of pixels at the measured DPI,
        ''' and returns the result again in points.
        ''' </summary>
        Private Shared Function GetRoundedFontSize(ByVal RefFontSize As Single) As Single

            'Erzeuge ein Zuletzt gemesendes DPI_TestBitmap
            Static LastMeasureDPI As Integer?

            ' The Static value is shared by all calls for the life of the process, so the DPI is
            ' measured only once.
            If Not LastMeasureDPI.HasValue Then

                Dim b As New Bitmap(1, 1)
                Dim g As Graphics = Graphics.FromImage(b)
                ' The DPI comes from a Graphics for a fresh 1 x 1 bitmap, not from a particular
                ' screen or printer.
                LastMeasureDPI = CInt(g.DpiY)
                g.Dispose()

            End If

            ' Example at 120 dpi: 8.25 * 120 / 72 = 13.75, truncated to 13, and 13 * 72 / 120 =
            ' 7.8 points; ConvertFontToDisplay then gives 7.8 * 96 / 72 = 10.4. At 96 dpi, 9
            ' points stays 9 and becomes 12.
            Return CSng(Math.Truncate(CDec(RefFontSize * LastMeasureDPI / 72.0F)) * 72 / LastMeasureDPI)

        End Function

#Region "Serialisirungsinformationen holen (Version  2.0)"

        ''' <summary>
        ''' Builds a root with GeneralInformations (Format, GeneralFont, Attribute) and a Pages
        ''' element with one Page per entry in Seiten, each holding its controls. Any exception is
        ''' wrapped as SaveFMPXException position 1.
        ''' </summary>
        Private Function Get_FMPX() As Object()

            Try
                ' Root name, format version "1.0" and a generator string that includes the running
                ' application version.
                Dim ra As New SerXMLFileFormat("FormPrinter-File", "1.0", String.Format("FormPrinter FMP-Konverter ({0})", My.Application.Info.Version.ToString))
                Dim GeneralInformationenElement As SerXMLFileFormat, FormatElement As SerXMLFileFormat, AttributeElement As SerXMLFileFormat
                Dim PagesElement As SerXMLFileFormat, PageElement As SerXMLFileFormat, ControlsElement As SerXMLFileFormat
                Dim ControlElement As SerXMLFileFormat
                Dim ControlData As Page.DummyControl
                '=============================
                GeneralInformationenElement = ra.GetOrAddSingleElement("GeneralInformations")
                '-----------------------------

                'Druckrahmenmaße
                FormatElement = GeneralInformationenElement.GetOrAddSingleElement("Format")
                ' Values are in the units of the stored PaperSize, already swapped for landscape.
                FormatElement.SetInteger("Width", Format.Width)
                FormatElement.SetInteger("Height", Format.Height)

                'Zeichensatz
                GeneralInformationenElement.SetFont("GeneralFont", GeneralFont)

                'Attribute
                'Kodierte Einstellungsattribute
                AttributeElement = GeneralInformationenElement.GetOrAddSingleElement("Attribute")
                ' The raw integer of the BitVector32, holding the bits for masks 1, 2 and 4 as set
                ' by Load_FMP.
                AttributeElement.SetInteger("Flags1", GeneralProperties.Data)
                'Skalierungsfaktor
                AttributeElement.SetSingle("ZoomFactor", ScaleFactor)

                '=============================
                PagesElement = ra.GetOrAddSingleElement("Pages")
                '-----------------------------

                'Druckseiten
                Dim ControlCount As Integer
                ' Pages are written in load order, so page 0 is always the first-page data from
                ' the file.
                For p As Integer = 0 To Seiten.Count - 1

                    PageElement = PagesElement.GetOrAddElementAt("Page", p)

                    'Formularschablone
                    If Not Seiten(p).Formularschablone Is Nothing Then
                        ' The template is written only when the page has one, so readers must
                        ' treat the attribute as optional.
                        PageElement.SetAttributeObject("Formularschablone", Seiten(p).Formularschablone)
                    End If

                    'Controldaten
                    ControlsElement = PageElement.GetOrAddSingleElement("Controls")
                    'Control
                    ControlCount = -1

                    ' ControlCount starts at -1 and is incremented before use, so it always equals
                    ' c and picks the same control.
                    For c As Integer = 0 To Seiten(p).Controls.Count - 1
                        ControlCount += 1
                        ' Each control gets its own indexed element inside the page's Controls
                        ' element.
                        ControlElement = ControlsElement.GetOrAddElementAt("Control", c)
                        'Jedes Control in das XML-Format übertragen
                        ControlData = Seiten(p).Controls(ControlCount)
                        'Einzelheiten
                        With ControlElement
                            'Generelle Daten
                            .SetString("Type", ControlData.Type)
                            ' Bounds already include the ConvertFromFile shifts and the recomputed
                            ' height of single-line TextBoxes.
                            .SetInteger("Left", ControlData.Bounds.Left)
                            .SetInteger("Top", ControlData.Bounds.Top)
                            .SetInteger("Width", ControlData.Bounds.Width)
                            .SetInteger("Height", ControlData.Bounds.Height)
                            .SetInteger("MaximumSizeWidth", ControlData.MaximumSize.Width)
                            .SetInteger("MaximumSizeHeight", ControlData.MaximumSize.Height)
                            .SetInteger("MinimumSizeWidth", ControlData.MinimumSize.Width)
                            .SetInteger("MinimumSizeHeight", ControlData.MinimumSize.Height)
                            .SetFont("Font", ControlData.Font)
                            .SetColor("ForeColor", ControlData.ForeColor)
                            .SetString("Text", ControlData.Text)

                            'Spezifische Daten
                            Select Case ControlData.Type

                                ' Only TextBox and CheckBox get extra values; Labels carry only
                                ' the common ones above.
                                Case DirectCast(Names.TextBox, ValueType).ToString

                                    ' The key is written with exactly this spelling, and readers
                                    ' of the output must use the same spelling.
                                    .SetInteger("MaxLenght", ControlData.TextBox_MaxLength)
                                    .SetBoolean("MustFilled", ControlData.TextBox_MustFilled)
                                    .SetBoolean("Multiline", ControlData.TextBox_MultiLine)
                                    ' The HorizontalAlignment value is stored as its integer.
                                    .SetInteger("TextAlign", ControlData.TextBox_TextAlign)

                                    'Funktionen der Ausrichtung geben ist zur Zeit aus. Logik wäre möglich.

                                Case DirectCast(Names.CheckBox, ValueType).ToString

                                    ' For CheckBoxes, only the checked state is written here.
                                    .SetBoolean("Checked", ControlData.CheckBox_Checked)

                            End Select

                        End With

                    Next

                Next

                'Rückgabe formatieren
                Return ra.GetData

            Catch ex As Exception
                ' The cause is kept as the inner exception; position 1 is the only code used for
                ' saving.
                Throw New SaveFMPXException(1, "Das Speichern der Datei ist fehlgschlagen", ex)
            End Try

        End Function

        ''' <summary>
        ''' Redirects three type names found in old files to the nested types in
        ''' OldDataStructuresForFMP, whatever assembly is named. Every other type must resolve and
        ''' pass IsFileType, or deserialization stops with a SerializationException.
        ''' </summary>
        Private Class VersionBinder
            Inherits SerializationBinder
            Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type

                Select Case typeName
                    ' Lets the stored attribute lists load as
                    ' OldDataStructuresForFMP.SerializeableCopyAttributes.
                    Case "FormPrinter.SelectableControlPanel+SerializeableCopyAttributes"
                        Return GetType(OldDataStructuresForFMP.SerializeableCopyAttributes)

                    Case "FormPrinter.SelectableControlPanel+ResizeStyle"
                        Return GetType(OldDataStructuresForFMP.ResizeStyle)

                    Case "FormPrinter.Globale_Elemente+PaperSizeModifized"
                        Return GetType(OldDataStructuresForFMP.PaperSizeModifized)

                    Case Else
                        ' Passing False makes a name that does not resolve return Nothing instead
                        ' of throwing, so it reaches the SerializationException below.
                        Dim t As Type = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName), False)
                        If t IsNot Nothing AndAlso IsFileType(t) Then Return t
                        Throw New SerializationException("Der Typ " & typeName & " ist im FMP-Format nicht vorgesehen.")
                End Select
            End Function

            ''' <summary>
            ''' Matched by exact type identity; for generic lists, only List(Of Object) is listed.
            ''' </summary>
            Private Shared ReadOnly FileTypes As Type() = {GetType(Object), GetType(String), GetType(Decimal), GetType(DateTime),
                                                           GetType(Version), GetType(PaperSize), GetType(Font), GetType(Point),
                                                           GetType(Size), GetType(Color), GetType(Padding), GetType(List(Of Object))}

            ''' <summary>
            ''' Arrays are checked by their element type, so Byte() or Point() pass. Primitives and
            ''' enums such as BorderStyle and HorizontalAlignment always pass.
            ''' </summary>
            Private Shared Function IsFileType(ByVal t As Type) As Boolean
                If t.IsArray Then Return IsFileType(t.GetElementType)
                If t.IsPrimitive OrElse t.IsEnum Then Return True
                ' Accepts Image and its subclasses, such as Bitmap, only when they come from the
                ' same assembly as Image.
                If GetType(Image).IsAssignableFrom(t) AndAlso t.Assembly Is GetType(Image).Assembly Then Return True
                ' The formatter stores Type objects through this holder, which the control Type
                ' values read in Load_FMP rely on.
                If t.FullName = "System.UnitySerializationHolder" AndAlso t.Assembly Is GetType(Object).Assembly Then Return True
                Return Array.IndexOf(FileTypes, t) >= 0
            End Function
        End Class

        ''' <summary>
        ''' Veraltete Datenstrukturen zum Laden 
        ''' alter FMP Datein
        ''' </summary>
        Private Class OldDataStructuresForFMP

            ''' <summary>
            ''' Receives the attribute lists stored for each control in old files. BinaryFormatter
            ''' fills the fields from the stream without running the constructor.
            ''' </summary>
            <Serializable()> _
            Public Class SerializeableCopyAttributes
                ''' <summary>
                ''' Entries are positional; CopyListToControls reads GeneralProperties in the order
                ''' location, size, text, maximum size, minimum size, mode, font, two ignored values
                ''' and fore color.
                ''' </summary>
                Private _GeneralProperties As New List(Of Object)
                ''' <summary>
                ''' Holds the entries per control type: one for a Label, two for a CheckBox and five
                ''' for a TextBox.
                ''' </summary>
                Private _SpecialProperties As New List(Of Object)

                Public Property GeneralProperties() As List(Of Object)
                    Get
                        Return _GeneralProperties
                    End Get
                    Set(ByVal value As List(Of Object))
                        _GeneralProperties = value
                    End Set
                End Property

                Public Property SpecialProperties() As List(Of Object)
                    Get
                        Return _SpecialProperties
                    End Get
                    Set(ByVal value As List(Of Object))
                        _SpecialProperties = value
                    End Set
                End Property
            End Class

            ''' <summary>
            ''' Exists so that stored values of this type can be bound; CopyListToControls dequeues
            ''' the value without using it.
            ''' </summary>
            Enum ResizeStyle
                MoveOnly
                MoveAndResizeHorizontal
                MoveAndResizeVertikal
                MoveAndResizeAll
            End Enum

            ''' <summary>
            ''' Derives from PaperSize, so the result of the binder mapping can be assigned to a
            ''' PaperSize in Load_FMP.
            ''' </summary>
            <Serializable()> _
            Friend Class PaperSizeModifized
                Inherits PaperSize
                'So umfangreich zu definieren? Ist für VB Sprache möglich!
            End Class

        End Class

        ''' <summary>
        ''' Exception zum Weiterleiten von Fehlern beim Laden
        ''' </summary>
        Public Class LoadFMPException
            Inherits Exception

            'Beschreibt die Fehlerposition, die zum Begehen des Fehlers führen kann
            Private ReadOnly _Position As Integer = 0

            ''' <summary>
            ''' Position codes used in this class: 4 for a file from a newer version, with info
            ''' holding that version, and 5 for an unreadable stream.
            ''' </summary>
            Public Sub New(ByVal position As Integer)
                _Position = position
            End Sub

            ''' <summary>
            ''' info is optional and stays Nothing when it is not passed.
            ''' </summary>
            Public Sub New(ByVal position As Integer, ByVal message As String, Optional ByVal info As String = Nothing)
                MyBase.New(message)
                _Position = position
                _info = info
            End Sub

            Public Sub New(ByVal position As Integer, ByVal message As String, ByVal innerExeption As Exception, Optional ByVal info As String = Nothing)
                MyBase.New(message, innerExeption)
                _Position = position
                _info = info
            End Sub

            Public ReadOnly Property Position As Integer
                Get
                    Return _Position
                End Get
            End Property

            ''' <summary>
            ''' Read-only auto property, set only through the constructors above.
            ''' </summary>
            Public ReadOnly Property info As String

        End Class

        ''' <summary>
        ''' Exception zum Weiterleiten von Fehlern beim Speichern
        ''' </summary>
        Public Class SaveFMPXException
            Inherits Exception

            'Beschreibt die Fehlerposition, die zum Begehen des Fehlers führen kann
            Private ReadOnly _Position As Integer = 0

            ''' <summary>
            ''' Get_FMPX uses only position 1.
            ''' </summary>
            Public Sub New(ByVal position As Integer)
                _Position = position
            End Sub

            Public Sub New(ByVal position As Integer, ByVal message As String)
                MyBase.New(message)
                _Position = position
            End Sub

            Public Sub New(ByVal position As Integer, ByVal message As String, ByVal innerExeption As Exception)
                MyBase.New(message, innerExeption)
                _Position = position
            End Sub

            Public ReadOnly Property Position As Integer
                Get
                    Return _Position
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Per-page data collected by Load_FMP and read back by Get_FMPX.
        ''' </summary>
        Private Class Page

            ''' <summary>
            ''' Nothing when the file's flag said the template is not used, or when a later page
            ''' stored none.
            ''' </summary>
            Public Property Formularschablone As Image
            Public Property GeneralFont As Font
            ''' <summary>
            ''' Controls in file order; this order also decides which extended-settings entry
            ''' belongs to which control.
            ''' </summary>
            Public Property Controls As New List(Of DummyControl)

            ''' <summary>
            ''' One flat carrier for all control types; the TextBox_ and CheckBox_ values are set
            ''' and exported only for the matching Type.
            ''' </summary>
            Public Class DummyControl
                Public Property Type As String
                Public Property Bounds As Rectangle
                Public Property MaximumSize As Size
                Public Property MinimumSize As Size
                Public Property Font As Font
                Public Property ForeColor As Color
                Public Property Text As String
                Public Property TextBox_MaxLength As Integer
                Public Property TextBox_MustFilled As Boolean
                Public Property TextBox_MultiLine As Boolean
                Public Property TextBox_TextAlign As HorizontalAlignment
                Public Property CheckBox_Checked As Boolean
            End Class

        End Class

#End Region

#Region "Laden alter Daten (Version 1) und Umkodierung zur Version 2"

        ''' <summary>
        ''' Copies both lists into queues, so the lists themselves are left unchanged, and consumes
        ''' them strictly in order. A list shorter than the dequeues need throws
        ''' InvalidOperationException, which Load_FMP reports as position 5.
        ''' </summary>
        Private Shared Sub CopyListToControls(ByRef TargetControl As Page.DummyControl, ByRef RefCopyAttr As OldDataStructuresForFMP.SerializeableCopyAttributes)

            ' The queue takes a copy of the list, so dequeuing does not shorten RefCopyAttr.
            Dim GeneralProperties As New Queue(Of Object)(RefCopyAttr.GeneralProperties)
            Dim SpecialProperties As New Queue(Of Object)(RefCopyAttr.SpecialProperties)

            'Get Positions
            Dim p As Point = GeneralProperties.Dequeue
            ' Location and size are held back and combined into Bounds after the font is read.
            Dim Size_Control As Size = GeneralProperties.Dequeue
            TargetControl.Text = GeneralProperties.Dequeue
            TargetControl.MaximumSize = GeneralProperties.Dequeue
            TargetControl.MinimumSize = GeneralProperties.Dequeue

            'GMode
            Dim GMode As Object = GeneralProperties.Dequeue
            If TargetControl.Type = DirectCast(Names.TextBox, ValueType).ToString Then TargetControl.TextBox_MustFilled = Convert.ToBoolean(GMode And 4)
            TargetControl.Font = GeneralProperties.Dequeue

            ' For single-line TextBoxes the height is replaced again below.
            TargetControl.Bounds = New Rectangle(p, Size_Control)
            ' Both entries are dequeued only to keep the positions of later entries aligned.
            GeneralProperties.Dequeue() 'PreferredSize
            GeneralProperties.Dequeue() 'ResizeStyle
            TargetControl.ForeColor = GeneralProperties.Dequeue()

            ' The queue is released once the fore color, its last used entry, has been read.
            GeneralProperties = Nothing 'Not needed anymore

            'Load Special Properties
            With SpecialProperties
                ' ConvertTypeToControlTypeString only yields these three names, so every control
                ' takes one of the cases.
                Select Case TargetControl.Type

                    Case Names.Label.ToString
                        ' The single Label entry is dequeued and discarded.
                        .Dequeue() 'Special is only one property, it is not selectable

                    Case Names.TextBox.ToString
                        ' Entry 0 is MultiLine; entry 1, the border style set by ConvertFromFile,
                        ' is skipped.
                        TargetControl.TextBox_MultiLine = .Dequeue
                        .Dequeue() ' Zugehöriges Bit nicht modifizieren

                        'Create Size of single line textbox (2.2.3.1)
                        If TargetControl.TextBox_MultiLine = False Then
                            ' A temporary borderless TextBox with the control's font supplies
                            ' PreferredHeight; location and width are kept.
                            With New TextBox
                                .BorderStyle = BorderStyle.None
                                .Font = TargetControl.Font
                                TargetControl.Bounds = New Rectangle(TargetControl.Bounds.Location, New Size(TargetControl.Bounds.Width, .PreferredHeight))
                            End With
                        End If

                        ' The remaining three entries are the ones ConvertFromFile pads in when
                        ' missing.
                        TargetControl.TextBox_MaxLength = .Dequeue
                        TargetControl.TextBox_MustFilled = .Dequeue
                        TargetControl.TextBox_TextAlign = .Dequeue

                    Case Names.CheckBox.ToString
                        ' A CheckBox has its checked state followed by one more entry that is
                        ' dequeued without use.
                        TargetControl.CheckBox_Checked = .Dequeue()
                        .Dequeue()
                End Select
            End With

        End Sub

        ''' <summary>
        ''' Values 1, 2 and 4 equal the masks that Load_FMP uses on the BitVector32.
        ''' </summary>
        Private Enum GeneralPropertyFlags
            PrintPagesIndividually = 2 ^ 0
            PrintWithSchablone = 2 ^ 1
            PrintFromHardMargin = 2 ^ 2
        End Enum

        ''' <summary>
        ''' ToString of these members gives "TextBox", "Label" and "CheckBox", the strings stored in
        ''' DummyControl.Type and written as Type.
        ''' </summary>
        Private Enum Names
            TextBox
            Label
            CheckBox
        End Enum

#End Region

        ''' <summary>
        ''' Matches exact types only, so a subclass of TextBox, CheckBox or Label raises
        ''' ArgumentException, which Load_FMP reports as position 5.
        ''' </summary>
        Private Shared Function ConvertTypeToControlTypeString(ByVal FileType As Type) As String

            If FileType Is GetType(TextBox) Then Return Names.TextBox.ToString
            If FileType Is GetType(CheckBox) Then Return Names.CheckBox.ToString
            If FileType Is GetType(Label) Then Return Names.Label.ToString

            Throw New ArgumentException(FileType.ToString & " kann nicht zugeordnet werden")

        End Function

    End Class

End Namespace
