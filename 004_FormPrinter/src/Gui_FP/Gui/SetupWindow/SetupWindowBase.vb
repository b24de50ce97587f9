Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.SetupWindow
Public Class SetupWindowBase
    ''' <summary> Logger der Klass <see cref="Context"/> mit Namespace "Gui" </summary>
    Private ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "Gui")

    ''' <summary> Die zugeordnete SetupFile. </summary>
    Private _SetupFile As SetupWindowFile

    ''' <summary> Wird bei Klick auf OK- bzw. Abort-Button gesetzt. Wenn kein Wert, wird entsprechend des Wertes
    ''' <see cref="SetupWindowFile.CompleteSetupByCloseButtonClick"/> gearbeitet.</summary>
    Private _closeWithOk As Boolean?


    ''' <summary> Legt fest, ob die Skalierung über einen Konstanten Wert abgefangen werden soll. 
    ''' Grund: Bei Skalierung 125% sind die einzelnen Controls echt gezeichnet doof. </summary>
    ''' <remarks> <c>true</c> = <see cref="WindowsScaleFactor.Y"/> ist der kOnstante Wert.</remarks>
    Private Const UseConstantScaleFactor As Boolean = True

    ''' <summary> Das Label, welches den Titel des SetupFenster darstellt. </summary>
    Private _lTitle As Control


    ''' <summary> MARGINS Struktur </summary>
    Private _margins As Theme.SetupWindowStyle.MARGINS

    ''' <summary> Bereits angezeigte Seiten. </summary>
    Private ReadOnly shownPages As New HashSet(Of SetupPage)

    ''' <summary>
    ''' Statische ReferenzLogik zur Erzeugung von temporären Dateien.
    ''' </summary>
    Public Shared Property TmpFileManager As App.Common.Filesystem.TmpFileManager.TmpFileManager

    ''' <summary> Die zugeordnete SetupFile. </summary>
    Protected ReadOnly Property SetupFile As SetupWindowFile
        Get
            Return _SetupFile
        End Get
    End Property

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        P_CurrentPage.AutoScrollMinSize = New Drawing.Size(0, 399 * SystemUtils.WindowsScaleFactor.Y)
        Size = Size.Intersect(Screen.GetWorkingArea(Me).Size)
    End Sub

    Public Sub New(windowSize As Size)
        ' The default constructor runs first, so the size given here replaces the one set there.
        Me.New()
        Me.Size = windowSize
    End Sub

    Protected Sub SetSetupFile(file As SetupWindowFile)
        ' A missing file is rejected with ArgumentException.
        If file Is Nothing Then Throw New ArgumentException("file")
        _SetupFile = file
        ' Must be called before the form loads, because Load shows the first page from SetupFile.
        file.SetupWindow = Me
    End Sub

    Private Sub FormularAssistent_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bei einem Fehler in diesem Block soll weitergemacht werden
        On Error Resume Next

        ' Because of On Error Resume Next, a failure in the glass or label setup still lets the
        ' first page be shown.
        InitializeGlasWindowAndTitleLabel(SystemUtils.WindowsScaleFactor.Y)

        ' Mono lays the scaled window out only after Load and moves no hidden control by its anchors, so a
        ' "Weiter" hidden by the first page would stay under "Abbrechen": the footer is laid out before.
        PerformLayout()
        DisplayCurrentSetupFilePage()
    End Sub

    ''' <summary> Das Fenster wird geschlossen. </summary>
    Private Sub FormularAssistent_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' selectedPage "hided" feuern, damit auch bei "Abbrechen" immer die aktuelle Seite "hided".
        If SelectedPage IsNot Nothing Then SelectedPage.RaiseEventHided(sender, New SetupPage.ExtendetEventArgs(Not shownPages.Contains(SelectedPage)))


        ' AndAlso binds tighter than OrElse, so this reads: closed by OK, or closed without a
        ' button (still Nothing) and the setup file completes on window close. A Nothing value
        ' counts as False in the OrElse.
        If _closeWithOk OrElse _closeWithOk Is Nothing AndAlso SetupFile.CompleteSetupByCloseButtonClick Then
            logger.Info("SetupFile wird completed...")
            DialogResult = DialogResult.OK
            SetupFile.CompleteSetup()
        Else
            logger.Info("SetupFile wird abgebrochen...")
            DialogResult = DialogResult.Abort
            SetupFile.AbortSetup()
        End If

        logger.Info("SetupWindow beendet.")
    End Sub


    Private Sub DisposeInternal()
        ' Only pages hidden earlier are in this set. Controls.Clear removed them from the panel
        ' without disposing them. The page still on show is disposed with the form's own controls.
        ' Each page's exception is swallowed so the rest still get disposed.
        For Each page In shownPages
            Try
                page.Dispose()
            Catch ex As Exception

            End Try
        Next
    End Sub

    Public Property Title As String
        Get
            ' Returns Nothing until Load has created the label.
            Return If(_lTitle Is Nothing, Nothing, _lTitle.Text)
        End Get
        Set(value As String)
            If _lTitle IsNot Nothing Then _lTitle.Text = value

            ' From OS major version 6 the window caption stays empty, and the title is shown only
            ' by the header label.
            Text = If(Environment.OSVersion.Version.Major >= 6, "", value)
        End Set
    End Property

    Private Sub InitializeGlasWindowAndTitleLabel(scaleFactor As Single)
        Dim aeroEnabled = Not DesignMode And
                          Environment.OSVersion.Version.Major >= 6 AndAlso
                          IsCompositionEnabled() AndAlso
                          (Application.VisualStyleState = VisualStyles.VisualStyleState.ClientAreaEnabled Or
                           Application.VisualStyleState = VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled)

        If aeroEnabled Then
            P_Header.BackColor = Color.Black ' black needed by DwmExtendFrameIntoClientArea, also blend the top panel backcolor with TintColour and color transparency

            _margins = New Theme.SetupWindowStyle.MARGINS()
            ' The glass reaches down to the bottom of the header, 40 px at designer size.
            _margins.Top = P_Header.Bottom
            _margins.Left = 0
            _margins.Right = 0
            _margins.Bottom = 0


            Theme.SetupWindowStyle.DwmExtendFrameIntoClientArea(Handle, _margins)

            ' Disable icon and window text rendering on Vista
            Dim options = New Theme.SetupWindowStyle.WTA_OPTIONS
            options.Flags = Theme.SetupWindowStyle.WTNCA_NODRAWCAPTION Or Theme.SetupWindowStyle.WTNCA_NODRAWICON
            ' Mask selects which flags apply, and Flags turns them on, so caption and icon are
            ' both suppressed.
            options.Mask = Theme.SetupWindowStyle.WTNCA_NODRAWCAPTION Or Theme.SetupWindowStyle.WTNCA_NODRAWICON

            Theme.SetupWindowStyle.SetWindowThemeAttribute(Handle, Theme.SetupWindowStyle.WindowThemeAttributeType.WTA_NONCLIENT, options, CUInt(Marshal.SizeOf(GetType(Theme.SetupWindowStyle.WTA_OPTIONS))))
        End If

        InitializeTitleLabel(aeroEnabled, scaleFactor)
    End Sub


    Private Sub InitializeTitleLabel(aeroEnabled As Boolean, scaleFactor As Single)
        If aeroEnabled Then
            ' aeroEnabled => Label ersetzen durch Version, welche hübsch ist...
            Try
                _lTitle = GetThemedLabel()
                ' The themed label is vertically centred in its 37 px height, so it starts at y=1.
                ' Plain labels start at y=15.
                _lTitle.Location = New Drawing.Point(67 * scaleFactor, 1 * scaleFactor)
            Catch ex As Exception
                _lTitle = New Label()
                _lTitle.ForeColor = Color.White
                _lTitle.Location = New Drawing.Point(67 * scaleFactor, 15 * scaleFactor)
            End Try
        Else
            _lTitle = New Label()
            _lTitle.Location = New Drawing.Point(67 * scaleFactor, 15 * scaleFactor)
        End If

        ' Scales the form by its font (e.g. under Mono), the back button can reach into the title.
        _lTitle.Left = Math.Max(_lTitle.Left, PB_Zurück.Right)
        _lTitle.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Try
            _lTitle.Font = New Font("Segoe UI", 9.75!, FontStyle.Regular, GraphicsUnit.Point, 0)
        Catch ex As Exception
            ' echt müde... dann benutzen wir eben die Stadard-Schriftart ...
        End Try
        _lTitle.Name = "L_Title"
        ' Sizes scale with the factor. For example, at 1.25 the width 602 becomes 752.5, which the
        ' implicit Integer conversion rounds to even, giving 752.
        _lTitle.Size = New Drawing.Size(602 * scaleFactor, 37 * scaleFactor)
        _lTitle.TabStop = False

        ' Clears the title until UpdateSetupInterface sets the text from the setup file.
        Title = ""

        P_Header.Controls.Add(_lTitle)
        _lTitle.Visible = True
    End Sub

    Private Shared Function GetThemedLabel() As Control
        ' Das ThemedLabel (VistaControls) ist hier nicht verfügbar: einfaches Label, vertikal zentriert.
        Dim label = New Label With {.TextAlign = ContentAlignment.MiddleLeft}

        Return label
    End Function

    ''' <summary>
    ''' Fehlt dwmapi.dll (z.B. unter Mono), gibt es keine Aero-Glas-Darstellung; Titel und Seiten
    ''' werden dann ohne Glas angezeigt.
    ''' </summary>
    Private Shared Function IsCompositionEnabled() As Boolean
        Try
            Return Theme.SetupWindowStyle.DwmIsCompositionEnabled()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary> Workaround for Boarderless Forms to Resize </summary>
    Private isFormBeingDragged As Boolean = False
    Private mouseDownPosition As Point

    Private Sub SetupWindow_MouseDown(sender As Object, e As MouseEventArgs) Handles P_Header.MouseDown
        If e.Button = MouseButtons.Left Then
            isFormBeingDragged = True
            mouseDownPosition = PointToClient(Control.MousePosition)
        End If
    End Sub

    ''' <summary>
    ''' Dragging can only start on the header, because MouseDown is handled there only. Moves over
    ''' the form itself continue it.
    ''' </summary>
    Private Sub SetupWindow_MouseMove(sender As Object, e As MouseEventArgs) Handles P_Header.MouseMove, Me.MouseMove
        If isFormBeingDragged Then
            Dim offset = PointToClient(Control.MousePosition)
            ' The form shifts by the mouse movement since the press, in client coordinates.
            ' Pressing at (100,20) and moving to (110,25) moves the form by (10,5).
            Location = Location.Add(offset).Subtract(mouseDownPosition)
        End If
    End Sub

    Private Sub SetupWindow_MouseUp(sender As Object, e As MouseEventArgs) Handles P_Header.MouseUp, Me.MouseUp
        If e.Button = MouseButtons.Left Then
            isFormBeingDragged = False
        End If
    End Sub

    ''' <summary> Die gerade aktuell angezeigte Seite. Ermittelt bei Get, stellt bei Set dar. </summary>
    Protected Property SelectedPage As SetupPage
        Get
            Return P_CurrentPage.Controls.OfType(Of SetupPage).FirstOrDefault()
        End Get
        Private Set(page As SetupPage)
            ' Assigning the page already on show raises neither Hided nor Shown.
            If page IsNot SelectedPage Then

                If SelectedPage IsNot Nothing Then
                    ' The flag is computed before the page is added to shownPages, so it is True
                    ' only the first time this page is hidden. Swapping the two lines would always
                    ' pass False.
                    SelectedPage.RaiseEventHided(Me, New SetupPage.ExtendetEventArgs(Not shownPages.Contains(SelectedPage)))
                    shownPages.Add(SelectedPage)
                End If

                ' Clear does not dispose the removed page, which is why it was kept in shownPages
                ' above.
                P_CurrentPage.Controls.Clear()

                If page IsNot Nothing Then
                    page.Dock = DockStyle.Fill
                    P_CurrentPage.Controls.Add(page)
                    ' Raised after the Add, so the SelectedPage getter already returns the new
                    ' page. The flag is True when the page has never been hidden before.
                    SelectedPage.RaiseEventShown(page, New SetupPage.ExtendetEventArgs(Not shownPages.Contains(SelectedPage)))
                End If
            End If
        End Set
    End Property

