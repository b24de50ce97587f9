' Converts a legacy FMP form file, a stream of BinaryFormatter records, into the FMPX data-node
' tree. Convert_FMP_to_FMPX creates a private instance and first runs Load_FMP, which reads the
' records in a fixed order into Format, GeneralFont, the flag bits, ScaleFactor and a list of Page
' objects holding DummyControl entries. It then runs Get_FMPX, which writes only that filled state
' into a SerXMLFileFormat tree, so the two calls must run in that order. VersionBinder redirects
' old type names to nested replacement classes and rejects types outside a fixed set. Read
' failures surface as LoadFmpException and write failures as SaveFmpxException.
Imports FormPrinter.App.Core
Imports FormPrinter.App.Common.Utils


Namespace App.Core.DataModel
    ''' <summary>
    ''' Holds the converted state of one FMP file; instances exist only inside Convert_FMP_to_FMPX
    ''' because the constructor is private.
    ''' </summary>
    Public Class FmpKonverter
        ''' <summary>
        ''' Seiten must exist before Load_FMP adds the first page to it.
        ''' </summary>
        Private Sub New()
            Seiten = New List(Of Page)
        End Sub

        ''' <summary>
        ''' The stream is closed by Load_FMP whether loading succeeds or fails. A load failure
        ''' arrives here as LoadFmpException and a tree-building failure as SaveFmpxException.
        ''' </summary>
        Public Shared Function Convert_FMP_to_FMPX(fmpStream As IO.FileStream) As AppWorkspace.DataNode()
            Dim Konverter As New FmpKonverter
            Konverter.Load_FMP(fmpStream)
            Return Konverter.Get_FMPX()
        End Function

#Region "Private methods"
        ''' <summary>
        ''' Each Deserialize call consumes exactly one record, so every read, including discarded
        ''' ones, keeps later fields aligned; skipping or adding a read shifts everything after it.
        ''' Files whose version record is missing or not above 1.1.0 stop after that record. Later
        ''' files also carry a program version, further pages and a factor block.
        ''' </summary>
        Private Sub Load_FMP(serializationStream As IO.FileStream)
            Try
                Dim binÄrFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' Every type resolved during deserialization passes through
                ' VersionBinder.BindToType. A rejected type raises SerializationException, which
                ' the outer Catch wraps as code 5.
                binÄrFormatter.Binder = New VersionBinder()
                ' The first page is created up front because the single-page records that follow
                ' are written straight into Seiten(0).
                Seiten.Add(New Page())
                'UNUSED: (1.Zeile von Datei) Bindungsnamen für Formularname
                Dim fmpVersion As Version
                ' The form binding name record is read only to advance the stream.
                binÄrFormatter.Deserialize(serializationStream)

                'ENABLED: (2.Zeile von Datei) Papierformat
                Dim medienGrösse As Drawing.Printing.PaperSize = CType(binÄrFormatter.Deserialize(serializationStream), Drawing.Printing.PaperSize)

                'ENABLED: (3.Zeile von Datei) Querformat
                Dim istKopieImQuerformat = CType(binÄrFormatter.Deserialize(serializationStream), Boolean)
                ' Landscape swaps the paper sides: for example, a paper size of 827 by 1169 with
                ' the landscape flag True gives Format 1169 by 827.
                If Not istKopieImQuerformat Then _
                    Me.Format = New Size(medienGrösse.Width, medienGrösse.Height) _
                    Else Me.Format = New Size(medienGrösse.Height, medienGrösse.Width)

                'ENABLED: (4.Zeile von Datei) Image des Vorlageformulars
                Seiten(0).Formularschablone = DirectCast(binÄrFormatter.Deserialize(serializationStream), Image)
                ' The image record is always present for the first page and is followed by a flag.
                ' When that flag is False, the image that was just read is dropped again.
                If Not binÄrFormatter.Deserialize(serializationStream) Then _
                    Seiten(0).Formularschablone = Nothing

                'UNUSED: (5.Zeile von Datei) TextAusrichtung
                binÄrFormatter.Deserialize(serializationStream)

                'ENABLED: (6.Zeile von Datei) Formulartext
                GeneralFont = ConvertFontToDisplay(DirectCast(binÄrFormatter.Deserialize(serializationStream), Drawing.Font))
                ' The page gets its own clone, so the page font and the general font are separate
                ' objects.
                Seiten(0).GeneralFont = GeneralFont.Clone()

                'ENABLED: (7.Zeile von Datei) Anzahl der Controls der ersten Seite
                Dim intAnzahl = CType(binÄrFormatter.Deserialize(serializationStream), Integer)
                ' A count of 0 gives no iterations and leaves the first page without controls.
                For i = 0 To intAnzahl - 1
                    Dim infos = New Page.DummyControl
                    'Es wird in eines der drei möglichen Controls abgebildet (TextBox, Label, CheckBox)
                    infos.Type = ConvertTypeToControlTypeString(CType(binÄrFormatter.Deserialize(serializationStream), Type))
                    'ENABLED: Der Datentyp 'Listen der jeweiligen Attributen' wird ausgetauscht gegen SerializeableCopyAttributes
                    Dim daten As OldDataStructuresForFmp.SerializeableCopyAttributes = ConvertFromFile(CType(binÄrFormatter.Deserialize(serializationStream), OldDataStructuresForFmp.SerializeableCopyAttributes), infos.Type)
                    CopyListToControls(infos, daten)
                    Seiten(0).Controls.Add(infos)
                Next

                'ENABLED: (8.Zeile/9.Zeile von Datei) Druckeinstellungen
                Try
                    ' Older files may end before these two flags. Any exception in either read
                    ' resets both flags to False, even if the first read had already succeeded.
                    _generalProperties(GeneralPropertyFlags.PrintWithSchablone) = (CType(binÄrFormatter.Deserialize(serializationStream), Boolean))
                    _generalProperties(GeneralPropertyFlags.PrintFromHardMargin) = (CType(binÄrFormatter.Deserialize(serializationStream), Boolean))
                Catch ex As Exception
                    _generalProperties(GeneralPropertyFlags.PrintWithSchablone) = False
                    _generalProperties(GeneralPropertyFlags.PrintFromHardMargin) = False
                End Try

                ' When the version record is missing, fmpVersion becomes 0.0, so the extended
                ' branch below is skipped.
                Try
                    'ENABLED: (10.Zeile von Datei) Dateiversion
                    fmpVersion = CType(binÄrFormatter.Deserialize(serializationStream), Version)
                Catch ex As Exception
                    fmpVersion = New Version("0.0")
                End Try

                ' Only versions strictly above 1.1.0 enter: 1.1.0 itself is skipped, while 1.2.0
                ' reads the program version, the extra pages and the factors.
                If fmpVersion > New Version("1.1.0") Then
                    'IS SET: Programmversion
                    Dim programmVersion = CType(binÄrFormatter.Deserialize(serializationStream), Version)
                    ' A file that demands a newer program than Context.AppVersion fails with code
                    ' 4 and carries the required version in Info; the LoadFmpException Catch below
                    ' rethrows it unchanged.
                    If programmVersion > Context.AppVersion Then _
                        Throw New LoadFmpException(4, "Das Formular ist nicht mit der Version des Konvertierungs-DLL kompatibel - es wird mindestens Version " & programmVersion.ToString & " benötigt.", programmVersion.ToString)

                    'Anzahl der Seiten
                    Dim anzahlDerSeiten = CType(binÄrFormatter.Deserialize(serializationStream), Integer)
                    ' The loop starts at 1 because page 0 is already loaded, so a count of 0 or 1
                    ' adds nothing. Seiten(i) is always the page just added, since the list held i
                    ' entries before Add.
                    For i = 1 To anzahlDerSeiten - 1
                        'Anlage der einzelnen folgenden Seiten
                        Seiten.Add(New Page())
                        'IS SET: Form-Schablone
                        If CType(binÄrFormatter.Deserialize(serializationStream), Boolean) Then _
                            Seiten(i).Formularschablone = DirectCast(binÄrFormatter.Deserialize(serializationStream), Image)
                        'Schriftart übernehmen
                        Seiten(i).GeneralFont = ConvertFontToDisplay(DirectCast(binÄrFormatter.Deserialize(serializationStream), Drawing.Font))

                        'Controls der Seite (identisch mit der ersten Seite)
                        intAnzahl = CType(binÄrFormatter.Deserialize(serializationStream), Integer)
                        For j = 0 To intAnzahl - 1
                            Dim infos = New Page.DummyControl
                            'Es wird in eines der drei möglichen Controls abgebildet (TextBox, Label, CheckBox)
                            infos.Type = ConvertTypeToControlTypeString(CType(binÄrFormatter.Deserialize(serializationStream), Type))
                            'ENABLED: Der Datentyp 'Listen der jeweiligen Attributen' wird ausgetauscht gegen SerializeableCopyAttributes
                            Dim daten As OldDataStructuresForFmp.SerializeableCopyAttributes = ConvertFromFile(CType(binÄrFormatter.Deserialize(serializationStream), OldDataStructuresForFmp.SerializeableCopyAttributes), infos.Type)
                            CopyListToControls(infos, daten)
                            Seiten(i).Controls.Add(infos)
                        Next
                    Next


                    ' The whole factor block sits in a Try with an empty Catch. Values read before
                    ' a failure are kept, and anything not reached stays at its default; for
                    ' example, ScaleFactor stays 1.
                    Try
                        'ENABLED: Anzahl der Faktoren
                        Dim anzahl = CType(binÄrFormatter.Deserialize(serializationStream), Integer)

                        'ENABLED: Faktor 'Druckzeilenverschiebung'
                        Dim factorPos = 2
                        _generalProperties(GeneralPropertyFlags.PrintPagesIndividually) = CType(binÄrFormatter.Deserialize(serializationStream), Boolean)

                        'ENABLED: Faktor 'Faktor'
                        ScaleFactor = CType(binÄrFormatter.Deserialize(serializationStream), Single)

                        'Weitere Faktoren werden übersprungen
                        For i = factorPos To anzahl - 1
                            binÄrFormatter.Deserialize(serializationStream)
                        Next

                        'Faktoren der einzelnen Controls
                        intAnzahl = CType(binÄrFormatter.Deserialize(serializationStream), Integer)
                        ' Controls of all pages are flattened in page order, so per-control factor
                        ' block j belongs to the j-th control of the whole form. An index beyond
                        ' the collected total throws and ends the block through the empty Catch.
                        Dim collector As New List(Of Page.DummyControl)
                        For Each it In Me.Seiten
                            collector.AddRange(it.Controls)
                        Next
                        For j = 0 To intAnzahl - 1
                            Dim anzahlFaktoren = CType(binÄrFormatter.Deserialize(serializationStream), Integer)
                            Dim anzahlGelesen = 0
                            Dim pageControl = collector(j)
                            ' For a TextBox the first factor is the text alignment, which
                            ' overrides the value set by CopyListToControls. It is counted as
                            ' read, so a TextBox with 3 factors reads 1 and skips 2, while other
                            ' controls skip all of theirs.
                            If pageControl.Type = Names.TextBox.ToString Then
                                pageControl.TextBoxTextAlign = CType(binÄrFormatter.Deserialize(serializationStream), HorizontalAlignment)
                                anzahlGelesen += 1
                            End If
                            For jj = 0 To anzahlFaktoren - anzahlGelesen - 1
                                binÄrFormatter.Deserialize(serializationStream)
                            Next
                        Next
                    Catch ex As Exception
                    End Try
                Else
                End If
            Catch ex As LoadFmpException
                ' LoadFmpException is rethrown as is. Every other exception, including binder
                ' rejections and cast failures, becomes code 5 with the original as
                ' InnerException.
                Throw
            Catch ex As Exception
                Throw New LoadFmpException(5, "Der übergebene Stream ist keine gültige FormPrinter FMP-Dateistream.", ex, Nothing)
            Finally
                ' The stream is closed in every outcome.
                serializationStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Modifies the deserialized lists in place. The GeneralProperties indices follow the order
        ''' CopyListToControls dequeues them: 0 location, 1 size, 2 text, 3 maximum size, 4 minimum
        ''' size, 5 flags, 6 font, 7 and 8 unused there, 9 fore color.
        ''' </summary>
        Private Shared Function ConvertFromFile(serializableList As OldDataStructuresForFmp.SerializeableCopyAttributes, refControlType As String) As OldDataStructuresForFmp.SerializeableCopyAttributes
            Dim sum1 As New Point(6, 5)
            Dim sum2 As New Point(3, 2)

            ' The font is converted first, so the TextBox case below measures the converted font.
            serializableList.GeneralProperties(6) = ConvertFontToDisplay(CType(serializableList.GeneralProperties(6), Drawing.Font))
            Select Case True
                ' Select Case True takes the first matching case. A TextBox without a FixedSingle
                ' border (SpecialProperties(1)) matches no case and keeps its values.
                Case refControlType = Names.TextBox.ToString AndAlso serializableList.SpecialProperties(1) = BorderStyle.FixedSingle
                    Dim fr = CType(serializableList.GeneralProperties(6), Drawing.Font)
                    Dim fs = fr.SizeInPoints
                    ' Shifts the location by (6, 5): for example, (100, 50) becomes (106, 55).
                    serializableList.GeneralProperties(0) = CType(serializableList.GeneralProperties(0), Point).Add(sum1)
                    ' When the height equals the minimum height, it becomes the font's
                    ' SizeInPoints rounded by CInt. Otherwise it shrinks by four system border
                    ' heights. The width loses 2 in both cases.
                    If CType(serializableList.GeneralProperties(1), Size).Height = CType(serializableList.GeneralProperties(4), Size).Height Then
                        serializableList.GeneralProperties(1) = New Size(CType(serializableList.GeneralProperties(1), Size).Width - 2, CInt(fs))
                    Else
                        serializableList.GeneralProperties(1) = New Size(CType(serializableList.GeneralProperties(1), Size).Width - 2, CType(serializableList.GeneralProperties(1), Size).Height - SystemInformation.BorderSize.Height * 4)
                    End If

                    ' The minimum height becomes the converted font's line height, rounded by
                    ' CInt.
                    serializableList.GeneralProperties(4) = New Size(CType(serializableList.GeneralProperties(4), Size).Width, CInt(fr.Height))
                    ' The border is set to None. The list is then padded to five entries, because
                    ' the TextBox branch of CopyListToControls dequeues five; for example, a list
                    ' of 3 gains False at index 3 and Left at index 4.
                    serializableList.SpecialProperties(1) = BorderStyle.None
                    If serializableList.SpecialProperties.Count < 4 Then serializableList.SpecialProperties.Add(False)
                    If serializableList.SpecialProperties.Count < 5 Then serializableList.SpecialProperties.Add(HorizontalAlignment.Left)
                Case refControlType = Names.Label.ToString
                    serializableList.GeneralProperties(0) = CType(serializableList.GeneralProperties(0), Point).Add(sum2)
                Case refControlType = Names.CheckBox.ToString
                    ' The padding is forced to 3 before it is used, so the CheckBox offset is
                    ' always computed with left and top 3.
                    serializableList.GeneralProperties(8) = New Padding(3)
                    serializableList.GeneralProperties(0) = CType(serializableList.GeneralProperties(0), Point).Add(CbKonvertierungsfaktor(CType(serializableList.GeneralProperties(8), Padding)))
            End Select
            Return serializableList
        End Function

        ''' <summary>
        ''' Queues turn the lists into positional reads: each Dequeue takes the next entry. Too few
        ''' entries throw, which Load_FMP wraps as code 5, while surplus entries are simply left in
        ''' the local queue.
        ''' </summary>
        Private Shared Sub CopyListToControls(ByRef targetControl As Page.DummyControl, ByRef refCopyAttr As OldDataStructuresForFmp.SerializeableCopyAttributes)
            Dim generalQueue = New Queue(Of Object)(refCopyAttr.GeneralProperties)
            Dim specialQueue = New Queue(Of Object)(refCopyAttr.SpecialProperties)
            Dim controlSize As Size
            'In generalProperties werden Position und Größe gelesen und zur Kopie bereitgehalten.
            With generalQueue
                ' Location and size are held back until after the font is read, then combined into
                ' Bounds.
                Dim location = CType(.Dequeue, Point)
                controlSize = CType(.Dequeue, Size)


                targetControl.Text = CType(.Dequeue, String)
                targetControl.MaximumSize = CType(.Dequeue, Size)
                targetControl.MinimumSize = CType(.Dequeue, Size)


                ' Bit 2 (mask 4) of the flags value gives the TextBox must-fill state; for a
                ' TextBox, the special entry read later assigns TextBoxMustFilled again.
                Dim flags1 = .Dequeue
                If targetControl.Type = Names.TextBox.ToString Then _
                    targetControl.TextBoxMustFilled = Convert.ToBoolean(flags1 And (1 << 2))

                targetControl.Font = CType(.Dequeue, Drawing.Font)
                targetControl.Bounds = New Rectangle(location, controlSize)
                ' General entries 7 and 8 are dropped; entry 8 holds the padding ConvertFromFile
                ' set for CheckBoxes.
                .Dequeue()
                .Dequeue()
                targetControl.ForeColor = CType(.Dequeue, Drawing.Color)
            End With

            'In specialProperties werden die controlbezogenen Informationen weitergegeben.
            With specialQueue
                ' A Label's single special entry is consumed and ignored.
                If targetControl.Type = Names.Label.ToString Then
                    .Dequeue()
                ElseIf targetControl.Type = Names.TextBox.ToString Then
                    targetControl.TextBoxMultiLine = CType(.Dequeue, Boolean)
                    ' The second entry, the border style that ConvertFromFile set to None, is
                    ' skipped.
                    .Dequeue()
                    ' A single-line TextBox takes the PreferredHeight of a borderless TextBox in
                    ' its font instead of the stored height.
                    If Not targetControl.TextBoxMultiLine Then
                        Dim preTextBox As New TextBox With {.BorderStyle = BorderStyle.None, .Font = targetControl.Font}
                        targetControl.Bounds = New Rectangle(targetControl.Bounds.Location, New Size(targetControl.Bounds.Width, preTextBox.PreferredHeight))
                    End If
                    targetControl.TextBoxMaxLength = CType(.Dequeue, Integer)
                    targetControl.TextBoxMustFilled = CType(.Dequeue, Boolean)
                    targetControl.TextBoxTextAlign = CType(.Dequeue, HorizontalAlignment)
                ElseIf targetControl.Type = Names.CheckBox.ToString Then
                    ' For a CheckBox, the first special entry is the checked state and the second
                    ' is skipped.
                    targetControl.CheckBoxChecked = CType(.Dequeue, Boolean)
                    .Dequeue()
                End If
            End With


        End Sub
#End Region

#Region "Private Klassen"
        ''' <summary>
        ''' Three names from the old assembly are redirected to the OldDataStructuresForFmp types.
        ''' Any other name is resolved with Type.GetType and accepted only if IsFileType approves
        ''' it.
        ''' </summary>
        Private Class VersionBinder
            Inherits Runtime.Serialization.SerializationBinder

            Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
                Select Case typeName
                    Case "FormPrinter.SelectableControlPanel+SerializeableCopyAttributes"
                        Return GetType(OldDataStructuresForFmp.SerializeableCopyAttributes)
                    Case "FormPrinter.SelectableControlPanel+ResizeStyle"
                        Return GetType(OldDataStructuresForFmp.ResizeStyle)
                    Case "FormPrinter.Globale_Elemente+PaperSizeModifized"
                        Return GetType(OldDataStructuresForFmp.PaperSizeModifized)
                    Case Else
                        ' With throwOnError False, an unknown name yields Nothing and leads to the
                        ' SerializationException below.
                        Dim t As Type = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName), False)
                        If t IsNot Nothing AndAlso IsFileType(t) Then Return t
                        Throw New Runtime.Serialization.SerializationException("Der Typ " & typeName & " ist im FMP-Format nicht vorgesehen.")
                End Select
            End Function

            ''' <summary>
            ''' These are the exact types accepted besides primitives, enums, arrays and images;
            ''' List(Of Object) is needed for the two lists inside SerializeableCopyAttributes.
            ''' </summary>
            Private Shared ReadOnly FileTypes As Type() = {GetType(Object), GetType(String), GetType(Decimal), GetType(DateTime),
                                                           GetType(Version), GetType(Drawing.Printing.PaperSize), GetType(Font), GetType(Point),
                                                           GetType(Size), GetType(Color), GetType(Padding), GetType(List(Of Object))}

            Private Shared Function IsFileType(t As Type) As Boolean
                ' An array is judged by its element type, recursively, so Integer() or arrays of
                ' arrays of Point pass.
                If t.IsArray Then Return IsFileType(t.GetElementType)
                If t.IsPrimitive OrElse t.IsEnum Then Return True
                ' Image subclasses such as Bitmap are accepted only when they come from the
                ' System.Drawing assembly itself.
                If GetType(Image).IsAssignableFrom(t) AndAlso t.Assembly Is GetType(Image).Assembly Then Return True
                ' This is the holder type BinaryFormatter uses for serialized Type values, such as
                ' the control types read in Load_FMP, and it is accepted only from the core
                ' library.
                If t.FullName = "System.UnitySerializationHolder" AndAlso t.Assembly Is GetType(Object).Assembly Then Return True
                Return Array.IndexOf(FileTypes, t) >= 0
            End Function
        End Class

        ''' <summary>
        ''' These replacement types keep the member shapes of the old types, so deserialized data
        ''' fits them.
        ''' </summary>
        Private Class OldDataStructuresForFmp
            <Serializable()>
            Public Class SerializeableCopyAttributes
                Public Property GeneralProperties As List(Of Object) = New List(Of Object)
                Public Property SpecialProperties As List(Of Object) = New List(Of Object)
            End Class
            ''' <summary>
            ''' It inherits PaperSize, so the cast to PaperSize in Load_FMP also works when a file
            ''' stores this type.
            ''' </summary>
            <Serializable()> Friend Class PaperSizeModifized
                Inherits Drawing.Printing.PaperSize
            End Class

            ''' <summary>
            ''' The members carry the stored numbers 0 to 3, so enum values in old files map onto
            ''' them.
            ''' </summary>
            Public Enum ResizeStyle As Integer
                MoveOnly = 0
                MoveAndResizeHorizontal = 1
                MoveAndResizeVertikal = 2
                MoveAndResizeAll = 3
            End Enum
        End Class

        ''' <summary>
        ''' Carries the code passed by the thrower (4 for a program version that is too new, 5 for
        ''' other read failures in Load_FMP) and an optional Info string, which holds the required
        ''' version for code 4.
        ''' </summary>
        Public Class LoadFmpException
            Inherits Exception

            ''' <summary>
            ''' This overload sets no message, so the base Exception default message applies.
            ''' </summary>
            Public Sub New(position As Integer)
                Me._Position = position
            End Sub
            Public Sub New(position As Integer, message As String, Optional info As String = Nothing)
                MyBase.New(message)
                Me._Position = position
                Me._info = info
            End Sub
            Public Sub New(position As Integer, message As String, innerExeption As Exception, Optional info As String = Nothing)
                MyBase.New(message, innerExeption)
                Me._Position = position
                Me._info = info
            End Sub
            Public ReadOnly Property Position() As Integer
                Get
                    Return Me._Position
                End Get
            End Property
            Private ReadOnly _Position As Integer = 0
            Public ReadOnly Property Info() As String
                <System.Diagnostics.DebuggerStepThrough()>
                Get
                    Return Me._info
                End Get
            End Property
            <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)>
            Private ReadOnly _info As String
        End Class

        ''' <summary>
        ''' Get_FMPX throws this with code 1 for any failure while building the tree, keeping the
        ''' cause as InnerException.
        ''' </summary>
        Public Class SaveFmpxException
            Inherits Exception

            Public Sub New(position As Integer)
                Me._Position = position
            End Sub
            Public Sub New(position As Integer, message As String)
                MyBase.New(message)
                Me._Position = position
            End Sub
            Public Sub New(position As Integer, message As String, innerExeption As Exception)
                MyBase.New(message, innerExeption)
                Me._Position = position
            End Sub
            Public ReadOnly Property Position() As Integer
                Get
                    Return Me._Position
                End Get
            End Property
            Private ReadOnly _Position As Integer = 0
        End Class

        ''' <summary>
        ''' Formularschablone is Nothing when a page has no template image; Get_FMPX then writes no
        ''' image for that page.
        ''' </summary>
        Private Class Page
            Public Property Formularschablone As Drawing.Image
            Public Property GeneralFont() As Drawing.Font
            Public Property Controls() As New List(Of DummyControl)

            ''' <summary>
            ''' Type holds the name string produced by ConvertTypeToControlTypeString, and only the
            ''' TextBox or CheckBox fields matching that type are written by Get_FMPX.
            ''' </summary>
            Class DummyControl
                Public Property Type As String
                Public Property Bounds() As Rectangle
                Public Property MaximumSize() As Size
                Public Property MinimumSize() As Size
                Public Property Font() As Drawing.Font
                Public Property ForeColor() As System.Drawing.Color
                Public Property Text() As String
                Public Property TextBoxMaxLength() As Integer
                Public Property TextBoxMustFilled() As Boolean
                Public Property TextBoxMultiLine() As Boolean
                Public Property TextBoxTextAlign() As HorizontalAlignment
                Public Property CheckBoxChecked() As Boolean
            End Class
        End Class
