' Stores a tree of typed values as attributes in a LINQ to XML document, and keeps binary payloads
' such as images in a separate list of DataNode slots, where slot 0 holds the serialized XML
' itself. Each SerXMLFileFormat is a view onto one element. The child views returned by the
' element accessors share one XMLFileDataCore, so data slots, script metadata, the font loader and
' the versioning registry are common to the whole tree. Composite values such as colors, fonts and
' rectangles become child elements with one attribute per component, and numbers are formatted
' with the parse culture. Attributes point at data slots through "{n}" links, and plain strings
' that look like links are escaped with a backslash so the two cannot be confused. GetData on the
' root drops unreferenced slots, renumbers the links and writes the XML back into slot 0.
Imports System.IO, System.Xml.Linq, System.Globalization
Imports System.Security.Cryptography
Imports System.Collections.Specialized
Imports System.Runtime.CompilerServices
<Serializable()> Public Class SerXMLFileFormat
    ''' <summary>
    ''' The initializer runs for every instance. Child views built by the private element
    ''' constructor keep this value; only the loading constructor and the copy constructor replace
    ''' it.
    ''' </summary>
    Private ReadOnly parseCulture As CultureInfo = CultureInfo.GetCultureInfo("de-DE")

    Public ReadOnly Property IsLegacyCulture As Boolean
        Get
            ' This is a reference comparison against the cached instance that GetCultureInfo
            ' returns. A file that stored the de-DE tag therefore reports False, while any other
            ' stored tag, or a culture object taken from CurrentCulture, reports True unless it
            ' happens to be that same cached instance.
            Return Not (parseCulture Is CultureInfo.GetCultureInfo("de-DE"))
        End Get
    End Property

#Region "RootConstructor"
    ''' <summary>
    ''' Starts a new empty document whose root element is named after the file type. It records the
    ''' culture tag so a later load parses numbers with the same separators that the setters write.
    ''' </summary>
    Public Sub New(fileTypeName As String, scriptVersion As String, generatedBy As String)
        documentRoot = New XDocument(New XDeclaration("1.0", "utf-8", "yes"))
        documentRoot.Add(New XElement(fileTypeName))
        xElementContent = documentRoot.Root
        ' Slot 0 is reserved for the serialized XML. It starts as an empty placeholder, and
        ' GetData overwrites it.
        sharedContentCore = New XMLFileDataCore(New DataNode() {New DataNode(New Byte() {}, "xml")})
        sharedContentCore.ScriptVersion = scriptVersion
        sharedContentCore.GeneratedBy = generatedBy
        SetString("culture", parseCulture.IetfLanguageTag)
    End Sub

    ''' <summary>
    ''' Rebuilds a root view from stored slots. Slot 0 must contain the XML, and every other slot is
    ''' a payload addressed by "{n}" links inside it.
    ''' </summary>
    Public Sub New(data As IEnumerable(Of DataNode))
        sharedContentCore = New XMLFileDataCore(data)
        documentRoot = GetXml(sharedContentCore.Data(0).Data)
        xElementContent = documentRoot.Root
        ' Link validation runs before any value is read. A file whose attributes point past the
        ' end of the slot list fails here with InvalidDataException instead of failing later
        ' inside a getter.
        sharedContentCore.CheckDataRefValid(xElementContent)
        ' GetData writes these two attributes onto the saved root. If either one is absent,
        ' GetString throws InvalidOperationException and the load fails.
        sharedContentCore.ScriptVersion = GetString("ScriptVersion")
        sharedContentCore.GeneratedBy = GetString("GeneratedBy")
        ' Me("culture") uses the default ContainsElement property. Files saved without a culture
        ' attribute are parsed with whatever culture the current thread has.
        If Me("culture") Then
            parseCulture = CultureInfo.GetCultureInfo(GetString("culture"))
        Else
            parseCulture = CultureInfo.CurrentCulture
        End If
    End Sub

    ''' <summary>
    ''' Builds an independent copy. The slot list is a new list, but it holds the same DataNode
    ''' objects, and the XML is copied through the XDocument or XElement copy constructor.
    ''' </summary>
    Private Sub New(other As SerXMLFileFormat)
        sharedContentCore = New XMLFileDataCore(other.sharedContentCore)
        parseCulture = other.parseCulture
        If other.IsRoot Then
            documentRoot = New XDocument(other.documentRoot)
            xElementContent = documentRoot.Root
        Else
            ' A copied non-root element has no parent and documentRoot stays Nothing, so IsRoot is
            ' False and GetData cannot be called on the copy.
            xElementContent = New XElement(other.xElementContent)
        End If
    End Sub

    Public Shared Function CloneShallow(other As SerXMLFileFormat) As SerXMLFileFormat
        Return New SerXMLFileFormat(other)
    End Function

    Public Shared Function CreateFromXElement(source As XElement) As SerXMLFileFormat
        ' Wrapping the element in a container gives the result a parent, so the returned view is
        ' never root. It gets its own fresh core with only the placeholder slot 0.
        Dim xContainer As New XElement("virtualRoot", source)
        Dim newSharedContentCore = New XMLFileDataCore(New DataNode() {New DataNode(New Byte() {}, "xml")})
        Return New SerXMLFileFormat(newSharedContentCore, xContainer.Elements().First)
    End Function

#End Region


#Region "Sub Level Element Constructors"
    ''' <summary>
    ''' Child views share the parent's core, so slots added through a child are visible to the root.
    ''' documentRoot stays Nothing for child views.
    ''' </summary>
    Private Sub New(sharedContentCore As XMLFileDataCore, xElementContent As XElement)
        Me.xElementContent = xElementContent
        Me.sharedContentCore = sharedContentCore
    End Sub
#End Region

#Region "commonFields"
    Public Property ScriptVersion() As String
        Get
            Return sharedContentCore.ScriptVersion
        End Get
        Set(ByVal value As String)
            sharedContentCore.ScriptVersion = value
        End Set
    End Property

    Public Property GeneratedBy() As String
        Get
            Return sharedContentCore.GeneratedBy
        End Get
        Set(ByVal value As String)
            sharedContentCore.GeneratedBy = value
        End Set
    End Property

    ''' <summary>
    ''' Must be called on the root view. It first drops unreferenced slots and renumbers links in
    ''' the live document, then serializes a copy, so the in-memory tree and the returned slots stay
    ''' consistent.
    ''' </summary>
    Public Function GetData() As DataNode()

        If Not IsRoot Then Throw New InvalidOperationException("Inkonsistens im SerFileFormat: Element ist nicht bei der Wurzel")
        sharedContentCore.FlushRefObjectList(xElementContent)

        ' Metadata attributes and the removal of version markers are applied only to this copy, so
        ' the live tree keeps its version markers for further UpdateElementVersion calls.
        Dim xdoc = New XDocument(documentRoot)
        xdoc.Root.@ScriptVersion = ScriptVersion
        xdoc.Root.@GeneratedBy = GeneratedBy
        RemoveElementVersions(xdoc.Root)
        ' The serialized XML replaces the placeholder or the previous XML in slot 0. The returned
        ' array holds slot 0 plus every payload slot that survived the flush.
        sharedContentCore.Data(0) = New DataNode(GetBytesFromXml(xdoc), "xml")
        Return sharedContentCore.Data.ToArray()
    End Function


    Public ReadOnly Property IsRoot() As Boolean
        Get
            ' A root element inside an XDocument has no parent element. The extra documentRoot
            ' check excludes detached copies, which also have no parent.
            Return xElementContent.Parent Is Nothing AndAlso documentRoot IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' This core is shared by every view derived from the same root.
    ''' </summary>
    Private ReadOnly sharedContentCore As XMLFileDataCore
    Private ReadOnly xElementContent As XElement
    Private ReadOnly documentRoot As XDocument

    ''' <summary>
    ''' Holds the hash code of the object an element was generated for. It exists only in memory and
    ''' is stripped on save.
    ''' </summary>
    Private Const attrName_ElementVersion As String = "XMLHelperElementVersion"
#End Region


#Region "GetMethods"




    ''' <summary>
    ''' Exactly one child with this name must exist. Zero or several matches throw, and the message
    ''' includes a dump of this element and the metadata.
    ''' </summary>
    Public Function GetSingleElement(elementName As String) As SerXMLFileFormat
        Dim result = xElementContent.Elements(elementName)
        If result.Count <> 1 Then Throw New InvalidOperationException($"Das Element ""{elementName}"" ist nicht oder mehrfach vorhanden. XML-Dump:{vbCrLf}{GetDump()}{vbCrLf}Skript-Version:{ScriptVersion}{vbCrLf}Generated By:{GeneratedBy}")

        Return GetOrAddElementAt(elementName, 0)
    End Function

    ''' <summary>
    ''' Throws only on duplicates. A missing element is created as an empty child.
    ''' </summary>
    Public Function GetOrAddSingleElement(elementName As String) As SerXMLFileFormat
        Dim result = xElementContent.Elements(elementName)
        If result.Count > 1 Then Throw New InvalidOperationException($"Das Element ""{elementName}"" ist mehrfach vorhanden. XML-Dump:{vbCrLf}{GetDump()}{vbCrLf}Skript-Version:{ScriptVersion}{vbCrLf}Generated By:{GeneratedBy}")
        Return GetOrAddElementAt(elementName, 0)
    End Function

    Public Function GetOrAddElementAt(elementName As String, index As Integer) As SerXMLFileFormat
        ' Appends empty elements until the requested position exists. For example, with no "Item"
        ' children, index 2 appends three of them and returns a view on the third.
        While xElementContent.Elements(elementName).Count <= index
            xElementContent.Add(New XElement(elementName))
        End While
        Return New SerXMLFileFormat(sharedContentCore, xElementContent.Elements(elementName)(index))
    End Function


    Public Function Elements(elementName As String) As IEnumerable(Of SerXMLFileFormat)
        ' The Select is deferred, so each enumeration creates new wrapper views over the current
        ' children. Every wrapper shares this core.
        Return xElementContent.Elements(elementName).Select(Function(v) New SerXMLFileFormat(sharedContentCore, v))

    End Function

    Public Function Elements() As IEnumerable(Of SerXMLFileFormat)
        Return xElementContent.Elements().Select(Function(v) New SerXMLFileFormat(sharedContentCore, v))
    End Function

    Public Function Attributes() As IEnumerable(Of String)
        Return xElementContent.Attributes().Select(Function(v) v.Name.ToString())
    End Function

    ''' <summary>
    ''' The attribute value must be a "{n}" link inside the slot range. Anything else raises
    ''' ArgumentException.
    ''' </summary>
    Private Function GetDataByLink(strLink As String) As DataNode
        Dim intLink = sharedContentCore.TryParseLinkAndValidate(strLink)
        If intLink = -1 Then Throw New ArgumentException($"Die Speicherposition {strLink} ist ungültig")
        Return sharedContentCore.Data(intLink)
    End Function

    ''' <summary>
    ''' With no existing link, a new slot is appended and its link is returned. For example, with 3
    ''' slots, the data goes into slot 3 and "{3}" is returned. An existing link such as "{1}"
    ''' overwrites slot 1 in place.
    ''' </summary>
    Private Function SetData(data As DataNode, Optional strLinkPosition As String = "") As String
        Dim intLink = XMLFileDataCore.TryParseLink(strLinkPosition)
        If intLink = -1 Then
            sharedContentCore.Data.Add(Nothing)
            intLink = sharedContentCore.Data.Count - 1
        End If
        ' Only a supplied link can fail this check, for example "{7}" when there are 3 slots. An
        ' appended slot is always in range.
        If intLink < 0 OrElse intLink > sharedContentCore.Data.Count - 1 Then Throw New ArgumentException($"Der Index des Links ist ungültig. DataCount: {sharedContentCore.Data.Count}; übergebene LinkStrLink: {strLinkPosition}; interpretierter Link: {intLink}")
        sharedContentCore.Data(intLink) = data
        Return XMLFileDataCore.LinkToString(intLink)
    End Function



    ''' <summary>
    ''' Default property, so instance("name") tests whether either an attribute or a child element
    ''' with that name exists.
    ''' </summary>
    Default Public ReadOnly Property ContainsElement(elementName As String) As Boolean
        Get
            Return xElementContent.Attributes(elementName).Count() > 0 OrElse xElementContent.Elements(elementName).Count() > 0
        End Get
    End Property


    Public ReadOnly Property ElementCount(elementName As String) As Integer
        Get
            Return xElementContent.Elements(elementName).Count()
        End Get
    End Property

    Public Property FontLoader As IFontLoader
        Get
            Return sharedContentCore.FontLoader
        End Get
        Set(value As IFontLoader)
            ' The loader is shared by the whole tree through the core, and GetFont relies on it
            ' being set.
            If value Is Nothing Then Throw New ArgumentNullException
            sharedContentCore.FontLoader = value
        End Set
    End Property


#Region "getter"


    Public Function GetBoolean(elementName As String) As Boolean
        ' Boolean values are written as "True" or "False" whatever the culture, so parsing does
        ' not need the culture.
        Return Boolean.Parse(GetString(elementName))
    End Function

    Public Function GetByte(elementName As String) As Byte
        Return Byte.Parse(GetString(elementName), parseCulture)
    End Function

    Public Function GetColor(elementName As String) As Drawing.Color
        ' The color lives in a child element with byte attributes A, R, G and B, matching what
        ' SetColor writes.
        Dim eBaseColor = GetSingleElement(elementName)
        Return Color.FromArgb(eBaseColor.GetByte("A"), eBaseColor.GetByte("R"), eBaseColor.GetByte("G"), eBaseColor.GetByte("B"))
    End Function

    Public Function GetDate(elementName As String) As Date
        ' The stored value is the tick count written by SetDate, so the Kind of the original Date
        ' is not restored.
        Return New Date(GetLong(elementName))
    End Function

    Public Function GetFont(elementName As String) As Drawing.Font
        Dim eBaseFont = GetSingleElement(elementName)
        ' Style and Unit are stored as their integer enum values. GdiCharSet is written with
        ' SetInteger but read as a byte.
        Return FontLoader.LoadFont(eBaseFont.GetString("Family"), eBaseFont.GetSingle("Size"), eBaseFont.GetInteger("Style"), eBaseFont.GetInteger("Unit"), eBaseFont.GetByte("GdiCharSet"), eBaseFont.GetBoolean("GdiVerticalFont"))
    End Function

    Public Function GetImage(elementName As String) As Drawing.Image
        ' The literal "Nothing" marks a null image. A link such as "{3}" passes through GetString
        ' unchanged, because unmasking only strips a backslash.
        If GetString(elementName) = "Nothing" Then Return Nothing
        ' The raw attribute is used here because it must still be in link form to locate the slot.
        Dim dat = GetDataByLink(GetAttribute(elementName))
        ' The stream is not disposed, because Image.FromStream needs its stream to stay open for
        ' the lifetime of the image.
        Dim memStrm As New MemoryStream(dat.Data)
        Return Image.FromStream(memStrm)
    End Function

    Public Function GetInteger(elementName As String) As Integer
        Return Integer.Parse(GetString(elementName), parseCulture)
    End Function

    Public Function GetLong(elementName As String) As Long
        Return Long.Parse(GetString(elementName), parseCulture)
    End Function

    Public Function GetPadding(elementName As String) As Padding
        Dim ePadding = GetSingleElement(elementName)
        Return New Padding(ePadding.GetInteger("Left"), ePadding.GetInteger("Top"), ePadding.GetInteger("Right"), ePadding.GetInteger("Bottom"))
    End Function

    Public Function GetPen(elementName As String) As Drawing.Pen
        Dim ePen = GetSingleElement(elementName)
        Return New Drawing.Pen(ePen.GetColor("Color"), ePen.GetSingle("Width"))
    End Function

    Public Function GetPoint(elementName As String) As Drawing.Point
        Dim ePoint = GetSingleElement(elementName)
        Return New Drawing.Point(ePoint.GetInteger("X"), ePoint.GetInteger("Y"))
    End Function

    Public Function GetPointF(elementName As String) As Drawing.PointF
        Dim ePoint = GetSingleElement(elementName)
        Return New Drawing.PointF(ePoint.GetSingle("X"), ePoint.GetSingle("Y"))
    End Function



    Public Function GetRectangle(elementName As String) As Drawing.Rectangle
        Dim eRectangle = GetSingleElement(elementName)
        Return New Rectangle(eRectangle.GetInteger("X"), eRectangle.GetInteger("Y"), eRectangle.GetInteger("Width"), eRectangle.GetInteger("Height"))
    End Function

    Public Function GetRectangleF(elementName As String) As Drawing.RectangleF
        Dim eRectangle = GetSingleElement(elementName)
        Return New RectangleF(eRectangle.GetSingle("X"), eRectangle.GetSingle("Y"), eRectangle.GetSingle("Width"), eRectangle.GetSingle("Height"))
    End Function

    Public Function GetSingle(elementName As String) As Single
        ' Dots become the decimal separator of the parse culture. Parsing then falls back to
        ' Convert.ToSingle and finally to ParseSingleManual; only the last failure is reported.
        Dim strActValue = GetString(elementName).Replace(".", parseCulture.NumberFormat.NumberDecimalSeparator)
        ' With the de-DE culture, a stored "1.5" has already become "1,5" at this point and parses
        ' as 1.5.
        Try
            Return Single.Parse(strActValue, parseCulture)
        Catch ex As Exception
            Try
                Return Convert.ToSingle(strActValue)
            Catch ex2 As Exception
            End Try
            Try
                Return ParseSingleManual(strActValue)
            Catch ex3 As Exception
                Throw New FormatException($"Fehler beim Parsen in Single. Wert: {strActValue} elementName: {elementName}", ex3)
            End Try

        End Try
    End Function

    ''' <summary>
    ''' Splits the text into integer digits, fraction digits and an exponent, then scales the
    ''' result. For example, "12,5E2" gives 12, 5 and 2, so 125 × 10^(−1+2) = 1250.
    ''' </summary>
    Public Function ParseSingleManual(ByVal strSng As String) As Single
        Dim replacedString = strSng.Replace(".", ",")
        Dim arr1 As String() = replacedString.Split(",")
        Dim strExp1 = arr1(0).Trim()
        Dim arrExp As String(), strExp2 As String
        ' Without a separator, the whole text must be an integer, so an exponent such as "1E3" is
        ' not recognized and Integer.Parse throws.
        If arr1.Count = 1 Then
            arrExp = New String() {arr1(0)}
            strExp2 = ""
        ElseIf arr1.Count = 2 Then
            ' Only an uppercase E after the separator starts an exponent. More than one separator
            ' throws FormatException.
            arrExp = arr1(1).Split("E"c)
            strExp2 = arrExp(0).Trim()
        Else
            Throw New FormatException()
        End If

        Dim potString = If(arrExp.Count = 1, "0", arrExp(1))
        Dim pot = Integer.Parse(potString)
        Dim int As Integer = Integer.Parse(strExp1 + strExp2)
        ' Dividing by 10 to the power of the number of fraction digits restores the decimal point
        ' that was removed when the digits were joined.
        Return CSng(int * Math.Pow(10, (-strExp2.Length + pot)))
    End Function

    Public Function GetSize(elementName As String) As Drawing.Size
        Dim eSize = GetSingleElement(elementName)
        Return New Size(eSize.GetInteger("Width"), eSize.GetInteger("Height"))
    End Function

    Public Function GetSizeF(elementName As String) As Drawing.SizeF
        Dim eSize = GetSingleElement(elementName)
        Return New SizeF(eSize.GetSingle("Width"), eSize.GetSingle("Height"))
    End Function

    Public Function GetString(elementName As String) As String
        ' Every string getter goes through unmasking, which reverses the backslash escape that
        ' SetString adds to link-like text.
        Return XMLFileDataCore.UnmaskStrvalue(GetAttribute(elementName))
    End Function

    ''' <summary>
    ''' Reads the raw stored text without unmasking. A missing attribute throws, and the message
    ''' dumps the parent element for context.
    ''' </summary>
    Private Function GetAttribute(elementName As String) As String
        Dim attr = xElementContent.Attributes(elementName).FirstOrDefault()
        If attr IsNot Nothing Then
            Return xElementContent.Attribute(elementName).Value
        Else
            Throw New InvalidOperationException($"Das Attribut ""{elementName}"" ist nicht vorhanden. XML-Dump (Parent):{vbCrLf}{GetDumpOfParent()}{vbCrLf}Skript-Version:{ScriptVersion}{vbCrLf}Generated By:{GeneratedBy}")
        End If
    End Function


#End Region

    ''' <summary>
    ''' Turns slot 0 bytes into an XDocument, and GetBytesFromXml does the reverse for GetData.
    ''' </summary>
    Public Shared Function GetXml(data() As Byte) As XDocument
        Using strm = New MemoryStream(data)
            Return XDocument.Load(strm)
        End Using
    End Function

    Public Shared Function GetBytesFromXml(xml As XDocument) As Byte()
        Using strm = New MemoryStream
            xml.Save(strm)
            Return strm.ToArray()
        End Using
    End Function


