' Lets the user pick a scanner type across several setup pages: first flatbed or paper-feed, then
' either a feed-sheet page (a face up/down row plus a grid of twelve alignment sketches) or a
' flatbed page with eight corner sketches. Each page's Shown handler builds its
' ImageRadioButtonGroup on the first display only and then preselects a member from the current
' setting. Its NextButtonClicked handler checks the choice, then writes it back to SetupFile or
' shows a message and sets e.Handled. ImageRadioButtonGroup makes panels behave like radio
' buttons, with hover, selection and focus colors. Each member panel must hold a child container
' that holds a PictureBox.
Imports FormPrinter.App.Common.Scan
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.SetupWindow

Namespace Gui_FP.Gui.FPWindows
Partial Public Class SetupWindowScannerType
    Inherits SetupWindowBase

    Public Sub New(setupFile As SetupWindowFile)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        TabControl1.HideTabs = True '#Designer
        SetSetupFile(setupFile)
    End Sub


    ''' <summary>
    ''' Narrows the base SetupFile to the scanner-align type; CType throws InvalidCastException if
    ''' the constructor was given a different SetupWindowFile subtype.
    ''' </summary>
    Public Shadows ReadOnly Property SetupFile() As SetupWindowFile_ScannerAlign
        Get
            Return CType(MyBase.SetupFile, SetupWindowFile_ScannerAlign)
        End Get
    End Property