#Region "Navigation"

    ''' <summary> Aktualisiert UI-Spezifische Dinge, die benötigt werden.</summary>
    Public Sub UpdateSetupInterface()
        Title = SetupFile.Title

        If SetupFile.CanGoBack Then
            ' The back image is never disabled as a control. Clicks are gated by CanGoBack in
            ' TryMovePrevious.
            PB_Zurück.Image = My.Resources.back_normal
        Else
            PB_Zurück.Image = My.Resources.back_disabled
        End If

        BT_Weiter.Enabled = SetupFile.CanGoOn
        BT_Weiter.Visible = SetupFile.CanGoOnButtonVisible
        BT_Weiter.Text = SetupFile.GoOnButtonTitle

        P_Footer.Visible = SetupFile.ShowNavigationFooter
    End Sub

#Region "Image-Logik zurück-Button"

    Private Sub PB_Back_MouseEnter(sender As Object, e As EventArgs) Handles PB_Zurück.MouseEnter
        If SetupFile.CanGoBack Then
            PB_Zurück.Image = My.Resources.back_hot
        Else
            PB_Zurück.Image = My.Resources.back_disabled
        End If
    End Sub

    Private Sub PB_Back_MouseDown(sender As Object, e As MouseEventArgs) Handles PB_Zurück.MouseDown
        If SetupFile.CanGoBack Then
            PB_Zurück.Image = My.Resources.back_pressed
        Else
            PB_Zurück.Image = My.Resources.back_disabled
        End If
    End Sub

    Private Sub PB_Back_MouseUp(sender As Object, e As MouseEventArgs) Handles PB_Zurück.MouseUp
        If SetupFile.CanGoBack Then
            PB_Zurück.Image = My.Resources.back_hot
        Else
            PB_Zurück.Image = My.Resources.back_disabled
        End If
    End Sub

    Private Sub PB_Back_MouseLeave(sender As Object, e As EventArgs) Handles PB_Zurück.MouseLeave
        If SetupFile.CanGoBack Then
            PB_Zurück.Image = My.Resources.back_normal
        Else
            PB_Zurück.Image = My.Resources.back_disabled
        End If
    End Sub

#End Region

#Region "MoveAction"

    ''' <summary> Bewegung durch Klick auf "Weiter-Button". </summary>
    Private Sub TryMoveNextByWeiterButton() Handles BT_Weiter.Click
        logger.Info("Weiter BTN...")

        ' Checked again here because this button is also the form's AcceptButton, so Enter reaches
        ' this handler.
        If SetupFile.CanGoOn And SetupFile.CanGoOnButtonVisible Then
            TryMoveNext()
        End If
    End Sub

    Protected Sub TryMoveNext()
        logger.Info("Begin TryMoveNext Tab...")

        ' Sende Gui-internes Event vor Logik. Dort kann das weitere Vorgehen aufgehalten werden.
        If SelectedPage IsNot Nothing Then
            Dim e1 = New SetupPage.NextEventArgs
            ' A page handler can set Handled to keep the wizard on the current page.
            SelectedPage.RaiseEventNextButtonClicked(Me, e1)
            ' Wer sich darum kümmern möchte, soll sich drum kümmern.
            If e1.Handled Then
                Return
            End If
        End If


        ' On the last page, Next completes the setup and closes the window.
        If SetupFile.IsLastPage Then
            CompleteSetup()
        Else
            SetupFile.MoveNext()
            DisplayCurrentSetupFilePage()
        End If
    End Sub

    Protected Sub DisplayCurrentSetupFilePage()
        SelectedPage = SetupFile.CurrentSetupPage
        ' CurrentSetupPage may be Nothing, in which case the panel is simply left empty.
        logger.InfoFormat("Setup-Page mit Name ""{0}"" ist aktiv.", SetupFile.CurrentSetupPage?.Name)

        ' work around, wenn der Focus auf den Weiter Button liegt und via Enter Key der Focus auf das erste Tab Button nicht funzt
        BT_Weiter.Focus()

        UpdateSetupInterface()
    End Sub

    Protected Sub TryMovePrevious() Handles PB_Zurück.Click
        If SetupFile.CanGoBack AndAlso PB_Zurück.Enabled Then
            logger.Info("Vorheriger Tab wird geöffnet...")
            SetupFile.MovePrevious()
            DisplayCurrentSetupFilePage()
        End If
    End Sub

#End Region

#Region "Beeder"

    ''' <summary> Markiert Setup als Unsuccessful </summary>
    Protected Sub AbortSetup() Handles BT_Abbrechen.Click
        ' Read in FormClosed to decide between abort and complete. Escape also lands here, because
        ' this button is the CancelButton.
        _closeWithOk = False

        Close()
    End Sub

    ''' <summary> Markiert Setup als Erfolgreich </summary>
    Protected Sub CompleteSetup()
        ' Makes FormClosed report OK and complete the setup.
        _closeWithOk = True

        Close()
    End Sub

#End Region

#End Region

End Class
End Namespace