#End Region

#Region "SetMethods"

#Region "Attribute Setter"
    Private Sub SetAttribute(attribute As String, value As String)
        SetAttribute(xElementContent, attribute, value)
    End Sub

    ''' <summary>
    ''' Creates the attribute when it is absent and overwrites it otherwise, so setters can be
    ''' called repeatedly on the same name.
    ''' </summary>
    Private Shared Sub SetAttribute(element As XElement, attribute As String, value As String)
        If element.Attributes(attribute).Count() = 0 Then
            element.Add(New XAttribute(attribute, value))
        Else
            element.Attributes(attribute)(0).Value = value
        End If
    End Sub

    ''' <summary>
    ''' Payloads reuse the slot their attribute already links to. A new attribute, or an existing
    ''' one whose value is not a link (for example "Nothing"), gets a newly appended slot.
    ''' </summary>
    Private Sub SetAttributeData(attribute As String, data As DataNode)
        If xElementContent.Attributes(attribute).Count() = 0 Then
            xElementContent.Add(New XAttribute(attribute, SetData(data)))
        Else
            xElementContent.Attributes(attribute)(0).Value = SetData(data, xElementContent.Attributes(attribute)(0).Value)
        End If
    End Sub
#End Region

#Region "setter"
    Public Sub SetBoolean(elementName As String, value As Boolean)
        ' Boolean formatting ignores the culture argument and yields "True" or "False", which
        ' matches Boolean.Parse in GetBoolean.
        SetString(elementName, value.ToString(parseCulture))
    End Sub

    Public Sub SetByte(elementName As String, value As Byte)
        SetString(elementName, value.ToString(parseCulture))
    End Sub

    Public Sub SetColor(elementName As String, color As Drawing.Color)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetByte("A", color.A)
        eBase.SetByte("R", color.R)
        eBase.SetByte("G", color.G)
        eBase.SetByte("B", color.B)
    End Sub

    Public Sub SetDate(elementName As String, [Date] As Date)
        ' Only the tick count is stored, so the Kind of the date is not kept.
        SetLong(elementName, [Date].Ticks)
    End Sub

    Public Sub SetFont(elementName As String, value As Drawing.Font)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetString("Family", value.FontFamily.Name)
        eBase.SetSingle("Size", value.Size)
        eBase.SetInteger("Style", CInt(value.Style))
        eBase.SetInteger("Unit", CInt(value.Unit))
        eBase.SetInteger("GdiCharSet", value.GdiCharSet)
        eBase.SetBoolean("GdiVerticalFont", value.GdiVerticalFont)
    End Sub

    Public Sub SetImage(elementName As String, img As Drawing.Image, compress As Drawing.Imaging.ImageFormat, fileExtension As String)
        If img Is Nothing Then
            ' The attribute now holds plain text. A slot it linked to before becomes unreferenced
            ' and is removed by the next GetData.
            SetString(elementName, "Nothing")
        Else
            Try
                Dim ms As New MemoryStream()
                img.Save(ms, compress)
                ' The payload slot stores the encoded bytes with the given extension. The
                ' attribute then holds the link to that slot.
                Dim dat As New DataNode(ms.GetBuffer, fileExtension)
                SetAttributeData(elementName, dat)
                ms.Close()
            Catch ex As Exception
                ' Every failure while encoding or storing is reported as OutOfMemoryException,
                ' with the original exception kept as the inner exception.
                Throw New System.OutOfMemoryException("Nicht genügend verfügbarer Arbeitsspeicher", ex)
            End Try
        End If
    End Sub

    Public Sub SetInteger(elementName As String, value As Integer)
        SetString(elementName, value.ToString(parseCulture))
    End Sub

    Public Sub SetLong(elementName As String, value As Long)
        SetString(elementName, value.ToString(parseCulture))
    End Sub

    Public Sub SetPadding(elementName As String, value As Padding)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetInteger("Left", value.Left)
        eBase.SetInteger("Top", value.Top)
        eBase.SetInteger("Right", value.Right)
        eBase.SetInteger("Bottom", value.Bottom)
    End Sub

    Public Sub SetPen(elementName As String, value As Drawing.Pen)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetColor("Color", value.Color)
        eBase.SetSingle("Width", value.Width)
    End Sub

    Public Sub SetPoint(elementName As String, value As Drawing.Point)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetInteger("X", value.X)
        eBase.SetInteger("Y", value.Y)
    End Sub

    Public Sub SetPointF(elementName As String, value As Drawing.PointF)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetSingle("X", value.X)
        eBase.SetSingle("Y", value.Y)
    End Sub

    Public Sub SetRectangle(elementName As String, Rect As Drawing.Rectangle)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetInteger("X", Rect.X)
        eBase.SetInteger("Y", Rect.Y)
        eBase.SetInteger("Width", Rect.Width)
        eBase.SetInteger("Height", Rect.Height)
    End Sub

    Public Sub SetRectangleF(elementName As String, Rect As Drawing.RectangleF)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetSingle("X", Rect.X)
        eBase.SetSingle("Y", Rect.Y)
        eBase.SetSingle("Width", Rect.Width)
        eBase.SetSingle("Height", Rect.Height)
    End Sub

    Public Sub SetSingle(elementName As String, value As Single)
        ' G9 keeps enough digits for a Single to round-trip, and the parse culture's decimal
        ' separator matches what GetSingle expects.
        SetString(elementName, value.ToString("G9", parseCulture))
    End Sub

    Public Sub SetSize(elementName As String, value As Drawing.Size)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetInteger("Width", value.Width)
        eBase.SetInteger("Height", value.Height)
    End Sub

    Public Sub SetSizeF(elementName As String, value As Drawing.SizeF)
        Dim eBase = GetOrAddSingleElement(elementName)
        eBase.SetSingle("Width", value.Width)
        eBase.SetSingle("Height", value.Height)
    End Sub

    Public Sub SetString(elementName As String, value As String)
        ' Masking keeps a user string such as "{2}" from being read as a data link by the load
        ' check, the flush or GetImage.
        SetAttribute(elementName, XMLFileDataCore.MaskStrvalue(value))
    End Sub

    ''' <summary>
    ''' An attribute takes precedence over elements. Otherwise only the element at the given
    ''' position among same-named children is removed. Returns False when nothing with that name
    ''' exists.
    ''' </summary>
    Public Function RemoveItem(elementName As String, Optional index As Integer = 0) As Boolean
        If xElementContent.Attributes(elementName).Count() > 0 Then
            xElementContent.Attribute(elementName).Remove()
            Return True
        ElseIf xElementContent.Elements(elementName).Count() > 0 Then
            xElementContent.Elements(elementName)(index).Remove()
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub RemoveAllEntriesOfItem(elementName)
        ' Removes index 0 on each pass until RemoveItem reports nothing left, which clears the
        ' attribute and every element with this name.
        While (RemoveItem(elementName))
        End While
    End Sub


    ''' <summary>
    ''' An attribute is renamed by copying its raw value, so masking and links survive, and an
    ''' existing attribute with the new name is overwritten. For elements, every child with the old
    ''' name is renamed.
    ''' </summary>
    Public Function RenameItem(elementName As String, newElementName As String) As Boolean
        If newElementName = elementName Then
            Return True
        ElseIf xElementContent.Attributes(elementName).Count > 0 Then
            SetAttribute(newElementName, xElementContent.Attribute(elementName).Value)
            xElementContent.Attribute(elementName).Remove()
            Return True
        ElseIf xElementContent.Elements(elementName).Count > 0 Then
            For Each item In xElementContent.Elements(elementName)
                item.Name = newElementName
            Next

            Return True
        Else
            Return False
        End If
    End Function