#Region "Scanner Type"


    Private Sub TP_Type_Shown(sender As Object, e As Controls.SetupPage.ExtendetEventArgs) Handles SP_Type.Shown
        If e.IsFirstDisplaying Then
            ' Built only on the first display so event handlers are attached once; index 0 means
            ' flatbed and index 1 means paper-feed.
            _t1TypeGroup = New ImageRadioButtonGroup( _
                T1_P_FlatbedScanner, _
                T1_P_PaperFeedScanner)
        End If

        ' IsFlatbedScanner is nullable, so an unset value clears the selection (-1) instead of
        ' defaulting to either type.
        If SetupFile.IsFlatbedScanner IsNot Nothing Then
            _t1TypeGroup.SelectedIndex = If(SetupFile.IsFlatbedScanner, 0, 1)
        Else
            _t1TypeGroup.SelectedIndex = -1
        End If

    End Sub
    Private Sub TP_Type_NextButtonClicked(sender As Object, e As Controls.SetupPage.NextEventArgs) Handles SP_Type.NextButtonClicked
        Focus() '#Designer

        If _t1TypeGroup.SelectedMember Is Nothing Then
            MsgBox("Bitte legen Sie den Scannertyp fest, indem Sie auf diesen klicken.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
        Else
            ' Index 0 maps to True (flatbed); index 1 maps to False.
            SetupFile.IsFlatbedScanner = (_t1TypeGroup.SelectedIndex = 0)
        End If
    End Sub
#End Region

    Private Sub TP_FeedSheetScannerAlign_Shown(sender As Object, e As Controls.SetupPage.ExtendetEventArgs) Handles SP_FeedSheetScannerAlign.Shown
        If e.IsFirstDisplaying Then
            _t2Orientation = New ImageRadioButtonGroup( _
                T2_P_FaceUp, _
                T2_P_FaceDown _
            )
            InitializeAlignSketches()
        End If

        ' Maps the stored flip state to the first-row index; Undefined and None clear it, and any
        ' other value leaves the previous selection.
        Select Case SetupFile.SelectedScannerType.FeedSheetFlipState
            Case SheetFeedFlipState.FrontToBack
                _t2Orientation.SelectedIndex = 0
            Case SheetFeedFlipState.BackToFront
                _t2Orientation.SelectedIndex = 1
            Case SheetFeedFlipState.Undefined, SheetFeedFlipState.None
                _t2Orientation.SelectedIndex = -1
        End Select


        ' The alignment grid shows only FrontToBack types, so the stored type is first mapped to a
        ' FrontToBack type with the same feed direction before it is looked up among the panel
        ' tags.
        Dim alignScanner = FindSketchWithFlipState(SetupFile.SelectedScannerType, SheetFeedFlipState.FrontToBack)
        ' If nothing matches, the setter receives Nothing, IndexOf returns -1 and the grid
        ' selection is cleared.
        _t2Align.SelectedMember =
            _t2Align.Members.
            FirstOrDefault(Function(elem) CType(elem.Tag, ScannerType) = alignScanner)
        If _t2Align.SelectedMember IsNot Nothing Then _t2Align.SelectedMember.Focus()

        TP_FeedSheetScannerAlign.Focus() '#Designer
    End Sub
    Private Sub TP_FeedSheetScannerAlign_NextButtonClicked(sender As Object, e As Controls.SetupPage.NextEventArgs) Handles SP_FeedSheetScannerAlign.NextButtonClicked
        Focus() '#Designer

        If _t2Orientation.SelectedMember Is Nothing Then
            MsgBox("Bitte wählen Sie die zutreffende Zeichnung aus der ersten Reihe.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
        ElseIf _t2Align.SelectedMember Is Nothing Then
            MsgBox("Bitte wählen Sie aus den 12 Zeichnungen der zweiten Reihe die zutreffende.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
        Else
            ' Combines the two rows: the sketch supplies the feed direction and the first row
            ' supplies the flip state (index 0 is FrontToBack, otherwise BackToFront).
            SetupFile.SelectedScannerType = _
                FindSketchWithFlipState(CType(_t2Align.SelectedMember.Tag, ScannerType), _
                If(_t2Orientation.SelectedIndex = 0, SheetFeedFlipState.FrontToBack, SheetFeedFlipState.BackToFront))

        End If

    End Sub

    Private Sub InitializeAlignSketches()
        ' Holds exactly twelve panels (indices 0 to 11); CopyTo throws if T2_P_Orientations has
        ' more child controls.
        Dim alignPanels(11) As Control
        T2_P_Orientations.Controls.CopyTo(alignPanels, 0)
        _t2Align = New ImageRadioButtonGroup(alignPanels)

        ' Each direction fills one group of three consecutive panels, in this order.
        Dim fillOrder = New SheetFeedFeedDirection() { _
            SheetFeedFeedDirection.FromLeftToRight, _
            SheetFeedFeedDirection.FromRightToLeft, _
            SheetFeedFeedDirection.FromBottomToTop, _
            SheetFeedFeedDirection.FromTopToBottom _
        }

        ' Each direction must yield at least three FrontToBack types, or scanners(i2) throws
        ' IndexOutOfRangeException.
        Dim sheetFeeds = ScannerType.GetSheetFeedByFlipState(SheetFeedFlipState.FrontToBack).ToArray

        For i = 0 To 3
            Dim scanners = sheetFeeds.
                Where(Function(elem) elem.FeedSheetDirection = fillOrder(i)).
                OrderBy(Function(elem) elem.FeedSheetOrientation).ToArray

            For i2 = 0 To 2
                ' Panel index is i * 3 + i2; for example i = 2 (FromBottomToTop) and i2 = 1 fill
                ' control 7 with the second type after ordering by orientation.
                Dim panel = DirectCast(T2_P_Orientations.Controls(i * 3 + i2), Panel)
                panel.Tag = scanners(i2)
                SetSketchToPanel(panel, _
                                 Extensions.Zoom(Dialogs.Dialogs.GetScannerSketch(scanners(i2), False), _
                                      New Size(81, 80)))
            Next i2
        Next i
    End Sub

    ''' <summary>
    ''' Returns the first type that shares the given type's feed direction and has the wanted flip
    ''' state, or Nothing when none exists.
    ''' </summary>
    Private Shared Function FindSketchWithFlipState(sheetFeedScanType As ScannerType, wantedFlipState As SheetFeedFlipState) As ScannerType

        Return ScannerType.GetSheetFeedByDirection(sheetFeedScanType.FeedSheetDirection).
            FirstOrDefault(Function(elem) elem.FeedSheetFlipState = wantedFlipState)
    End Function


#Region "Flatbed"


    Private Sub TP_FlatBedScanner_Shown(sender As Object, e As Controls.SetupPage.ExtendetEventArgs) Handles SP_DeskScannerAlignVertical.Shown
        If e.IsFirstDisplaying Then
            _t3Align = New ImageRadioButtonGroup( _
                T3_P_BottomLeftH, _
                T3_P_BottomRightH, _
                T3_P_BottomLeftV, _
                T3_P_BottomRightV, _
                T3_P_TopLeftH, _
                T3_P_TopRightH, _
                T3_P_TopLeftV, _
                T3_P_TopRightV _
            )
            ' Desktop types are given to the eight panels by position, in the order passed to the
            ' group constructor, so at least eight desktop types are required.
            Dim scanners = ScannerType.GetByGeneralType(GeneralScannerType.Desktop).ToArray
            For i = 0 To _t3Align.Members.Count - 1
                Dim sketch = Dialogs.Dialogs.GetScannerSketch(scanners(i), False)
                Dim member = _t3Align.Members(i)
                member.Tag = scanners(i)
                SetSketchToPanel(member, ResizeSkatch(sketch))
            Next i

        End If

        ' Runs on every display and preselects from Context.Config.ScannerTyp rather than from
        ' SetupFile.
        _t3Align.SelectedMember = _
            _t3Align.Members. _
            FirstOrDefault(Function(elem) CType(elem.Tag, ScannerType) = Context.Config.ScannerTyp)

    End Sub
    Private Sub TP_FlatBedScanner_NextButtonClicked(sender As Object, e As Controls.SetupPage.NextEventArgs) Handles SP_DeskScannerAlignVertical.NextButtonClicked
        Focus() '#Designer

        If _t3Align.SelectedMember Is Nothing Then
            MsgBox("Bitte legen Sie fest, in welcher Ecke das gescannte Dokument " & _
                   "auf den Flachbettscanner gelegt wird, indem Sie auf die entsprechende Abbildung der ersten Reihe klicken.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
        Else
            SetupFile.SelectedScannerType = CType(_t3Align.SelectedMember.Tag, ScannerType)
        End If
    End Sub

#End Region

#Region "SetupPageUtils"
    ''' <summary>
    ''' Searches only the direct children of the panel's first child and returns the first
    ''' PictureBox image, or Nothing if there is none.
    ''' </summary>
    Private Shared Function GetSketchFromPanel(panel As Control) As Image
        For Each elem As Control In panel.Controls(0).Controls
            Dim picBox = TryCast(elem, PictureBox)
            If picBox IsNot Nothing Then Return picBox.Image
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Sets only the first PictureBox found under the panel's first child; if none is found,
    ''' nothing changes.
    ''' </summary>
    Private Shared Sub SetSketchToPanel(panel As Control, sketch As Image)
        For Each elem As Control In panel.Controls(0).Controls
            Dim picBox = TryCast(elem, PictureBox)
            If picBox IsNot Nothing Then
                picBox.Image = sketch
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Landscape images are zoomed to 106x73; portrait and square images use the swapped 73x106
    ''' box, so a 200x300 sketch goes to 73x106. If zooming throws, the original image is returned
    ''' unchanged.
    ''' </summary>
    Private Shared Function ResizeSkatch(img As Image) As Image

        Dim needSize As New Size(106, 73)
        Try
            If img.Width > img.Height Then
                Return Extensions.Zoom(img, needSize)
            Else
                Return Extensions.Zoom(img, New Size(needSize.Height, needSize.Width))
            End If

        Catch ex As Exception
            Return img
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Gives a fixed list of panels radio-button behaviour: one selected index, a hover highlight,
    ''' and a border that shows keyboard focus.
    ''' </summary>
    Private Class ImageRadioButtonGroup
        Private ReadOnly _members As IList(Of Control)
        ''' <summary>
        ''' -1 means no member is selected.
        ''' </summary>
        Private _selectedIndex As Integer = -1

        Private _HoverMember As Control = Nothing

        Private ReadOnly defaultBg As Color = Color.White
        Private ReadOnly hoverBg As Color = Color.FromArgb(&HFF, &HD3, &HA6)
        Private ReadOnly selectionBg As Color = Color.FromArgb(&HFF, &HA1, &H42)

        Private ReadOnly focusBorder As Color = Color.LightGray
        Private ReadOnly noFocusBorder As Color = Color.White

        ''' <summary>
        ''' The array passed in becomes the member list as is, so its order defines SelectedIndex
        ''' values.
        ''' </summary>
        Public Sub New(ParamArray memberGroup As Control())
            _members = memberGroup
            For Each c In memberGroup
                InitControl(c)
            Next
        End Sub

        Public ReadOnly Property Members() As IList(Of Control)
            Get
                Return _members
            End Get
        End Property
        ''' <summary>
        ''' The getter reads through SelectedIndex; the setter uses IndexOf, so Nothing or a control
        ''' outside the group clears the selection.
        ''' </summary>
        Public Property SelectedMember() As Control
            Get
                If SelectedIndex = -1 Then Return Nothing Else Return Members(SelectedIndex)
            End Get
            Set
                SelectedIndex = Members.IndexOf(Value)
            End Set
        End Property
        Private Property HoverMember() As Control
            Get
                Return _HoverMember
            End Get
            Set
                ' Skips the repaint when the hovered member has not changed.
                If Value Is _HoverMember Then Return
                _HoverMember = Value

                UpdateBackColors()
            End Set
        End Property

        Public Property SelectedIndex() As Integer
            Get
                Return _selectedIndex
            End Get
            Set
                ' Repaints only when the index actually changes.
                If Value = _selectedIndex Then Return
                _selectedIndex = Value

                UpdateBackColors()
            End Set
        End Property

        Private Sub InitControl(c As Control)
            ' TabStop lets panels take keyboard focus; the focus handlers repaint only that
            ' panel's border.
            c.TabStop = True
            AddHandler c.GotFocus, Sub() UpdateFocusStyle(c)
            AddHandler c.LostFocus, Sub() UpdateFocusStyle(c)
            AddControlEventsRec(c, c)
        End Sub

        ''' <summary>
        ''' Hooks c and all of its descendants recursively, with each handler acting on the
        ''' top-level member [base], so a click on an inner picture selects the whole panel.
        ''' </summary>
        Private Sub AddControlEventsRec(c As Control, [base] As Control)
            AddHandler c.MouseEnter, Sub() HoverMember = [base]
            AddHandler c.MouseLeave, _
                Sub()
                    ' MouseLeave also fires when the pointer moves onto a child control; hover is
                    ' cleared only when the pointer has truly left c's client area.
                    If Not c.ClientRectangle.Contains(c.PointToClient(Control.MousePosition)) Then HoverMember = Nothing
                End Sub
            AddHandler c.Click, Sub() SelectedMember = [base]
            AddHandler c.KeyDown, _
                Sub(sender, e)
                    ' Space selects the member, giving a keyboard path next to mouse clicks.
                    If e.KeyCode = System.Windows.Forms.Keys.Space Then
                        SelectedMember = [base]
                    End If
                End Sub
            For Each elem As Control In c.Controls
                AddControlEventsRec(elem, [base])
            Next elem
        End Sub


        Private Shared Sub SetBackColor(c As Control, bg As Color)
            ' The fill color goes on the first child; the member's own BackColor shows around it
            ' as a border, so every member needs at least one child.
            c.Controls(0).BackColor = bg
        End Sub
        Private Shared Sub SetBorderColor(c As Control, bg As Color)
            c.BackColor = bg
        End Sub
        Private Sub UpdateBackColors()
            For Each member In Members
                ' Selection takes priority over hover, and every other member returns to the
                ' default color.
                If SelectedMember Is member Then
                    SetBackColor(member, selectionBg)
                ElseIf HoverMember Is member Then
                    SetBackColor(member, hoverBg)
                Else
                    SetBackColor(member, defaultBg)
                End If
            Next
        End Sub

        Private Sub UpdateFocusStyle(c As Control)
            If c.Focused Then
                SetBorderColor(c, focusBorder)
            Else
                SetBorderColor(c, noFocusBorder)
            End If
        End Sub

    End Class

End Class
End Namespace
