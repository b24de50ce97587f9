' Converts a form template's serialized XML tree in place between script versions 1.0 and 1.5, in
' both directions. Each public entry point checks the version and that it was given the root node,
' then rewrites GeneralInformations and walks every Page. Each page in turn walks its objects and
' hands those whose type resolves through Context.SelControlTypeMapping to a per-control
' converter. Version 1.0 keeps controls as plain type names with Left/Top/Width/Height integers,
' while 1.5 uses Sel-prefixed names, SizeF sizes and a RotatePoint at the control's centre. The
' two directions apply mirrored pixel offsets, using the name pairs in the shared TypeDictionary.
Imports AppWorkspace
Imports FormPrinter.Gui_FP.Gui.SelControls

Namespace App.Core.DataModel
Public Class Conversion
    ''' <summary>
    ''' Konvertiert die Übergebenen Formulardaten von Script Version 1.0 zu Version 1.5.
    ''' </summary>
    ''' <param name="formularNode">Die SerXMLFileFormat-Node mit ScriptVersion 1.0 zum Konvertieren auf ScriptVersion 1.5. 
    ''' (Der in diesem Node enthaltenen ScriptVersion-Wert wird geändert)</param>
    Public Shared Sub ConvertFormularXML_10_To_15(formularNode As SerXMLFileFormat)
        ' Both checks run before anything is written, so a rejected node is left unchanged.
        If formularNode.ScriptVersion <> "1.0" Then Throw New ArgumentException("Die ScriptVersion muss 1.0 sein")
        If Not formularNode.IsRoot Then Throw New ArgumentException("Die Source muss sich in der Root-Ebene befinden")

        'MPZ (Page-Format) Lesen
        Dim pageSize As Size
        ' Format is read first because every page's CanvasSize is set from it further down.
        Dim genInfNode As SerXMLFileFormat = formularNode.GetSingleElement("GeneralInformations")
        pageSize = genInfNode.GetSize("Format")

        'FormularSchablone subItems renamen
        Dim genFontNode As SerXMLFileFormat
        With genInfNode
            If .ContainsElement("GeneralFont") Then
                genFontNode = .GetSingleElement("GeneralFont")
                genFontNode.RenameItem("Units", "Unit") 'Neue Propertybezeichnung (Units ab Apr. 2014 -> Unit)

                If Not .ContainsElement("LastSettedFont") Then 'Nur wenn noch keine LastSettedFont besteht
                    .SetFont("LastSettedFont", .GetFont("GeneralFont")) 'Wert von "GeneralFont" auch in die LastSettedFont schreiben
                End If
            End If

            'Calibrations bei älterem Muster einfügen (ab Mai 2015)
            If Not .ContainsElement("Calibrations") Then
                ' The return value is not used; the call only adds an empty Calibrations element.
                .GetOrAddSingleElement("Calibrations")
            End If

            ' OrElse means GetSingle is only read when the element exists; a missing, zero or
            ' negative zoom becomes 1.
            If Not .ContainsElement("ZoomFactor") OrElse .GetSingle("ZoomFactor") <= 0 Then
                .SetSingle("ZoomFactor", 1)
            End If
        End With

        'Print-Rule-Informations
        If genInfNode.ContainsElement("DataConnect") Then
            Dim dataConnect = genInfNode.GetSingleElement("DataConnect")
            ' The mapping runs only when the new page-mode item is absent and the old
            ' MergeDruckeinweisung item exists; otherwise DataConnect stays as it is, so a second
            ' pass changes nothing.
            If Not dataConnect.ContainsElement("SerialPrintPrintPagesInStageConfiguration") And dataConnect.ContainsElement("MergeDruckeinweisung") Then

                Dim pageMode As PrintPagesInStageMode
                Dim recordMode As PrintRecordsInStageMode

                ' Old value 0 confirms each page and record, 1 confirms only each record, and 2 or
                ' 3 never confirm; any other value leaves both locals at their zero enum value,
                ' which is then written.
                Select Case dataConnect.GetInteger("MergeDruckeinweisung")
                    Case 0
                        pageMode = PrintPagesInStageMode.ConfirmEveryPage
                        recordMode = PrintRecordsInStageMode.ConfirmEveryRecord
                    Case 1
                        pageMode = PrintPagesInStageMode.NeverConfirm
                        recordMode = PrintRecordsInStageMode.ConfirmEveryRecord
                    Case 2, 3
                        pageMode = PrintPagesInStageMode.NeverConfirm
                        recordMode = PrintRecordsInStageMode.NeverConfirm
                End Select

                ' Both modes are stored as integers under the new item names, and the old
                ' MergeDruckeinweisung item is kept.
                dataConnect.SetInteger("SerialPrintPrintPagesInStageConfiguration", pageMode)
                dataConnect.SetInteger("SerialPrintPrintRecordsInStageConfiguration", recordMode)
            End If
        End If

        'Alle Pages durchgehen und convertieren
        Dim pagesNode = formularNode.GetSingleElement("Pages")

        ' ToArray takes a fixed copy of the page list before the pages are rewritten.
        For Each PageNode As SerXMLFileFormat In pagesNode.Elements("Page").ToArray()
            ' The page type passed here always satisfies the base-type check in
            ' ConvertPageXML_10_To_15.
            ConvertPageXML_10_To_15(GetType(Global.AppWorkspace.AppWorkspace.AppWorkspacePage), PageNode, pageSize)
        Next

        'ScriptVersion in die Formularschablone schreiben
        formularNode.ScriptVersion = "1.5"
    End Sub

    ''' <summary>
    ''' Konvertiert die Übergebenen Formulardaten von Script Version 1.5 zu Version 1.0.
    ''' </summary>
    ''' <param name="formularNode">Die SerXMLFileFormat-Node mit ScriptVersion 1.5 zum Konvertieren auf ScriptVersion 1.0. 
    ''' (Der in diesem Node enthaltenen ScriptVersion-Wert wird geändert)</param>
    Public Shared Sub ConvertFormularXML_15_To_10(formularNode As SerXMLFileFormat)
        If formularNode.ScriptVersion <> "1.5" Then Throw New ArgumentException("Die ScriptVersion muss 1.5 sein")
        If Not formularNode.IsRoot Then Throw New ArgumentException("Die Source muss sich in der Root-Ebene befinden")

        Dim genInfNode As SerXMLFileFormat = formularNode.GetSingleElement("GeneralInformations")
        ' Only GeneralFont is touched on the way down; Calibrations, ZoomFactor, LastSettedFont
        ' and the DataConnect modes added by the upward path remain in the 1.0 output.
        TranslatetFixOrAddGeneralFont(genInfNode)

        'Alle Pages durchgehen und convertieren
        Dim pagesNode As SerXMLFileFormat = formularNode.GetSingleElement("Pages")
        For Each PageNode As SerXMLFileFormat In pagesNode.Elements("Page").ToArray()
            ConvertPageXML_15_To_10(PageNode)
        Next

        'ScriptVersion in die Formularschablone schreiben
        formularNode.ScriptVersion = "1.0"
    End Sub

    ''' <summary>
    ''' Guarantees a GeneralFont for 1.0: if the element is missing or has no Family item, it is
    ''' overwritten with Arial 10 passed through ValidateFontToCompatible, which is built on every
    ''' call even when unused. The Unit item is then renamed to the 1.0 spelling Units.
    ''' </summary>
    Private Shared Sub TranslatetFixOrAddGeneralFont(genInfNode As SerXMLFileFormat)
        Dim myFont = SelectableControlBase.ValidateFontToCompatible(New Font("Arial", 10))
        If Not genInfNode.ContainsElement("GeneralFont") OrElse Not genInfNode.GetSingleElement("GeneralFont").ContainsElement("Family") Then
            genInfNode.SetFont("GeneralFont", myFont)
        End If
        With genInfNode.GetSingleElement("GeneralFont")
            .RenameItem("Unit", "Units")
        End With
    End Sub

    '                    MemberType,   NewType
    Private Shared ReadOnly TypeDictionary As New Dictionary(Of String, String)

    ''' <summary>
    ''' The shared constructor fills TypeDictionary exactly once before any shared member is used,
    ''' so the Add calls never meet a duplicate key.
    ''' </summary>
    Shared Sub New()
        InitializeTypeDictionary()
    End Sub

#Region "Private ConvertFormularXML-Functions"

    ''' <summary>
    ''' Keys are the 1.5 type names and values the 1.0 names; the upward path searches by value, the
    ''' downward path looks up by key.
    ''' </summary>
    Private Shared Sub InitializeTypeDictionary()
        TypeDictionary.Add("SelCheckBox", "CheckBox")
        TypeDictionary.Add("SelDateTimePicker", "DateTimePicker")
        TypeDictionary.Add("SelLabel", "Label")
        TypeDictionary.Add("SelPictureBox", "PictureBox")
        TypeDictionary.Add("SelTextBox", "TextBox")
    End Sub

    ''' <summary>
    ''' Renames the page items to their 1.5 names, adds the canvas items a 1.5 page carries, then
    ''' converts each object.
    ''' </summary>
    Private Shared Sub ConvertPageXML_10_To_15(pageType As Type, pageNode As SerXMLFileFormat, formularFormat As Size)
        ' BaseTypeEqual accepts the page type itself or any subclass of it.
        If Not (BaseTypeEqual(pageType, GetType(Global.AppWorkspace.AppWorkspace.AppWorkspacePage))) Then Throw New ArgumentException("Die Seite muss vom Typ AppWorkspaceSeite sein")

        'Die Page-Item-Namen translaten
        With pageNode
            ' When RenameItem returns False, a BackgroundImage item with no image, in JPEG format,
            ' is written instead.
            If Not .RenameItem("Formularschablone", "BackgroundImage") Then
                .SetImage("BackgroundImage", Nothing, System.Drawing.Imaging.ImageFormat.Jpeg, "jpg")
            End If
            .RenameItem("Controls", "Objects")
            ' CanvasSize comes from the template's Format, so every page gets the same size,
            ' Context.CanvasMargin and a grey background.
            .SetSize("CanvasSize", formularFormat)
            .SetPadding("CanvasMargin", Context.CanvasMargin)
            .SetColor("BackColor", Color.Gray)
        End With

        'Objects abändern
        If pageNode.ContainsElement("Objects") Then
            Dim objectsNode = pageNode.GetSingleElement("Objects")
            ' The children are renamed from Control to Object first, so the loop below finds them
            ' under the new name.
            objectsNode.RenameItem("Control", "Object")
            For Each objectNode As SerXMLFileFormat In objectsNode.Elements("Object").ToArray()
                'Type aufsuchen in dictionary und ändern
                Dim controlType As String

                'Control-Type translaten
                With objectNode
                    ' Reverse lookup by value: an old Type of "TextBox" matches the pair whose key
                    ' "SelTextBox" becomes the new Type. Types not in the dictionary keep their
                    ' name and get no further conversion.
                    Dim list = TypeDictionary.Where(Function(pair) pair.Value = .GetString("Type"))
                    If list.Count > 0 Then
                        controlType = list(0).Key
                        .SetString("Type", controlType)

                        'weitere Konvertierungen ausführen, wenn controlType bekannt
                        Dim t = Context.SelControlTypeMapping.GetTypeByNameOrNull(controlType)
                        ' Only types the mapping resolves are converted further; a Nothing result
                        ' leaves the object with just its Type renamed.
                        If t IsNot Nothing Then
                            ConvertControlXML_10_To_15(t, objectNode)
                        End If
                    End If
                End With

            Next
        End If
    End Sub

    ''' <summary>
    ''' Reverses ConvertPageXML_10_To_15: restores the old item names and drops the canvas items the
    ''' upward path added.
    ''' </summary>
    Private Shared Sub ConvertPageXML_15_To_10(pageNode As SerXMLFileFormat)
        'Die Pagenames translaten
        With pageNode
            .RenameItem("BackgroundImage", "Formularschablone")
            If .GetString("Formularschablone") = "Nothing" Then
                .RemoveItem("Formularschablone")
            End If

            .RenameItem("Objects", "Controls")

            .RemoveItem("CanvasSize")
            .RemoveItem("CanvasMargin")
            .RemoveItem("BackColor")
        End With

        'Objects abändern
        If pageNode.ContainsElement("Controls") Then
            Dim objectsNode = pageNode.GetSingleElement("Controls")
            objectsNode.RenameItem("Object", "Control")
            ' A fixed copy again, because each control node is rewritten inside the loop.
            For Each objectNode As SerXMLFileFormat In objectsNode.Elements("Control").ToArray()
                Dim controlType As String
                With objectNode
                    'Type are translating
                    controlType = .GetString("Type")
                    ' Key lookup, the mirror of the upward value search: "SelLabel" becomes
                    ' "Label", and unknown types keep their name.
                    If TypeDictionary.ContainsKey(controlType) Then
                        .SetString("Type", TypeDictionary(controlType))
                    End If

                    'weitere Konvertierungen ausführen, wenn controlType bekannt
                    Dim t = Context.SelControlTypeMapping.GetTypeByNameOrNull(controlType)
                    ' The mapping is queried with the 1.5 name read before the rename, so the
                    ' converter still receives the Sel type.
                    If t IsNot Nothing Then ConvertControlXML_15_To_10(t, objectNode)
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns a 1.0 integer box into the 1.5 layout. It first applies per-type pixel corrections to
    ''' Left/Top/Width/Height, then builds MinimumSize, MaximumSize, Size and a centred RotatePoint
    ''' from them, and only afterwards removes the integer items. Reordering would read removed or
    ''' uncorrected values. Example: Left 97 with Width 106 gives a RotatePoint X of 97 + 53 = 150.
    ''' </summary>
    Private Shared Sub ConvertControlXML_10_To_15(controlType As Type, controlNode As SerXMLFileFormat)
        ' Walks the base chain, so any subclass of SelectableControlBase passes.
        If Not (BaseTypeEqual(controlType, GetType(SelectableControlBase))) Then Throw New ArgumentException("Der ControlTyp muss eine vom Typ SelectableControlBase sein")
        With controlNode

            'move content of text box to actual position to inside the padding location/ keep location outer rect
            If controlType Is GetType(Controls.SelTextBox) Then
                ' A missing TextAlign counts as Left; the padding used depends on the alignment.
                Dim align = If(.ContainsElement("TextAlign"), CType(.GetInteger("TextAlign"), HorizontalAlignment), HorizontalAlignment.Left)
                Dim padding = Controls.SelTextBox.TextPadding(align)
                ' The stored box was the text area; growing it by the padding gives the outer
                ' rectangle. With a padding of 3 left, 2 top, 6 horizontal and 4 vertical, Left
                ' 100 and Width 100 become 97 and 106.
                .SetInteger("Left", .GetInteger("Left") - padding.Left)
                .SetInteger("Top", .GetInteger("Top") - padding.Top)
                .SetInteger("Width", .GetInteger("Width") + padding.Horizontal)
                .SetInteger("Height", .GetInteger("Height") + padding.Vertical)

                ' Centre and right alignment move a further 2 or 4 px left;
                ' ConvertControlXML_15_To_10 adds the same amounts back.
                If align = HorizontalAlignment.Center Then
                    .SetInteger("Left", .GetInteger("Left") - 2)
                ElseIf align = HorizontalAlignment.Right Then
                    .SetInteger("Left", .GetInteger("Left") - 4)
                End If
            ElseIf controlType Is GetType(Controls.SelLabel) Then
                'Label text move one px to the right and up
                .SetInteger("Left", .GetInteger("Left") + 1)
                .SetInteger("Top", .GetInteger("Top") - 1)
            ElseIf controlType Is GetType(Controls.SelDateTimePicker) Then
                'subtract .Left by one because border frame will not considered
                .SetInteger("Left", .GetInteger("Left") - 1)
            End If

            'Min/Max Size
            .SetSizeF("MinimumSize", New SizeF(.GetInteger("MinimumSizeWidth"), .GetInteger("MinimumSizeHeight")))
            .SetSizeF("MaximumSize", New SizeF(.GetInteger("MaximumSizeWidth"), .GetInteger("MaximumSizeHeight")))

            'Size
            .SetSizeF("Size", New SizeF(.GetInteger("Width"), .GetInteger("Height")))

            'RotatePoint (must be after move corections)
            .SetPointF("RotatePoint", New PointF(.GetInteger("Left") + .GetInteger("Width") / 2.0, .GetInteger("Top") + .GetInteger("Height") / 2.0))

            'Control => item in control node
            .RenameItem("Control", "Object")

            'FontNode-Rename
            Dim fontnode As SerXMLFileFormat = .GetSingleElement("Font")
            ' Only the item name changes here; size and unit value are left alone, whereas the
            ' downward path converts Point sizes to World.
            fontnode.RenameItem("Units", "Unit")

            'No rotation as default
            .SetBoolean("AllowRotation", False)

            .SetInteger("Angle", 0)
            .SetInteger("DrawLevel", 0)
            .SetColor("FillColor", Color.Black)

            ' An existing TabIndex is kept; only a missing one is set to 0.
            If Not .ContainsElement("TabIndex") Then
                .SetInteger("TabIndex", 0)
            End If

            'If available, remove the extra data areas
            .RemoveItem("MinimumSizeWidth")
            .RemoveItem("MinimumSizeHeight")
            .RemoveItem("MaximumSizeWidth")
            .RemoveItem("MaximumSizeHeight")
            .RemoveItem("Left")
            .RemoveItem("Top")
            .RemoveItem("Width")
            .RemoveItem("Height")

            'controlTypespecificOperations
            If controlType Is GetType(Controls.SelTextBox) Then
                ' The old misspelled MaxLenght item is renamed; the downward path restores the
                ' misspelling.
                .RenameItem("MaxLenght", "MaxLength")

                'TextBox-Encl size correction
                Dim s = .GetSizeF("MinimumSize")
                ' As a Static local, ControlPadding is read on the first TextBox conversion and
                ' reused on later calls. MinimumSize grows by it, the mirror of the subtraction in
                ' the downward path.
                Static controlPadding As Padding = Controls.SelTextBox.ControlPadding
                .SetSizeF("MinimumSize", New SizeF(s.Width + controlPadding.Horizontal, s.Height + controlPadding.Vertical))
            ElseIf controlType Is GetType(Controls.SelDateTimePicker) Then
                ' An existing Value wins. Otherwise Text is parsed by Date.Parse under
                ' current-culture rules and stored as ticks, and any parse failure stores 0 ticks.
                If Not .ContainsElement("Value") Then
                    'try to set as a Date
                    Try
                        Dim parsedDate As Date = Date.Parse(.GetString("Text"))
                        .SetLong("Value", parsedDate.Ticks)
                    Catch ex As Exception
                        .SetLong("Value", 0)
                    End Try
                End If
            ElseIf controlType Is GetType(Controls.SelCheckBox) Then
                'Rotatepoint (for rotation with pixel-resolution) correction ... for UnitWorld coordinates
                .SetPointF("RotatePoint", PointF.Add(.GetPointF("RotatePoint"), New Size(-1, -1)))
            End If
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the 1.0 integer box from the 1.5 Size and centre RotatePoint, converts the font to
    ''' World units and removes the 1.5-only items. It then undoes the per-type pixel corrections of
    ''' ConvertControlXML_10_To_15.
    ''' </summary>
    Private Shared Sub ConvertControlXML_15_To_10(controlType As Type, objectNode As SerXMLFileFormat)
        If Not (BaseTypeEqual(controlType, GetType(SelectableControlBase))) Then Throw New ArgumentException("Der ControlTyp muss eine vom Typ SelectableControlBase sein")
        With objectNode
            'Min, Max- und ActuallySize lesen
            Dim minSize = .GetSizeF("MinimumSize")
            Dim maxSize = .GetSizeF("MaximumSize")
            Dim size = .GetSizeF("Size")
            ' All four values are read up front because their items are removed further down.
            Dim rotPoint As PointF = .GetPointF("RotatePoint")

            'Min, Max und Size schreiben 
            .SetInteger("MinimumSizeWidth", CInt(minSize.Width))
            .SetInteger("MinimumSizeHeight", CInt(minSize.Height))
            .SetInteger("MaximumSizeWidth", CInt(maxSize.Width))
            .SetInteger("MaximumSizeHeight", CInt(maxSize.Height))

            'Left, Top, Width und Height-Berechnung => SchreiebPosition
            .SetInteger("Left", CInt(rotPoint.X - size.Width / 2))
            ' Left and Top are the centre minus half the size, and CInt rounds halves to even: a
            ' centre X of 150 with Width 105 gives 97.5, so Left becomes 98.
            .SetInteger("Top", CInt(rotPoint.Y - size.Height / 2))

            'Left, Top, Width und Height => schreiben
            .SetInteger("Width", CInt(size.Width))
            .SetInteger("Height", CInt(size.Height))

            'fonts konvertieren
            Dim fontnode As SerXMLFileFormat = .GetSingleElement("Font")
            ' World is kept, and Point becomes World scaled by 96/72, so 12 pt turns into 16. Any
            ' other unit throws InvalidCastException after the size items above have already been
            ' written.
            Select Case fontnode.GetInteger("Unit")
                Case CInt(GraphicsUnit.World)
                    'binary compatible with every screen
                Case CInt(GraphicsUnit.Point)
                    fontnode.SetInteger("Unit", GraphicsUnit.World)
                    fontnode.SetSingle("Size", CSng(fontnode.GetSingle("Size") * (96 / 72)))
                Case Else
                    Throw New InvalidCastException("Die Umwandlung der Font in World-Unit ist für die aktuelle Unit nicht implementiert.")
            End Select
            ' The rename comes after the Select because the Select reads and writes the item under
            ' the name Unit.
            fontnode.RenameItem("Unit", "Units")

            .RemoveItem("AllowRotation")
            .RemoveItem("Angle")
            .RemoveItem("DrawLevel")
            .RemoveItem("FillColor")
            .RemoveItem("MinimumSize")
            .RemoveItem("MaximumSize")
            .RemoveItem("RotatePoint")
            .RemoveItem("Size")

            'controlTypespecificOperations
            If controlType Is GetType(Controls.SelTextBox) Then
                'Textfeld ausdehnen und verschieben
                Dim align As HorizontalAlignment
                ' Mirrors the upward TextBox correction: the outer box shrinks back to the text
                ' area, and centre or right alignment moves right again by 2 or 4 px.
                align = If(.ContainsElement("TextAlign"), CType(.GetInteger("TextAlign"), HorizontalAlignment), HorizontalAlignment.Left)
                Dim padding As Padding = Controls.SelTextBox.TextPadding(align)
                .SetInteger("Left", .GetInteger("Left") + padding.Left)
                .SetInteger("Top", .GetInteger("Top") + padding.Top)
                .SetInteger("Width", .GetInteger("Width") - padding.Horizontal)
                .SetInteger("Height", .GetInteger("Height") - padding.Vertical)
                If align = HorizontalAlignment.Center Then
                    .SetInteger("Left", .GetInteger("Left") + 2)
                ElseIf align = HorizontalAlignment.Right Then
                    .SetInteger("Left", .GetInteger("Left") + 4)
                End If

                .RenameItem("MaxLength", "MaxLenght")

                'TextBox-Umrand-Breitenkorrektur
                Static controlPadding As Padding = Controls.SelTextBox.ControlPadding
                ' Works on the integers written from MinimumSize above, using the once-read Static
                ' ControlPadding.
                .SetInteger("MinimumSizeWidth", .GetInteger("MinimumSizeWidth") - controlPadding.Horizontal)
                .SetInteger("MinimumSizeHeight", .GetInteger("MinimumSizeHeight") - controlPadding.Vertical)
            ElseIf controlType Is GetType(Controls.SelDateTimePicker) Then
                'Einen Pixel nach rechts wegen rechtem randes bzw. zusätzlichen Flächen im unsichtbaren Randbereich
                .SetInteger("Left", .GetInteger("Left") + 1)
                'Text aus Wert lesen
                .SetString("Text", .GetDate("Value").ToString("d.M.yyyy HH:mm"))

                ' Text has just been rebuilt from Value in the d.M.yyyy HH:mm pattern; the maximum
                ' width and height are set to 0 whatever the 1.5 values were.
                .SetInteger("MaximumSizeWidth", 0)
                .SetInteger("MaximumSizeHeight", 0)
            ElseIf controlType Is GetType(Controls.SelLabel) Then
                'Label text move one px to the left and down
                .SetInteger("Left", .GetInteger("Left") - 1)
                .SetInteger("Top", .GetInteger("Top") + 1)
            ElseIf controlType Is GetType(Controls.SelCheckBox) Then
                'Korrektur des Quadrates um einen Pixel nach rechts unten
                .SetInteger("Left", .GetInteger("Left") + 1)
                ' The upward path instead moved the checkbox's RotatePoint by -1,-1.
                .SetInteger("Top", .GetInteger("Top") + 1)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Returns True when checkType equals baseType or has it anywhere up its BaseType chain. The
    ''' recursion stops at a type whose BaseType is Nothing, such as Object.
    ''' </summary>
    Private Shared Function BaseTypeEqual(checkType As Type, baseType As Type) As Boolean
        If checkType Is baseType Then
            Return True
        ElseIf checkType.BaseType IsNot Nothing Then
            Return BaseTypeEqual(checkType.BaseType, baseType)
        Else
            Return False
        End If
    End Function
#End Region
End Class
End Namespace