#End Region

#Region "private members/properties"
        ''' <summary>
        ''' Each GeneralPropertyFlags value is a distinct single bit, so the indexer sets and reads
        ''' one bit. For example, PrintPagesIndividually and PrintWithSchablone both True give Data
        ''' = 3, which Get_FMPX writes as Flags1.
        ''' </summary>
        Private _generalProperties As New Collections.Specialized.BitVector32(&H0)
        Private Enum GeneralPropertyFlags
            PrintPagesIndividually = &H1 ' .. = 1
            PrintWithSchablone = &H2 ' .. = 2
            PrintFromHardMargin = &H4 ' .. = 4
        End Enum
        ''' <summary>
        ''' ScaleFactor stays 1 when the factor block is absent or fails before it is read.
        ''' </summary>
        Private Property ScaleFactor As Single = 1
        Private Property Format As Size

        ''' <summary>Stellt die Schriftart mit anderer Auflösung dar als in der FMP-Datei.</summary>
        Private Property GeneralFont() As Drawing.Font
        ''' <summary>
        ''' Index 0 is the first page, which is always created by Load_FMP.
        ''' </summary>
        Private Property Seiten() As List(Of Page)

        ''' <summary>
        ''' Only the member names are used, as the control type strings compared throughout.
        ''' </summary>
        Private Enum Names As Integer
            TextBox = 0
            Label = 1
            CheckBox = 2
        End Enum

        ''' <summary>
        ''' Matches exact Type identity, so subclasses of these controls are rejected. The
        ''' ArgumentException is wrapped by Load_FMP as code 5.
        ''' </summary>
        Private Shared Function ConvertTypeToControlTypeString(fileType As Type) As String
            'Attribute eines Formulars
            If fileType Is GetType(TextBox) Then
                Return Names.TextBox.ToString
            ElseIf fileType Is GetType(CheckBox) Then
                Return Names.CheckBox.ToString
            ElseIf fileType Is GetType(Label) Then
                Return Names.Label.ToString
            Else
                Throw New ArgumentException(fileType.ToString & " kann nicht zugeordnet werden")
            End If
        End Function
#Region "UI"
        'Bei der Umwandlung von FMP auf FMPX sollen die Controls ihre Position nicht sichtbar verändern.
        'PrefferedCheckBoxSize im UI-Designer ist 13;13.

        Private Shared ReadOnly Property CbKonvertierungsfaktor(cbPadding As Padding) As Point
            Get
                ' Measures "X" in Arial 8.25 on a 96 DPI bitmap, then returns (6 + w/2 − (Left +
                ' 6.5), 4 + h/2 − (Top + 6.5)) rounded by CInt. For example, with a measured width
                ' of 10 and Left 3, x = 6 + 5 − 9.5 = 1.5, which CInt rounds to 2.
                Dim SStringSize As SizeF
                Using ft As New Drawing.Font("Arial", 8.25), bmp As New Bitmap(3, 3)
                    bmp.SetResolution(96, 96)
                    Using actGraph As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                        SStringSize = actGraph.MeasureString("X", ft)
                    End Using
                End Using
                Return New Point(
                    CInt(6 + (SStringSize.Width / 2) _
                         - (cbPadding.Left + PrefferedCheckBoxSize.Width / 2)),
                    CInt(4 + (SStringSize.Height / 2) _
                         - (cbPadding.Top + PrefferedCheckBoxSize.Height / 2)))
            End Get
        End Property
        ''' <summary>
        ''' Its halves, 6.5 each, are the check box centre used in the offset above.
        ''' </summary>
        Private Shared ReadOnly PrefferedCheckBoxSize As New Size(13, 13)

        ''' <summary>
        ''' A point-sized font is snapped by GetRoundedFontSize and then multiplied by 4/3 in World
        ''' units. At 96 DPI, 8.25 pt stays 8.25 and becomes 11. Fonts in other units are rebuilt
        ''' unchanged as new objects.
        ''' </summary>
        Private Shared Function ConvertFontToDisplay(refFont As Drawing.Font) As Drawing.Font
            If refFont.Unit = GraphicsUnit.Point Then
                Return New Drawing.Font(refFont.FontFamily, CType(GetRoundedFontSize(refFont.Size) * (4 / 3), Single), refFont.Style, GraphicsUnit.World)
            Else
                Return New Drawing.Font(refFont.FontFamily, refFont.Size, refFont.Style, refFont.Unit)
            End If
        End Function

        ''' <summary>
        ''' The Static value caches the DPI of the first call for the rest of the process. The size
        ''' is truncated to whole device pixels: at 96 DPI, 8.4 pt gives 11.2 pixels, truncated to
        ''' 11, which is 8.25 pt.
        ''' </summary>
        Private Shared Function GetRoundedFontSize(refFontSize As Single) As Single
            'Returns value for 8.4 zu 8.25
            'siehe auch https://de.wikipedia.org/wiki/Schriftgr%C3%B6%C3%9Fe
            Static dpiResolution As Integer?

            If Not dpiResolution.HasValue Then
                Dim bmp As New Bitmap(1, 1)
                Dim act As Graphics = Graphics.FromImage(bmp)
                dpiResolution = CInt(act.DpiY)
                act.Dispose()
            End If
            Return CType(Math.Truncate(Convert.ToDecimal(refFontSize * dpiResolution / 72)) * 72 / dpiResolution, Single)
        End Function
