' Runs a setup wizard page by page to set the scanner type, and stores each answer in the shared
' SetupWindowFile_ScannerAlign. Each tab's Shown handler builds its ImageRadioButtonGroup the
' first time the tab appears, then sets the selection from the setup file. Each NextButtonClicked
' handler checks that a choice was made. If none was made, it shows a message and sets e.Handled
' to keep the wizard on the current tab. If a choice was made, it writes the result back to the
' setup file. Step 1 sets flatbed or sheet feed, step 2 sets the sheet-feed flip state and feed
' alignment, and step 3 sets the flatbed corner and orientation.
Imports FormPrinter.App.Common.Scan
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.Controls

Namespace Gui_FP.Gui.FPWindows.SetupWindow
Partial Public Class SetupWindowScannerType
    Inherits SetupWindowBase

    Public Sub New(ByVal SetupFile As SetupWindowFile)
        MyBase.New()
        InitializeComponent()
        TabControl1.HideTabs = True
        ' The setup file is attached only after InitializeComponent, so the controls exist before
        ' the setup file is set.
        Me.SetSetupFile(SetupFile)
    End Sub

    ''' <summary>
    ''' Lets the base class move between pages through the inner TabControl1.
    ''' </summary>
    Protected Overrides Property SelectedTab() As Controls.TabPageExtended
        Get
            Return TabControl1.SelectedTab
        End Get
        Set(ByVal value As Controls.TabPageExtended)
            TabControl1.SelectedTab = value
        End Set
    End Property

    Private Sub TP_FeedSheetScannerOrientation_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Shadows ReadOnly Property SetupFile() As SetupWindowFile_ScannerAlign
        Get
            ' DirectCast throws InvalidCastException if the base setup file is of any other type.
            Return DirectCast(MyBase.SetupFile, SetupWindowFile_ScannerAlign)
        End Get
    End Property


#Region "Schritt 1 Scanner Typ"
    Private Sub TP_Type_Shown(ByVal sender As Object, ByVal e As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended.ExtendetEventArgs) Handles TP_Type.Shown
        If e.IsFirstDisplaying Then
            ' Member order fixes the index meaning: 0 is flatbed and 1 is the paper-feed scanner.
            T1_TypeGroup = New ImageRadioButtonGroup(T1_P_FlatbedScanner, T1_P_PaperFeedScanner)
        End If

        'SetGui:
        If SetupFile.IsFlatbedScanner.HasValue Then
            ' True maps to index 0 and False to index 1. An unset value clears the selection with
            ' -1.
            T1_TypeGroup.SelectedIndex = If(SetupFile.IsFlatbedScanner, 0, 1)
        Else
            T1_TypeGroup.SelectedIndex = -1
        End If

    End Sub


    ''' <summary> Is fired, when the NEXT-Button of a tab has been clicked. 
    ''' Set in SetupFile.        
    ''' </summary>
    ''' <param name="sender"></param> 
    ''' <param name="e">Use e.Handeled = true to avoid changeing the tabs</param>
    ''' <remarks></remarks>
    Private Sub TP_Type_NextButtonClicked(ByVal sender As Object, ByVal e As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended.NextEventArgs) Handles TP_Type.NextButtonClicked
        Me.Focus()

        If T1_TypeGroup.SelectedMember Is Nothing Then
            MsgBox("Bitte legen Sie den Scannertyp fest, indem Sie auf diese klicken.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
            Exit Sub
        Else
            'Set into Setupfile
            SetupFile.IsFlatbedScanner = (T1_TypeGroup.SelectedIndex = 0)
        End If
    End Sub
#End Region

#Region "Schritt 2 Vorlageneinzug"

    Private Sub TP_FeedSheetScannerAlign_Shown(ByVal sender As Object, ByVal e As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended.ExtendetEventArgs) Handles TP_FeedSheetScannerAlign.Shown
        If e.IsFirstDisplaying Then
            Me.T2_Orientation = New ImageRadioButtonGroup(T2_P_FaceUp, T2_P_FaceDown)
            InitializeAlignSketches()
        End If

        'Set GUI
        Select Case SetupFile.SelectedScannerType.FeedSheetFlipState
            Case SheetFeedFlipState.FaceUp
                T2_Orientation.SelectedIndex = 0
            Case SheetFeedFlipState.FaceDown
                T2_Orientation.SelectedIndex = 1
            Case SheetFeedFlipState.Invalid, SheetFeedFlipState.Unknown
                T2_Orientation.SelectedIndex = -1
        End Select

        ' The second-row panels are tagged with face-up types, so the configured scanner type is
        ' first mapped to the face-up type with the same feed direction. The face-up type can then
        ' be matched against the panel tags.
        Dim lastSelected As ScannerType = FindSketchWithFlipState(Context.Config.ScannerTyp, SheetFeedFlipState.FaceUp)
        T2_Align.SelectedMember = T2_Align.Members.FirstOrDefault(Function(ctrl) Object.Equals(ctrl.Tag, lastSelected))
        If Not T2_Align.SelectedMember Is Nothing Then
            T2_Align.SelectedMember.Focus()
        End If
        Me.TP_FeedSheetScannerAlign.Focus()
    End Sub

    Private Sub TP_FeedSheetScannerAlign_NextButtonClicked(ByVal sender As Object, ByVal e As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended.NextEventArgs) Handles TP_FeedSheetScannerAlign.NextButtonClicked
        Me.Focus()
        If T2_Orientation.SelectedMember Is Nothing Then
            MsgBox("Bitte wählen Sie die zutreffende Zeichnung aus der ersten Reihe.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
            Exit Sub
        End If

        If T2_Align.SelectedMember Is Nothing Then
            MsgBox("Bitte wählen Sie aus den 12 Zeichnungen der zweiten Reihe die Zutreffende.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
            Exit Sub
        End If
        ' Combines the aligned panel's feed direction with the first-row choice. For example, a
        ' panel tagged with a Right face-up type plus selection index 1 yields the first
        ' sheet-feed type with direction Right and state FaceDown.
        SetupFile.SelectedScannerType = FindSketchWithFlipState(CType(T2_Align.SelectedMember.Tag, ScannerType), If(T2_Orientation.SelectedIndex = 0, SheetFeedFlipState.FaceUp, SheetFeedFlipState.FaceDown))
    End Sub

    ''' <summary>
    ''' Fills the 12 second-row panels in a 4-by-3 grid. Each feed direction gets three consecutive
    ''' panels, and its face-up types are sorted by FeedSheetOrientation.
    ''' </summary>
    Private Sub InitializeAlignSketches()
        Dim orientations As SheetFeedFeedDirection() = {
                SheetFeedFeedDirection.Right,
                SheetFeedFeedDirection.Front,
                SheetFeedFeedDirection.Rear,
                SheetFeedFeedDirection.Left}

        ' The array has 12 slots, so CopyTo fails if T2_P_Orientations holds more than 12
        ' controls.
        Dim alignMembers(11) As Control
        Me.T2_P_Orientations.Controls.CopyTo(alignMembers, 0)
        Me.T2_Align = New ImageRadioButtonGroup(alignMembers)


        Dim types As ScannerType() = ScannerType.GetSheetFeedByFlipState(SheetFeedFlipState.FaceUp).ToArray
        For gi = 0 To 3
            Dim orientation As SheetFeedFeedDirection = orientations(gi)
            Dim dirTypes As ScannerType() = types.Where(Function(type) type.FeedSheetDirection = orientation).OrderBy(Function(type) type.FeedSheetOrientation).ToArray
            For i = 0 To 2
                ' Row-major index. For example, Front (gi 1) with i 2 gives panel 5. The panel
                ' order in the Controls collection must therefore match this layout.
                Dim index As Integer = gi * 3 + i
                Dim panel As Panel = DirectCast(Me.T2_P_Orientations.Controls(index), Panel)
                ' Fewer than three face-up types for a direction make dirTypes(i) go out of range.
                panel.Tag = dirTypes(i)
                SetSketchToPanel(panel, GetScannerSketch(dirTypes(i), False).Zoom(New Size(81, 80)))
            Next
        Next

    End Sub


    ''' <summary>
    ''' Returns the first sheet-feed type that has the same feed direction and the wanted flip
    ''' state, or the default value if none matches. FeedSheetOrientation is not part of the match.
    ''' </summary>
    Private Shared Function FindSketchWithFlipState(ByVal sheetFeedScanType As ScannerType, ByVal wantedFlipState As SheetFeedFlipState) As ScannerType
        Return ScannerType.GetSheetFeedByDirection(sheetFeedScanType.FeedSheetDirection).FirstOrDefault(Function(type) type.FeedSheetFlipState = wantedFlipState)
    End Function


#End Region

#Region "Schritt 3 Flatbed"
    Private Sub TP_FlatBedScanner_Shown(ByVal sender As System.Object, ByVal e As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended.ExtendetEventArgs) Handles TP_DeskScannerAlignVertical.Shown
        If e.IsFirstDisplaying Then
            Me.T3_Align = New ImageRadioButtonGroup(Me.T3_P_BottomLeftH, Me.T3_P_BottomRightH, Me.T3_P_BottomLeftV, Me.T3_P_BottomRightV, Me.T3_P_TopLeftH, Me.T3_P_TopRightH, Me.T3_P_TopLeftV, Me.T3_P_TopRightV)
            Dim types As ScannerType() = ScannerType.GetByGeneralType(GeneralScannerType.Flatbed).ToArray
            ' Types and panels are paired by position, so the order returned by GetByGeneralType
            ' must match the eight panels' order. There must also be at least eight flatbed types.
            For index As Integer = 0 To Me.T3_Align.Members.Count - 1
                Dim sketch As Image = GetScannerSketch(types(index), False)
                Dim panel As Control = Me.T3_Align.Members(index)
                panel.Tag = types(index)
                SetSketchToPanel(panel, ResizeSkatch(sketch))
            Next
        End If
        'Set GUI
        T3_Align.SelectedMember = T3_Align.Members.FirstOrDefault(Function(ctrl) GetSketchFromPanel(ctrl) Is GetScannerSketch(SetupFile.SelectedScannerType))
    End Sub


    Private Sub TP_FlatBedScanner_NextButtonClicked(ByVal sender As System.Object, ByVal e As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended.NextEventArgs) Handles TP_DeskScannerAlignVertical.NextButtonClicked
        Me.Focus()
        If T3_Align.SelectedMember Is Nothing Then
            MsgBox("Bitte legen Sie fest, in welcher Ecke das gescannte Dokument auf den Flachbettscanner gelegt wird, indem Sie auf die entsprechende Abbildung der ersten Reihe klicken.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
            Exit Sub
        End If

        'Set to SetupFile
        SetupFile.SelectedScannerType = T3_Align.SelectedMember.Tag
    End Sub
#End Region

#Region "Helper methods"
    ''' <summary>
    ''' Reads the image from the first PictureBox inside the panel's first child container, and
    ''' returns Nothing if there is no PictureBox. A panel with no child controls throws.
    ''' </summary>
    Private Shared Function GetSketchFromPanel(ByVal panel As Control) As Image
        For Each ctrl As Control In panel.Controls(0).Controls
            Dim pic As PictureBox = TryCast(ctrl, PictureBox)
            If Not pic Is Nothing Then
                Return pic.Image
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same first-child lookup as GetSketchFromPanel, so the getter reads the image that
    ''' this method sets. Only the first PictureBox found receives the sketch.
    ''' </summary>
    Private Shared Sub SetSketchToPanel(ByVal panel As Control, ByVal sketch As Image)
        For Each ctrl As Control In panel.Controls(0).Controls
            Dim pic As PictureBox = TryCast(ctrl, PictureBox)
            If Not pic Is Nothing Then
                pic.Image = sketch
                Exit Sub
            End If
        Next
    End Sub

#End Region

End Class
End Namespace
