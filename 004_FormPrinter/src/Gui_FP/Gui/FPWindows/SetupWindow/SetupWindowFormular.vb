' Runs a multi-page setup wizard for a form. One page takes the form's size, either picked from
' the system paper sizes or typed as width and height. Another fills the setup file's list of
' template images by scanning or by loading image files. A third turns those images to match the
' size and previews them. Each page reads and writes the shared SetupFile, cast to the interface
' it needs, so the size chosen first later decides the scan orientation and the rotation. On the
' size page, every change from the spin boxes, combo box or orientation buttons goes through the
' T1_SetupFileData_Format setter, which stores the value and refreshes all controls through
' T1_FormatChanged.
Imports FormPrinter.App.Common.Utils
Imports System.Drawing.Printing
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.DatabaseEngine
Imports FormPrinter.App.Common.Utils.ImageUtils
Imports FormPrinter.App.Core.Diag.ErrorReport
Imports FormPrinter.App.Common
Imports FormPrinter.Gui_FP.Gui.Controls
Imports AppWorkspace.AppWorkspace

Namespace Gui_FP.Gui.FPWindows.SetupWindow
Partial Public Class SetupWindowFormular
    Inherits SetupWindowBase
    ''' <summary>
    ''' Wraps a PaperSize so the combo box shows only its PaperName. RawKind is copied because the
    ''' name-and-size constructor of PaperSize yields a custom kind.
    ''' </summary>
    Private Class ExtendedPaperSize
        Inherits PaperSize
        Public Sub New(ByVal PaperSize As PaperSize)
            MyBase.New(PaperSize.PaperName, PaperSize.Width, PaperSize.Height)
            MyBase.RawKind = PaperSize.RawKind
        End Sub
        Public Overrides Function ToString() As String
            Return Me.PaperName
        End Function
    End Class

#Region " Konstruktor "
    ''' <summary>
    ''' Hides the tab headers so pages change through the wizard's own navigation. The setup file is
    ''' bound after InitializeComponent, before any page is shown.
    ''' </summary>
    Public Sub New(ByVal setupFile As SetupWindowFile)
        InitializeComponent()
        TabControl1.HideTabs = True

        SetSetupFile(setupFile)
    End Sub

    ''' <summary>
    ''' Set by T1_FormatChanged when the current size matches a listed paper size only after
    ''' rounding to one decimal in cm. The format setter then applies it in a second pass and clears
    ''' it.
    ''' </summary>
    Private CorrectedSize As USize? = Nothing

#End Region

#Region " Form-Gestaltung "

    ''' <summary>
    ''' If the cast fails, the selected index and the tab count are added to the exception's Data
    ''' before it is rethrown. If gathering them fails too, that failure is recorded in Data
    ''' instead, so the original error is not masked.
    ''' </summary>
    Protected Overrides Property SelectedTab() As TabPageExtended
        Get
            Try
                Return CType(TabControl1.SelectedTab, TabPageExtended)
            Catch ex As Exception
                Try
                    ex.Data("SelectedTabIndex") = TabControl1.SelectedIndex
                    ex.Data("SelectedTabCount") = TabControl1.TabCount
                Catch ex2 As Exception
                    ex.Data("Diagnosefehler") = "Fehler beim Protokollieren von SelectedTabIndex oder SelectedTabCount: " & ex2.Message
                End Try

                ' A bare Throw keeps the original exception and its stack trace.
                Throw
            End Try
        End Get
        Set(ByVal Value As TabPageExtended)
            Me.TabControl1.SelectedTab = Value
        End Set
    End Property

#End Region