#End Region

#End Region


        ''' <summary>
        ''' Builds a root named FormPrinter-File, version 1.0. It adds GeneralInformations with
        ''' Format, GeneralFont and Attribute (Flags1, ZoomFactor), then Pages with one indexed Page
        ''' element per entry in Seiten and one indexed Control element per control.
        ''' </summary>
        Private Function Get_FMPX() As AppWorkspace.DataNode()
            Try
                Dim DataRoot As New AppWorkspace.SerXMLFileFormat("FormPrinter-File", "1.0", $"FormPrinter FMP-Konverter ({Context.AppVersion.ToString})")

                Dim GeneralDef As AppWorkspace.SerXMLFileFormat = DataRoot.GetOrAddSingleElement("GeneralInformations")
                Dim sub1 As AppWorkspace.SerXMLFileFormat = GeneralDef.GetOrAddSingleElement("Format")
                sub1.SetInteger("Width", Me.Format.Width)
                sub1.SetInteger("Height", Me.Format.Height)
                GeneralDef.SetFont("GeneralFont", Me.GeneralFont)

                sub1 = GeneralDef.GetOrAddSingleElement("Attribute")
                sub1.SetInteger("Flags1", Me._generalProperties.Data)
                sub1.SetSingle("ZoomFactor", Me.ScaleFactor)

                Dim pageDef As AppWorkspace.SerXMLFileFormat = DataRoot.GetOrAddSingleElement("Pages")
                For seitenAnzahl = 0 To Me.Seiten.Count - 1
                    Dim sub2 = pageDef.GetOrAddElementAt("Page", seitenAnzahl)
                    ' A template image is stored as JPEG only when the page has one.
                    If Me.Seiten(seitenAnzahl).Formularschablone IsNot Nothing Then _
                        sub2.SetImage("Formularschablone", Me.Seiten(seitenAnzahl).Formularschablone, Imaging.ImageFormat.Jpeg, "jpg")
                    Dim sub3 = sub2.GetOrAddSingleElement("Controls")

                    ' i advances in step with JS, so both index the same control.
                    Dim i As Integer = -1
                    For JS = 0 To Me.Seiten(seitenAnzahl).Controls.Count - 1
                        i += 1
                        Dim sub4 = sub3.GetOrAddElementAt("Control", JS)
                        Dim eintrag As Page.DummyControl
                        eintrag = Me.Seiten(seitenAnzahl).Controls(i)
                        With sub4
                            .SetString("Type", eintrag.Type)
                            .SetInteger("Left", eintrag.Bounds.Left)
                            .SetInteger("Top", eintrag.Bounds.Top)
                            .SetInteger("Width", eintrag.Bounds.Width)
                            .SetInteger("Height", eintrag.Bounds.Height)
                            .SetInteger("MaximumSizeWidth", eintrag.MaximumSize.Width)
                            .SetInteger("MaximumSizeHeight", eintrag.MaximumSize.Height)
                            .SetInteger("MinimumSizeWidth", eintrag.MinimumSize.Width)
                            .SetInteger("MinimumSizeHeight", eintrag.MinimumSize.Height)
                            .SetFont("Font", eintrag.Font)
                            .SetColor("ForeColor", eintrag.ForeColor)
                            .SetString("Text", eintrag.Text)
                            ' Labels get only the common fields. The key names written here,
                            ' spelling included, are the format a reader must match.
                            Select Case eintrag.Type
                                Case Names.TextBox.ToString
                                    .SetInteger("MaxLenght", eintrag.TextBoxMaxLength)
                                    .SetBoolean("MustFilled", eintrag.TextBoxMustFilled)
                                    .SetBoolean("Multiline", eintrag.TextBoxMultiLine)
                                    .SetInteger("TextAlign", CInt(eintrag.TextBoxTextAlign))
                                Case Names.CheckBox.ToString
                                    .SetBoolean("Checked", eintrag.CheckBoxChecked)
                            End Select
                        End With
                    Next
                Next

                ' Hands the finished tree back as the DataNode array returned by
                ' Convert_FMP_to_FMPX.
                Return DataRoot.GetData
            Catch ex As Exception
                ' Any exception during tree building becomes code 1 with the original attached.
                Throw New SaveFmpxException(1, "Das Speichern der Datei ist fehlgschlagen", ex)
            End Try
        End Function

    End Class

End Namespace