#End Region

#End Region

#Region "Element Versionierung"
    Public Sub SetElementVersion(refObj As Object)
        ' Stamps the element with the hash code of the object it was generated for.
        ' UpdateElementVersionStep1 later matches elements to objects by this value.
        SetInteger(attrName_ElementVersion, refObj.GetHashCode)
    End Sub

    ''' <summary>
    ''' Strips the version markers recursively. GetData calls this on the copy being saved, so saved
    ''' files never contain them.
    ''' </summary>
    Private Shared Sub RemoveElementVersions(source As XElement)
        source.Attributes(attrName_ElementVersion).Remove()
        For Each x In source.Elements()
            RemoveElementVersions(x)
        Next
    End Sub

    ''' <summary>
    ''' Inserts before the same-named child currently at insertIndex. When fewer such children
    ''' exist, the item is appended at the end of this element.
    ''' </summary>
    Private Sub InsertItem(item As XElement, insertIndex As Integer, nodeNameToFilterIndex As String)
        If xElementContent.Elements(nodeNameToFilterIndex).Count() <= insertIndex Then
            xElementContent.Add(item)
        Else
            Dim refItem = xElementContent.Elements(nodeNameToFilterIndex)(insertIndex)
            refItem.AddBeforeSelf(item)
        End If

    End Sub

    Private Sub MoveItem(item As XElement, newIndex As Integer, indexElementName As String)
        ' Positions are counted after the item has been detached, so newIndex refers to the list
        ' without the item.
        item.Remove()
        InsertItem(item, newIndex, indexElementName)
    End Sub

    ''' <summary>
    ''' Reorders same-named children to follow newVersion. Example: [F, h1, h2], where F has no
    ''' marker, with new objects hashing h2 and h3. h1 is removed, h2 moves to 0 giving [h2, F], and
    ''' a new h3 is inserted at 1 giving [h2, h3, F]. Step 2 then restores F to index 0, giving [F,
    ''' h2, h3].
    ''' </summary>
    Public Sub UpdateElementVersionStep1(elementName As String, newVersion As IEnumerable)
        Dim intValidVersions As New List(Of String)
        For Each item In newVersion
            intValidVersions.Add(item.GetHashCode.ToString)
        Next
        ' Drops only the elements whose stored hash matches no object in the new sequence.
        ' Elements without a marker are never removed here.
        xElementContent.Elements(elementName).Where(Function(Element) Element.Attributes(attrName_ElementVersion).Count > 0 AndAlso Not intValidVersions.Contains(Element.Attribute(attrName_ElementVersion))).Remove()
        Dim i = 0
        Dim lstFixedElements As New List(Of Object)

        ' The registry slot for this name must be free, so UpdateElementVersionStep2 has to run
        ' before Step 1 is called again for the same name.
        If sharedContentCore.FixedElements.Contains(elementName) Then
            Throw New Exception("Inkonsistenz im LoadSaveHelper Versioning")
        Else
            sharedContentCore.FixedElements.Add(elementName, lstFixedElements)
        End If
        For Each item In xElementContent.Elements(elementName)
            ' Elements without a marker are recorded as a pair of their original position and the
            ' element, so Step 2 can put them back after the reorder.
            If item.Attributes(attrName_ElementVersion).Count() = 0 Then lstFixedElements.Add({i, item})
            i += 1
        Next
        'Element reihenfolge nach VersionEl anordnen.
        For A = 0 To intValidVersions.Count - 1
            Dim Version = intValidVersions(A)
            Dim elRefItem = xElementContent.Elements(elementName).Where(Function(Element) Element.Attributes(attrName_ElementVersion).Count > 0 AndAlso Element.Attribute(attrName_ElementVersion).Value = Version).FirstOrDefault
            If elRefItem Is Nothing Then
                'NewIitem
                InsertItem(New XElement(elementName), A, elementName)
                ' The new element is found again by position after insertion and stamped with the
                ' hash of the matching object.
                Dim NewelVersionElement = Elements(elementName)(A)
                NewelVersionElement.SetElementVersion(newVersion(A))
            Else
                'Existing Item
                MoveItem(elRefItem, A, elementName)
            End If
        Next
    End Sub

    Public Sub UpdateElementVersionStep2(elementName As String)
        ' Restores each marker-less element to its recorded position in the order it was recorded,
        ' then frees the registry entry for the next Step 1.
        For Each item In sharedContentCore.FixedElements(elementName)
            MoveItem(item(1), item(0), elementName)
        Next
        sharedContentCore.FixedElements.Remove(elementName)
    End Sub


#End Region

#Region "private exception logging"

    Private Function GetDump() As Object
        Return GenerateMaskedDump(xElementContent)
    End Function

    Private Function GetDumpOfParent() As String
        If IsRoot Then
            ' A root element has no parent to dump, so it is wrapped in a marker element instead.
            Return GenerateMaskedDump(New XElement("CONTENT_IS_ALREADY_ROOT", xElementContent))
        End If
        Return GenerateMaskedDump(xElementContent.Parent)
    End Function

    Public Function GenerateMaskedDump() As String
        Return GenerateMaskedDump(xElementContent)
    End Function

    Private Shared Function GenerateMaskedDump(elem As XElement) As String
        Dim generator = New XmlMaskDumpGenerator(elem)
        Return generator.generateDump()
    End Function

    Private Function ShouldGenerateParentDump() As Boolean
        ' True only for an element with no children and no attributes that still has a parent.
        Return Not xElementContent.Elements().Any() AndAlso Not xElementContent.Attributes().Any() AndAlso xElementContent.Parent IsNot Nothing
    End Function
#End Region

#Region "inner classes"
    ''' <summary>
    ''' Holds the state shared by a root view and all views derived from it: the slot list,
    ''' metadata, the versioning registry and the font loader.
    ''' </summary>
    <Serializable()>
    Private Class XMLFileDataCore
        Public Sub New(data As IEnumerable(Of DataNode))
            Me.Data = New List(Of DataNode)(data)
        End Sub

        ''' <summary>
        ''' The slot list is copied into a new list. Registry entries refer to the same position
        ''' lists as the source.
        ''' </summary>
        Public Sub New(other As XMLFileDataCore)
            Me.New(other.Data)
            Me.ScriptVersion = other.ScriptVersion
            Me.GeneratedBy = other.GeneratedBy
            Me.FontLoader = other.FontLoader

            For Each item As DictionaryEntry In other.FixedElements
                FixedElements.Add(item.Key, item.Value)
            Next
        End Sub

        Public ReadOnly Data As List(Of DataNode)
        Public Property ScriptVersion() As String
        Public Property GeneratedBy() As String
        ''' <summary>
        ''' Maps an element name to the list of marker-less elements recorded between Step 1 and
        ''' Step 2 of versioning.
        ''' </summary>
        Public ReadOnly FixedElements As IDictionary = New ListDictionary
        Public Property FontLoader As IFontLoader = New NativeFontLoader

        ''' <summary>
        ''' Rewrites every link under the element through the old-to-new index map built by
        ''' FlushRefObjectList.
        ''' </summary>
        Private Shared Sub SetNewLink(refElement As XElement, ByRef relationList As List(Of Integer))

            For Each att In refElement.Attributes()
                Dim intCurLink = TryParseLink(att.Value)
                If intCurLink <> -1 Then
                    att.Value = LinkToString(relationList(intCurLink))
                End If
            Next

            For Each el In refElement.Elements()
                SetNewLink(el, relationList)
            Next

        End Sub


        ''' <summary>
        ''' Returns the slot index only when the link syntax is valid and the index is below
        ''' Data.Count, otherwise -1.
        ''' </summary>
        Public Function TryParseLinkAndValidate(strLink As String) As Integer
            Dim link As Integer = TryParseLink(strLink)
            If link >= 0 AndAlso link < Data.Count Then
                Return link
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Accepts only "{n}" with n a non-negative integer. For example, "{12}" gives 12, while
        ''' "{-1}" or "{}" give -1.
        ''' </summary>
        Public Shared Function TryParseLink(str As String) As Integer
            If str.Length >= 3 AndAlso str.First() = "{" AndAlso str.Last() = "}" Then
                Dim intSub = str.Substring(1, str.Length - 2)
                If (IsNumeric(intSub)) Then
                    Dim result As Integer
                    If Integer.TryParse(intSub, result) AndAlso result >= 0 Then Return result
                End If
            End If
            Return -1
        End Function

        Public Shared Function LinkToString(link As Integer) As String
            Return "{" & link.ToString & "}"
        End Function

        ''' <summary>
        ''' Link-like text gets one leading backslash. Leading backslashes before such text are
        ''' kept, with one more added. Example: "{3}" becomes "\{3}" and "\{3}" becomes "\\{3}".
        ''' Text that is not link-like, such as "\abc", is unchanged.
        ''' </summary>
        Public Shared Function MaskStrvalue(val As String) As String
            If TryParseLink(val) <> -1 Then
                Return "\" & val
            ElseIf val.FirstOrDefault() = "\" Then
                Return "\" & MaskStrvalue(val.Substring(1))
            End If
            Return val
        End Function

        Private Const MaskChar As String = "\"

        ''' <summary>
        ''' Reverses MaskStrvalue. "\{3}" gives "{3}" and "\\{3}" gives "\{3}", while "\abc" stays
        ''' as it is because the text after the backslash is not a link.
        ''' </summary>
        Public Shared Function UnmaskStrvalue(val As String) As String
            If val.Length < 1 Then Return val
            Dim valUnmasked = val.Substring(1)
            If TryParseLink(valUnmasked) <> -1 Then
                Return valUnmasked
            ElseIf valUnmasked.FirstOrDefault() = "\" Then
                Return "\" & UnmaskStrvalue(valUnmasked)
            End If
            Return val
        End Function


        ''' <summary>
        ''' Recursively rejects any attribute in link form whose index lies outside the slot list.
        ''' Masked strings begin with a backslash and are skipped.
        ''' </summary>
        Public Sub CheckDataRefValid(root As XElement)
            For Each att In root.Attributes()
                If TryParseLink(att.Value) <> -1 AndAlso TryParseLinkAndValidate(att.Value) = -1 Then Throw New IO.InvalidDataException($"Die Datenstruktur ist nicht vollständig: der Link ""{att.Value}"" im Attribut ""{att.Name.ToString}"" im Element ""{root.Name.ToString}"" ist ungültig. Data.Count: {Data.Count}.")
            Next

            For Each el In root.Elements()
                CheckDataRefValid(el)
            Next

        End Sub

        ''' <summary>
        ''' Keeps slot 0 and every slot referenced under the element, then compacts the list.
        ''' Example: 4 slots with links {1} and {3} gives keep flags [T,T,F,T], map [0,1,−1,2], slot
        ''' 2 deleted, and "{3}" rewritten to "{2}".
        ''' </summary>
        Public Sub FlushRefObjectList(xElementContent As XElement)
            Dim intpurgeList As New List(Of Boolean)
            intpurgeList.Add(True)
            For a = 1 To Data.Count - 1
                intpurgeList.Add(False)
            Next

            AnalyseXElement(xElementContent, intpurgeList)

            Dim intPurgeCount As Integer = 0
            Dim intRelationList As New List(Of Integer)
            For a = 0 To Data.Count - 1
                If intpurgeList(a) Then
                    intRelationList.Add(a - intPurgeCount)
                Else
                    ' Removal shifts the later slots down, so the current slot sits at a minus the
                    ' number of slots already removed.
                    Data.RemoveAt(a - intPurgeCount)
                    intPurgeCount += 1
                    intRelationList.Add(-1)
                End If
            Next

            SetNewLink(xElementContent, intRelationList)
        End Sub

        ''' <summary>
        ''' Marks each slot that is linked from any attribute in the subtree. Invalid or
        ''' out-of-range links are ignored.
        ''' </summary>
        Private Sub AnalyseXElement(refElement As XElement, ByRef flushList As List(Of Boolean))
            For Each att In refElement.Attributes()
                Dim intLink = TryParseLinkAndValidate(att.Value)
                If intLink <> -1 Then flushList(intLink) = True
            Next

            For Each el In refElement.Elements()
                AnalyseXElement(el, flushList)
            Next
        End Sub
    End Class
#End Region

End Class