#Region " T1 - Format "

    ''' <summary>
    ''' Placeholder text, also kept as a marker item at index 0 of the combo box while no size is
    ''' set.
    ''' </summary>
    Private Const T1_ComboBoxString_Empty As String = "(Bitte Format wählen)"
    ''' <summary>
    ''' Label inserted at index 0 and shown as text when the size matches no listed paper size.
    ''' </summary>
    Private Const T1_ComboBoxString_CustomFormat As String = "Benutzerdefiniertes Format"

    ''' <summary>
    ''' The paper sizes and the AddHandler subscriptions are added only on the first display, so
    ''' later visits do not add duplicate list items.
    ''' </summary>
    Private Sub TabPage1_Shown(ByVal sender As Object, ByVal e As TabPageExtended.ExtendetEventArgs) _
    Handles TP_Format.Shown
        ' Alle Standart-Formate auftragen
        If e.IsFirstDisplaying Then
            For Each PaperSize As PaperSize In Context.PaperSizeService.AllSystemPaperSizes
                Me.T1_CB_Format.Items.Add(New ExtendedPaperSize(PaperSize))
            Next

            AddHandler T1_NUP_Width.ValueChanged, AddressOf T1_HandleNUPValueChanged
            AddHandler T1_NUP_Height.ValueChanged, AddressOf T1_HandleNUPValueChanged

            AddHandler T1_CB_Format.SelectedIndexChanged, AddressOf T1_HandleDropDownFormatChanged
            AddHandler T1_RB_Hochformat.CheckedChanged, AddressOf T1_HandleAlignChanged
        End If

        ' Assigning through the property rather than the field runs T1_FormatChanged, so every
        ' control shows the stored size on each visit. It also writes the same value back to the
        ' setup file.
        Me.T1_SetupFileData_Format = CType(Me.SetupFile, ISetupWindow_ContainsFormat).Format

    End Sub

    Private Sub T1_NextButtonClicked(ByVal sender As Object, ByVal e As TabPageExtended.NextEventArgs) _
    Handles TP_Format.NextButtonClicked
        Me.Focus()

        ' Setting e.Handled keeps the wizard on this page while no size is set.
        If Not Me.T1_SetupFileData_Format.HasValue Then
            MsgBox("Bitte wählen Sie die Größe des Formulars.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Property T1_SetupFileData_Format() As USize?
        Get
            Return Me._T1_SetupFileData_Format
        End Get
        Set(ByVal Value As USize?)
            Dim IsHasValue As Boolean = Value.HasValue

            ' Usually runs once. A second pass happens only when T1_FormatChanged left a
            ' CorrectedSize. Example: typed values that round to an A4 entry but differ from it in
            ' stored units make the loop store the exact A4 size next.
            Do
                ' Guard against re-entry. T1_FormatChanged sets spin box values, the combo
                ' selection and the radio buttons, and their handlers call this setter again.
                ' While the flag is set, those nested calls return without storing anything.
                Static IsInSet As Boolean = False
                If IsInSet Then Exit Property

                IsInSet = True
                ' The setup file is written only when one is bound; the field below is always
                ' written.
                If Me.SetupFile IsNot Nothing Then CType(Me.SetupFile, ISetupWindow_ContainsFormat).Format = Value
                Me._T1_SetupFileData_Format = Value

                T1_FormatChanged()
                ' The flag is cleared before checking CorrectedSize, so the corrective pass can
                ' enter the guarded section again.
                IsInSet = False
                If Me.CorrectedSize.HasValue Then
                    Value = Me.CorrectedSize
                    Me.CorrectedSize = Nothing
                Else
                    Exit Property
                End If
            Loop
        End Set
    End Property
    Private _T1_SetupFileData_Format As USize? = Nothing

    ''' <summary>
    ''' A size counts as T1_IsQuerformat only when width exceeds height, so a square size does not.
    ''' With no size stored, the answer falls back to the T1_RB_Querformat button.
    ''' </summary>
    Private ReadOnly Property T1_IsQuerformat() As Boolean
        Get
            If Me.T1_SetupFileData_Format.HasValue Then
                Return Me.T1_SetupFileData_Format.Value.Width > Me.T1_SetupFileData_Format.Value.Height
            Else
                Return Me.T1_RB_Querformat.Checked
            End If
        End Get
    End Property


    ''' <summary>
    ''' The box that raised the event always supplies its value. The other box supplies one only if
    ''' it holds text. Example: width changed while the height box is blank gives no height, so the
    ''' size is cleared to Nothing.
    ''' </summary>
    Private Sub T1_HandleNUPValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles T1_NUP_Height.ValueChanged, T1_NUP_Width.ValueChanged

        ' Nothing is built until a setup file is bound.
        If Me.SetupFile Is Nothing Then Exit Sub
        Dim Value1, Value2 As Integer?

        Value1 = Nothing
        Value2 = Nothing

        If Me.T1_NUP_Width.Text <> "" OrElse sender Is Me.T1_NUP_Width Then
            Value1 = CInt(Context.ConvertToZoll100(CSng(Me.T1_NUP_Width.Value), True))
        End If

        If Me.T1_NUP_Height.Text <> "" OrElse sender Is Me.T1_NUP_Height Then
            Value2 = CInt(Context.ConvertToZoll100(CSng(Me.T1_NUP_Height.Value), True))
        End If

        ' A size is stored only when both values exist; otherwise the stored size is cleared.
        If Value1.HasValue And Value2.HasValue Then
            Me.T1_SetupFileData_Format = New USize(CInt(Value1), CInt(Value2))
        Else
            Me.T1_SetupFileData_Format = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Swaps width and height only when the stored orientation disagrees with T1_RB_Hochformat.
    ''' When T1_FormatChanged sets the buttons to match the size, the event therefore causes no
    ''' second swap.
    ''' </summary>
    Private Sub T1_HandleAlignChanged() Handles T1_RB_Hochformat.CheckedChanged
        If Me.T1_SetupFileData_Format IsNot Nothing AndAlso Me.T1_IsQuerformat <> Not Me.T1_RB_Hochformat.Checked Then
            Me.T1_SetupFileData_Format = New USize(Me.T1_SetupFileData_Format.Value.Height, Me.T1_SetupFileData_Format.Value.Width)
        End If
    End Sub

    ''' <summary>
    ''' Opening the list removes the placeholder through T1_RemoveCBFormatEmtpyString. If the list
    ''' closes with no text, the placeholder is put back.
    ''' </summary>
    Private Sub T1_CB_Format_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles T1_CB_Format.DropDownClosed
        If Me.T1_CB_Format.Text = "" Then
            Me.T1_SetCBFormatEmtpyString()
        End If
    End Sub

    ''' <summary>
    ''' Only PaperSize items carry a size. Selecting a string item, such as the placeholder or the
    ''' custom label, changes nothing.
    ''' </summary>
    Private Sub T1_HandleDropDownFormatChanged() Handles T1_CB_Format.SelectedIndexChanged
        If TypeOf Me.T1_CB_Format.SelectedItem Is PaperSize Then
            Dim PaperSize As New USize(CType(Me.T1_CB_Format.SelectedItem, PaperSize).Width, CType(Me.T1_CB_Format.SelectedItem, PaperSize).Height)
            ' The size is passed through VerticalLandscape before it is stored.
            Me.T1_SetupFileData_Format = PaperSize.VerticalLandscape
        End If
    End Sub

    ''' <summary>
    ''' Brings every format-page control in line with T1_SetupFileData_Format. It also detects a
    ''' near match to a listed paper size and records it in CorrectedSize for the setter.
    ''' </summary>
    Private Sub T1_FormatChanged()

        ' Numerische Eingabewerte an Setup anpassen
        Try
            ' With no size, reading .Value of the empty nullable throws and the catch blanks the
            ' box. An out-of-range value for the spin box also ends up blank.
            Me.T1_NUP_Width.Value = CDec(Context.ConvertToCm(Me.T1_SetupFileData_Format.Value.Width, True))
        Catch ex As Exception
            Me.T1_NUP_Width.Text = ""
        End Try

        Try
            Me.T1_NUP_Height.Value = CDec(Context.ConvertToCm(Me.T1_SetupFileData_Format.Value.Height, True))
        Catch ex As Exception
            Me.T1_NUP_Height.Text = ""
        End Try


        ' With a size set, the loop looks for the first listed paper size equal to it in cm,
        ' turned to the current orientation.
        If Me.T1_SetupFileData_Format.HasValue Then
            ' "Format auswählen" entfernen, falls vorhanden
            T1_RemoveCBFormatEmtpyString()

            ' Combobox anpassen
            Dim SelectedItem As PaperSize = Nothing
            ' This size is not rounded, while each list item is rounded to one decimal. A match
            ' therefore needs this size's cm values to equal the rounded item values exactly.
            Dim SetupFileData_Format As SizeF = New SizeF(Context.ConvertToCm(Me.T1_SetupFileData_Format.Value.Width, True), Context.ConvertToCm(Me.T1_SetupFileData_Format.Value.Height, True))
            Dim ComboBoxString_CustomFormat As SizeF

            For Each ObjItem As Object In T1_CB_Format.Items
                If TypeOf ObjItem Is PaperSize Then
                    ' Width and Height are read late-bound through the Object item.
                    Dim Item As USize = New USize(CInt(ObjItem.Width), CInt(ObjItem.Height))
                    ' The item is turned to the current orientation, so a size whose width exceeds
                    ' its height can match a paper size listed the other way round.
                    If T1_IsQuerformat Then Item = New USize(Item.Height, Item.Width)

                    ComboBoxString_CustomFormat = New SizeF(CSng(Math.Round(Context.ConvertToCm(Item.Width, True), 1)), CSng(Math.Round(Context.ConvertToCm(Item.Height, True), 1)))

                    ' Wenn Formate übereinstimmen:
                    If ComboBoxString_CustomFormat.Width = SetupFileData_Format.Width AndAlso ComboBoxString_CustomFormat.Height = SetupFileData_Format.Height Then
                        SelectedItem = CType(ObjItem, PaperSize)

                        ' Equal in cm but different in stored units: the exact item size is kept
                        ' for the setter's second pass.
                        If (Me.T1_SetupFileData_Format <> Item) Then
                            Me.CorrectedSize = Item
                        End If

                        Exit For
                    End If
                End If
            Next

            ' Falls nichts Gefunden wurde, ist das benutzerdefiniert
            If SelectedItem IsNot Nothing Then
                ' Format vorhanden
                Me.T1_CB_Format.Items.Remove(T1_ComboBoxString_CustomFormat)
                ' This raises SelectedIndexChanged. The resulting setter call returns at once
                ' because IsInSet is still True.
                Me.T1_CB_Format.SelectedItem = SelectedItem

            Else
                ' Benutzerdefiniert: Ins obere SelectBox "Benutzerdefiniert" schreiben.
                If Not Me.T1_CB_Format.Items.Contains(T1_ComboBoxString_CustomFormat) Then
                    Me.T1_CB_Format.Items.Insert(0, T1_ComboBoxString_CustomFormat)
                End If
                ' A size that matches no list item shows the custom label, which is inserted only
                ' once.
                Me.T1_CB_Format.Text = T1_ComboBoxString_CustomFormat
            End If
        Else
            ' With no size, the placeholder is shown at index 0.
            T1_SetCBFormatEmtpyString()
        End If

        ' The radio buttons follow the stored orientation; with no size both are cleared.
        If Me.T1_SetupFileData_Format.HasValue Then
            If Me.T1_IsQuerformat Then
                Me.T1_RB_Querformat.Checked = True
            Else
                Me.T1_RB_Hochformat.Checked = True
            End If
        Else
            Me.T1_RB_Querformat.Checked = False
            Me.T1_RB_Hochformat.Checked = False
        End If

        ' The preview is redrawn last, once the stored size is final for this pass.
        T1_UpdateVorschau()

    End Sub

    ''' <summary>
    ''' Draws a dark grey rectangle with the size's proportions, fitted into the picture box, with a
    ''' shadow frame. The bitmap is sized to the render rectangle so it can hold the shadow.
    ''' </summary>
    Private Sub T1_UpdateVorschau()
        Dim SetupFileData_Format As USize? = Me.T1_SetupFileData_Format
        Dim OldVorschau As Image = Me.T1_PB_FormatVorschau.Image
        ' A missing or empty size leaves the picture box without an image.
        If Me.T1_SetupFileData_Format.HasValue AndAlso Not SetupFileData_Format.Value.IsEmpty Then
            Dim VoschauRect As Rectangle = Context.ShadowFrameRenderer.GetZoomInnerPictureRect(Me.T1_PB_FormatVorschau.Size, SetupFileData_Format.Value)

            Dim ImageSize As Size = Size.Truncate(Context.ShadowFrameRenderer.GetRenderRect(VoschauRect).Size)
            Dim Vorschau As Bitmap = New Bitmap(ImageSize.Width, ImageSize.Height)
            Using g As Graphics = Graphics.FromImage(Vorschau)
                Context.ShadowFrameRenderer.RenderShadowFrame(g, VoschauRect)
                g.FillRectangle(Brushes.DarkGray, VoschauRect)
            End Using

            Me.T1_PB_FormatVorschau.Image = Vorschau
        Else
            Me.T1_PB_FormatVorschau.Image = Nothing
        End If
        ' The old image is disposed only after the new one is assigned, so the picture box never
        ' shows a disposed image.
        If OldVorschau IsNot Nothing Then OldVorschau.Dispose()
    End Sub

    ''' <summary>
    ''' Inserts the placeholder at index 0 unless it is already there. The type check comes first so
    ''' the text comparison only runs on a String item. On an empty list nothing is inserted, but
    ''' the text is still set.
    ''' </summary>
    Private Sub T1_SetCBFormatEmtpyString()
        ' (Format ausähelen) an den Anfang setzen
        If Me.T1_CB_Format.Items.Count > 0 AndAlso (Not TypeOf Me.T1_CB_Format.Items(0) Is String OrElse Not Me.T1_CB_Format.Items(0) = T1_ComboBoxString_Empty) Then
            Me.T1_CB_Format.Items.Insert(0, T1_ComboBoxString_Empty)
        End If

        Me.T1_CB_Format.Text = T1_ComboBoxString_Empty
    End Sub

    ''' <summary>
    ''' Also handles DropDown, so the placeholder is not offered as a choice in the open list.
    ''' </summary>
    Private Sub T1_RemoveCBFormatEmtpyString() Handles T1_CB_Format.DropDown
        If Me.T1_CB_Format.Items.Count > 0 AndAlso TypeOf Me.T1_CB_Format.Items(0) Is String Then
            If Me.T1_CB_Format.Items(0) = T1_ComboBoxString_Empty Then
                ' Eintrag entfernen
                Me.T1_CB_Format.Items.RemoveAt(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking empty areas of the format page gives focus to the form, taking it away from a spin
    ''' box.
    ''' </summary>
    Private Sub T1_ControlMouseDown() Handles TableLayoutPanel1.MouseDown, Panel10.MouseDown, TableLayoutPanel7.MouseDown, MyBase.MouseDown
        If Me.TabControl1.SelectedTab Is Me.TP_Format Then
            Me.Focus()
        End If
    End Sub

#End Region '/ T1

#Region " T3 - Formularschablone "

    ''' <summary>
    ''' All template reads and writes on the template and rotation pages go through this list from
    ''' the setup file.
    ''' </summary>
    Private ReadOnly Property T3_SetupFileData_Formularschablonen() As Collections.Generic.IList(Of TurboImageRenderer)
        Get
            Return CType(Me.SetupFile, ISetupWindow_ContainsFormularschablone).FormularSchablonen
        End Get
    End Property

    ''' <summary>
    ''' For a new form, the nullable Format is cast to USize. This relies on a size already being
    ''' set, which T1_NextButtonClicked requires before leaving the format page.
    ''' </summary>
    Private ReadOnly Property T3_SetupFileData_Format() As USize
        Get
            If TypeOf Me.SetupFile Is SetupWindowFile_NewFormular Then
                Return CType(CType(CType(Me.SetupFile, SetupWindowFile_NewFormular), SetupWindowFile_Format).Format, USize)
            Else
                Return CType(Me.SetupFile, ISetupWindow_ContainsFormularschablone).Format
            End If
        End Get
    End Property

    ''' <summary>
    ''' Several pages are allowed only when the license grants MultiPages and the setup file is a
    ''' new form.
    ''' </summary>
    Private ReadOnly Property T3_MultiPages() As Boolean
        Get
            Return Context.LicenseManager.HasPermission(FormPrinter.App.Core.License.Features.MultiPages) AndAlso TypeOf Me.SetupFile Is SetupWindowFile_NewFormular
        End Get
    End Property

    Private Sub TabPage3_Shown(ByVal sender As Object, ByVal e As TabPageExtended.ExtendetEventArgs) _
    Handles TP_Formularschablone.Shown

        T3_SwitchLayout(ShowStatus:=False)
        Me.T3_CL_einscannen.Focus()

        ' Without several pages, the open option is reworded for a single image.
        If Not Me.T3_MultiPages Then
            Me.T3_CL_öffnen.Title = "Vorhandenes Bild öffnen"
            Me.T3_CL_öffnen.Description = "Wählen Sie ein Bild aus, welches als Formularschablone verwendet werden soll."
        End If

    End Sub

    ''' <summary>
    ''' ShowStatus swaps the action options for the status label and progress bar.
    ''' </summary>
    Private Sub T3_SwitchLayout(ByVal ShowStatus As Boolean)

        Me.T3_CL_einscannen.Visible = Not ShowStatus
        Me.T3_CL_öffnen.Visible = Not ShowStatus
        ' The rotate option is offered only when the first template is present and the form is not
        ' new.
        Me.T3_CL_Hintergrund_Drehen.Visible = Not ShowStatus AndAlso Me.T3_SetupFileData_Formularschablonen.Count > 0 AndAlso Me.T3_SetupFileData_Formularschablonen(0) IsNot Nothing AndAlso Not TypeOf Me.SetupFile Is SetupWindowFile_NewFormular
        ' The PDF import link appears exactly when the rotate option does not, outside status
        ' mode.
        Me.T3_CL_Pdf_Import.Visible = Not ShowStatus AndAlso Not Me.T3_CL_Hintergrund_Drehen.Visible


        Me.T3_L_Status.Visible = ShowStatus
        Me.T3_PB_Status.Visible = ShowStatus
    End Sub

    Private Sub T3_SwitchLayoutBeginScan()

        Me.T3_L_Status.Text = "Bild wird erfasst..."
        Me.T3_PB_Status.Style = ProgressBarStyle.Marquee

        T3_SwitchLayout(ShowStatus:=True)

    End Sub

    Private Sub T3_SwitchLayoutFinishScan()

        T3_SwitchLayout(ShowStatus:=False)

    End Sub

    Private Sub T3_CL_einscannen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles T3_CL_einscannen.Click

        Me.T3_SwitchLayoutBeginScan()

        ' Neue Scan-Operation starten
        Dim ResultPath As String = Dialogs.Dialogs.ShowDialog_Scan(Me.T3_SetupFileData_Format.IsHorizontal, Me)

        Me.T3_SwitchLayoutFinishScan()

        ' Das zurückerhaltene Bild verwenden
        If Not ResultPath Is Nothing Then
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim ImageLoad As Image = ImageUtils.LoadImage(ResultPath)
                Dim CalibrationCorrection As Calibration.CalibrationCorrection = Context.Config.Calibration("DefaultScanner", Context.Config.GetScannerDeviceAsCalibrationDevice)

                ' The scan is corrected with the scanner calibration for the current format, and
                ' the result replaces all templates as a single image.
                Dim ImageFinal As Image = Calibration.Calibration.CuttedAndCorrectedScannedImage(New AutoDisposableImage(ImageLoad, True), Me.T3_SetupFileData_Format, Calibration.ScannerDevice.LoadConfigDevice, CalibrationCorrection)

                Me.T3_SetupFileData_Formularschablonen.Clear()
                Me.T3_SetupFileData_Formularschablonen.Add(ImageUtils.AsTurboImageRenderer(ImageFinal))
                Me.Enabled = True
                Me.Cursor = Cursors.Default

                ' Nächsten Screen anzeigen
                TryMoveNext()

            Catch ex As Exception
                Me.Enabled = True
                Me.Cursor = Cursors.Default

                ' Out of memory gets its own hint about lowering the scan resolution.
                If TypeOf ex Is OutOfMemoryException Then
                    MsgBox("Nicht genügend Arbeitsspeicher zur Verarbeitung des Bildes." _
                    & vbCrLf & "Scannen Sie das Bild mit geringerer Auflösung oder starten Sie den PC neu.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                Else
                    MsgBox("Das gescannte Bild konnte nicht verarbeitet werden.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                End If
            End Try
        End If

        Me.Enabled = True

    End Sub


    Private Sub T3_CL_öffnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles T3_CL_öffnen.Click


        Dim FileNames As String()

        ' A message box is shown before the file dialog opens.
        My.Forms.MsgCheckBox.ShowDialog(Settings.FlagProperties.MsgBildÖffnenBereich)

        Using OpenFileDialog As New OpenFileDialog
            OpenFileDialog.Filter = "Alle Bildformate (*.Jpg,*.Bmp,*.Png,*.Tif, *.Gif|" & _
                "*.Jpg;*.Jpeg;*.Bmp;*.Png;*.Tif;*.Tiff;*.Gif|Alle Dateien (*.*)|*.*"
            ' Several files may be picked only when T3_MultiPages is true.
            OpenFileDialog.Multiselect = Me.T3_MultiPages

            If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                FileNames = OpenFileDialog.FileNames

                If Not Me.T3_MultiPages AndAlso FileNames.Length > 1 Then FileNames = New String() {FileNames(0)} ' Beim Speichern lässt sich zwar die Filter auf 1 stellen, beim Laden ist aber leider kein Singleselect vorhanden.
            Else
                Exit Sub
            End If
        End Using


        Try

            Dim ImportFinishedRaiseError As Exception = Nothing

            ' The list is emptied before the worker fills it. The count check after the import
            ' catches a run that added nothing.
            Me.T3_SetupFileData_Formularschablonen.Clear()

            Dim ImportThread As New Threading.Thread(Sub()
                                                         Try
                                                             ' Starts at -1 so the first increment gives index 0.
                                                             ' The percentage counts the files already done, e.g.
                                                             ' with 4 files the third gives 2/4*100 = 50.
                                                             Dim ImageCount As Integer = -1
                                                             For Each ImageFileName As String In FileNames
                                                                 Dim EstimatePercentStaked As Integer

                                                                 ' Initialisieren
                                                                 ImageCount += 1
                                                                 EstimatePercentStaked = CInt(ImageCount / FileNames.Count * 100)
                                                                 ' Invoke runs the progress update on the UI thread.
                                                                 ' The bar switches from marquee to blocks once a
                                                                 ' percentage above zero exists.
                                                                 Me.T3_PB_Status.Invoke(Sub()
                                                                                            Me.T3_PB_Status.Value = EstimatePercentStaked
                                                                                            If EstimatePercentStaked > 0 AndAlso Me.T3_PB_Status.Style = ProgressBarStyle.Marquee Then Me.T3_PB_Status.Style = ProgressBarStyle.Blocks
                                                                                            Me.T3_PB_Status.Refresh()
                                                                                        End Sub)

                                                                 Dim Image As Image = ImageUtils.LoadImage(ImageFileName)
                                                                 ' The page count is read from the first frame
                                                                 ' dimension, e.g. the pages of a TIFF.
                                                                 Dim FrameDimension As New Drawing.Imaging.FrameDimension(Image.FrameDimensionsList(0))
                                                                 Dim FrameCount As Integer = Image.GetFrameCount(FrameDimension)

                                                                 If FrameCount > 1 AndAlso Me.T3_MultiPages Then
                                                                     For FrameNumber As Integer = 0 To FrameCount - 1
                                                                         ' Adds the share of the current file's pages.
                                                                         ' Example: 4 files, file index 2, page 1 of 2 gives
                                                                         ' 50 + 1/4*(1/2)*100 = 62.5. CInt rounds that to the
                                                                         ' even value, 62.
                                                                         EstimatePercentStaked = CInt(ImageCount / FileNames.Count * 100 + 1 / FileNames.Count * (FrameNumber / FrameCount) * 100)
                                                                         Me.T3_PB_Status.Invoke(Sub()
                                                                                                    Me.T3_PB_Status.Value = EstimatePercentStaked
                                                                                                    If EstimatePercentStaked > 0 AndAlso Me.T3_PB_Status.Style = ProgressBarStyle.Marquee Then Me.T3_PB_Status.Style = ProgressBarStyle.Blocks
                                                                                                    Me.T3_PB_Status.Refresh()
                                                                                                End Sub)
                                                                         ' Each page is made active and cloned into its own
                                                                         ' renderer. The source image is disposed after the
                                                                         ' last page.
                                                                         Image.SelectActiveFrame(FrameDimension, FrameNumber)

                                                                         Dim FrameImage As Image = CType(Image.Clone, Image)
                                                                         Me.T3_SetupFileData_Formularschablonen.Add(New TurboImageRenderer(FrameImage))
                                                                     Next
                                                                     Image.Dispose()

                                                                 Else
                                                                     ' Without multi-page rights, only the first frame is
                                                                     ' kept and the user is told so.
                                                                     If FrameCount > 1 Then MsgBox("Das Tiff-Image enthält mehrere Seiten. In der Free-Ediion wird nur die erste geladen.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                                                                     Me.T3_SetupFileData_Formularschablonen.Add(New TurboImageRenderer(Image))
                                                                 End If
                                                             Next
                                                         Catch ex As Exception
                                                             ' The error is captured and rethrown on the UI
                                                             ' thread after the worker ends, so the typed Catch
                                                             ' blocks below handle it.
                                                             ImportFinishedRaiseError = ex
                                                         End Try
                                                     End Sub)

            T3_SwitchLayout(ShowStatus:=True)
            Me.T3_PB_Status.Value = 0
            Me.T3_PB_Status.Style = ProgressBarStyle.Marquee

            Me.Cursor = Cursors.WaitCursor
            ThreadLauncher.StartThreadWithFailMsg(ImportThread)

            ' Polls every 20 ms and pumps messages instead of waiting with Join. The worker's
            ' Invoke calls need the UI thread free to run, and the form keeps painting meanwhile.
            Do Until ImportThread.IsAlive = False
                Threading.Thread.Sleep(20)
                System.Windows.Forms.Application.DoEvents()
            Loop

            If ImportFinishedRaiseError IsNot Nothing Then Throw ImportFinishedRaiseError
            Me.Cursor = Cursors.Default

        Catch OutOfMemEx As OutOfMemoryException
            Me.Cursor = Cursors.Default
            MsgBox("Das Bild kann nicht verarbeitet werden, da es zu groß ist. Bitte reduzieren Sie die Größe oder Auflösung des Bildes und laden Sie es anschließend erneut in den FormPrinter.",
                        MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            T3_SwitchLayout(ShowStatus:=False)
            Exit Sub

        Catch FileNotFoundEx As System.IO.FileNotFoundException
            Me.Cursor = Cursors.Default
            MsgBox("Auf das Bild konnte nicht zugegriffen werden.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            T3_SwitchLayout(ShowStatus:=False)
            Exit Sub

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Beim Laden des Bildes ist ein Fehler aufgetreten. Möglicherweise kann das Bild nicht gelesen werden oder es ist zu groß.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            T3_SwitchLayout(ShowStatus:=False)
            Exit Sub
        End Try


        ' Sollte Formularschablone Null-Obejkt sein
        If Me.T3_SetupFileData_Formularschablonen.Count = 0 Then
            MsgBox("Beim Öffnen der Formularschablone(n) ist ein Fehler aufgetreten. Versuchen Sie noch einmal die Bilder zu öffnen.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift & " - Sorry...")
            T3_SwitchLayout(ShowStatus:=False)
            Exit Sub
        End If

        ' Nächsten Screen anzeigen
        TryMoveNext()
    End Sub


    ''' <summary>
    ''' Only advances; the next page then turns the existing templates to match the format.
    ''' </summary>
    Private Sub T3_CL_Hintergrund_Drehen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles T3_CL_Hintergrund_Drehen.Click
        ' Nächsten Screen anzeigen
        TryMoveNext()
    End Sub

    Private Sub T3_CL_Pdf_Import_Click(ByVal sender As Object, ByVal e As EventArgs) Handles T3_CL_Pdf_Import.Click
        Dialogs.Dialogs.OpenUrl(Weblinks.UrlPdfImportieren)
    End Sub

#End Region '/ T3

#Region " T4 - Bilddrehen "

    ''' <summary>
    ''' Passes straight through to SaveCompressed on the setup file.
    ''' </summary>
    Private Property T4_SetupFileData_SaveCompress() As Boolean
        Get
            Return CType(Me.SetupFile, ISetupWindow_ContainsFormularschablone).SaveCompressed
        End Get
        Set(ByVal Value As Boolean)
            CType(Me.SetupFile, ISetupWindow_ContainsFormularschablone).SaveCompressed = Value
        End Set
    End Property

    ''' <summary>
    ''' Each template whose orientation differs from the format's is turned 90 degrees. Only the
    ''' first is previewed, so a hint names the total count.
    ''' </summary>
    Private Sub TabPage4_Shown(ByVal sender As Object, ByVal e As TabPageExtended.ExtendetEventArgs) _
    Handles TP_BildDrehen.Shown
        Dim ImageAnzahl As Integer = Me.T3_SetupFileData_Formularschablonen.Count
        If ImageAnzahl > 1 Then
            Me.T4_L_Hinweis.Visible = True
            Me.T4_L_Hinweis.Text = "Hinweis: es wird nur das erste der " & CStr(Me.T3_SetupFileData_Formularschablonen.Count) & " ausgewählten Bilder angezeigt."
            Me.T4_CB_Compress.Text = "Bilder komprimiert speichern"
        Else
            Me.T4_L_Hinweis.Visible = False
            Me.T4_CB_Compress.Text = "Bild komprimiert speichern"
        End If

        For Each ImageRenderer As TurboImageRenderer In Me.T3_SetupFileData_Formularschablonen

            Dim Orientation As Size = ImageRenderer.Image.Size
            If Me.T3_SetupFileData_Format.IsHorizontal <> Orientation.IsHorizontal Then
                T4_RotateImage(ImageRenderer, RotateFlipType.Rotate90FlipNone)
            End If
        Next

        Me.T4_CB_Compress.Visible = CType(Me.SetupFile, ISetupWindow_ContainsFormularschablone).CanModifySaveCompressed
        Me.T4_CB_Compress.Checked = Me.T4_SetupFileData_SaveCompress

        ' Update paints the page before the slower preview render starts.
        Me.Update()

        UpdateVorschauT4()
    End Sub

    ''' <summary>
    ''' Turns every template 180 degrees, then redraws the preview. A failure is shown with its
    ''' message and the cursor is reset.
    ''' </summary>
    Private Sub T4_B_FormularDrehen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T4_B_FormularDrehen.Click

        Dim ImageRenderer As TurboImageRenderer

        Try
            Me.Cursor = Cursors.WaitCursor
            For Each ImageRenderer In Me.T3_SetupFileData_Formularschablonen
                Call T4_RotateImage(ImageRenderer, RotateFlipType.Rotate180FlipNone)
            Next

            Call UpdateVorschauT4()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Beim Drehen des Bildes ist der folgende Fehler aufgetreten:" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
        End Try
    End Sub

    Private Sub T4_CB_Compress_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T4_CB_Compress.CheckedChanged
        ' The choice is written back only while the form is visible.
        If Me.Visible Then Me.T4_SetupFileData_SaveCompress = Me.T4_CB_Compress.Checked
    End Sub

    ''' <summary>
    ''' Shows a waiting message and forces a repaint before the slow render. Each replaced image is
    ''' disposed only after its successor is assigned.
    ''' </summary>
    Private Sub UpdateVorschauT4()
        Try
            Dim OldImage As Image = T4_PB_Vorschau.Image
            T4_PB_Vorschau.Image = Me.T4_GetMessageImage("Vorschau wird erstellt...")
            If OldImage IsNot Nothing Then OldImage.Dispose()
            Me.T4_PB_Vorschau.Update()

            OldImage = Me.T4_PB_Vorschau.Image
            ' The preview renders only the first template.
            Me.T4_PB_Vorschau.Image = Context.ShadowFrameRenderer.RenderImageWithShadow(Me.T4_PB_Vorschau.Size, Me.T3_SetupFileData_Formularschablonen(0).Image)
            ' OldImage here is the message image assigned above, so it is never Nothing.
            OldImage.Dispose()
        Catch ex As Exception
            Dim PreviousImage As Image = Me.T4_PB_Vorschau.Image
            Me.T4_PB_Vorschau.Image = Me.T4_GetMessageImage("Fehler beim Erstellen der Vorschau")
            If PreviousImage IsNot Nothing Then PreviousImage.Dispose()

            ' Records whether the first template or its image is missing, so the report can
            ' describe it without throwing again.
            Dim Formularschablone_Nothing As Boolean = Me.T3_SetupFileData_Formularschablonen.Count = 0 OrElse Me.T3_SetupFileData_Formularschablonen(0) Is Nothing OrElse Me.T3_SetupFileData_Formularschablonen(0).Image Is Nothing
            ReportError(ErrorIDs.UpdateVorschauT4, ex, Environment.StackTrace, New String() {"Format = " & _T1_SetupFileData_Format.ToString, "PB_Vorschau.Size = " & Me.T4_PB_Vorschau.Size.ToString, "Formularschablonen.Count = " & CStr(Me.T3_SetupFileData_Formularschablonen.Count), "Formularschablone(0)_Nothing = " & CStr(Formularschablone_Nothing), "Formularschablone(0).Size = " & If(Formularschablone_Nothing, "--", Me.T3_SetupFileData_Formularschablonen(0).Image.Size.ToString)})

        End Try
    End Sub

    ''' <summary>
    ''' Returns a new bitmap the size of the preview box with the message centred in bold italic;
    ''' the caller owns it.
    ''' </summary>
    Private Function T4_GetMessageImage(ByVal Message As String) As Image
        Dim tmp_Image As New Bitmap(Me.T4_PB_Vorschau.Width, Me.T4_PB_Vorschau.Height)

        Using g As Graphics = Graphics.FromImage(tmp_Image)
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

            Using Font As Font = New Font("Segoe UI", 10, FontStyle.Bold Or FontStyle.Italic)
                Using f As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    g.DrawString(Message, Font, System.Drawing.Brushes.Black, New Rectangle(0, 0, tmp_Image.Width, tmp_Image.Height), f)
                End Using
            End Using
        End Using
        Return tmp_Image
    End Function

    ''' <summary>
    ''' Rotates a copy and assigns it to the renderer instead of rotating the renderer's current
    ''' image in place.
    ''' </summary>
    Private Sub T4_RotateImage(ByVal ImageRenderer As TurboImageRenderer, ByVal Rotate As RotateFlipType)

        Dim Image As Image = CType(ImageRenderer.Image.Clone, Image)
        Image.RotateFlip(Rotate)
        ImageRenderer.Image = Image

    End Sub

#End Region '/ T4


End Class
End Namespace
