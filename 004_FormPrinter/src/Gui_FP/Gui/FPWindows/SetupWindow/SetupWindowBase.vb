' Provides the common frame of a step-by-step setup dialog: a draggable header with an optional
' glass title area, a back image button, a next button and an abort button, while the steps
' themselves come from a SetupWindowFile. Each navigation handler asks the SetupFile whether it
' may move and then lets it move. ChangeTab then raises the hide event on the old page and the
' shown event on the new one, and refreshes the buttons through UpdateSetupInterface. AbortSetup
' and CompleteSetup record the outcome in CloseWithOk and close the form, and FormClosing turns
' that into the dialog result and completes or aborts the SetupFile.
Imports FormPrinter.App.Common.Filesystem
Imports FormPrinter.Gui_FP.Gui.Controls

Namespace Gui_FP.Gui.FPWindows.SetupWindow
Public Class SetupWindowBase

	Public Shared Property TmpFileManager As TmpFileManager.TmpFileManager

	''' <summary>
	''' Assigned only through SetSetupFile via its backing field; Load, FormClosing and every button
	''' handler read it, so it must be set before the form is shown.
	''' </summary>
	Protected ReadOnly Property SetupFile As SetupWindowFile

	''' <summary>
	''' The page on show; each window overrides it with the selected page of its own tab control.
	''' </summary>
	Protected Overridable Property SelectedTab As TabPageExtended

	#Region "Ctor"
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	#End Region

	''' <summary>
	''' Nothing until the abort or finish path sets it; it stays Nothing when the user closes
	''' through the window frame.
	''' </summary>
	Private CloseWithOk As Boolean?

	Protected Sub SetSetupFile(ByVal file As SetupWindowFile)
		If (file Is Nothing) Then Throw New ArgumentException("file")
		Me._SetupFile = file
		' Links both ways so the file can reach the window it drives.
		file.SetupWindow = Me
	End Sub
	#Region "Form Events"
	Private Const UseConstantScaleFactor As Boolean = True

	Private Sub FormularAssistent_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		' Lets the form still open if scaling, glass setup or the first tab change fails partway.
		On Error Resume Next
		Dim ScaleFactor As Single = 1
		Using g As Graphics = CreateGraphics()
			' Vertical DPI relative to 96, e.g. 120 DPI gives 1.25, which scales the glass margin
			' and the title position.
			ScaleFactor = g.DpiY / 96
		End Using
		InitializeGlasWindowAndTitleLabel(ScaleFactor)
		' Shows the file's current tab through the same path as navigation, so its Shown event
		' fires.
		Me.ChangeTab(Me, Me.SetupFile.CurrentSetupTab)
	End Sub
	Private Sub FormularAssistent_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) _
		Handles MyBase.FormClosing
		' TypeOf is False for Nothing, so a window with no selected page skips the hide event.
		If TypeOf (Me.SelectedTab) Is TabPageExtended Then
			Me.SelectedTab.RaiseEventHided(sender, _
					New TabPageExtended.ExtendetEventArgs(Not ShownTabPages.Contains(Me.SelectedTab)))
		End If
		' A set CloseWithOk wins; when it is Nothing the result is OK only if
		' CompleteSetupByCloseButtonClick is True, otherwise the inner If yields Nothing, which
		' the If statement treats as False and aborts.
		If If(Me.CloseWithOk, If(Not CloseWithOk.HasValue AndAlso Me.SetupFile.CompleteSetupByCloseButtonClick, _
				    True, Me.CloseWithOk)) Then
			Me.DialogResult = DialogResult.OK
			Me.SetupFile.CompleteSetup()
		Else
			Me.DialogResult = DialogResult.Abort
			Me.SetupFile.AbortSetup()
		End If
	End Sub

	#Region "Title"
	Public Property Title As String
		Set(value As String)
			If Not IsNothing(L_Title) Then
				L_Title.Text = value
			End If
			' On major version 6 and later the form caption stays empty and only the label shows
			' the title.
			If Not Environment.OSVersion.Version.Major >= 6 Then
				Me.Text = value
			Else
				Me.Text = ""
			End If
		End Set
		Get
			Return L_Title.Text
		End Get
	End Property

	Private L_Title As Windows.Forms.Control

	Private Margins As Theme.SetupWindowStyle.MARGINS

	Private Sub InitializeGlasWindowAndTitleLabel(ByVal ScaleFactor As Single)
		' Glass is used only outside the designer, on Windows 6 or later with desktop composition
		' on and visual styles applied to the client area.
		Dim AeroEnabled As Boolean = Not Me.DesignMode And _
				(Environment.OSVersion.Version.Major >= 6) AndAlso _
				IsCompositionEnabled() AndAlso _
				((Application.VisualStyleState = VisualStyles.VisualStyleState.ClientAreaEnabled) Or _
				(Application.VisualStyleState = VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled))

		If AeroEnabled Then
			' With the frame extended, black pixels of the header panel are drawn as glass by the
			' desktop window manager.
			Me.Panel3.BackColor = Color.Black

			Margins = New Theme.SetupWindowStyle.MARGINS()
			' At 1.0 the glass is 41 - 1 + 1 = 41 pixels high; at 1.25 it is 51 - 1.953 + 1, about
			' 50.05, converted to 50.
			Margins.Top = CInt(Math.Truncate((41 * ScaleFactor)) - (ScaleFactor ^ 3) + 1)
			Margins.Left = 0
			Margins.Right = 0
			Margins.Bottom = 0
			Theme.SetupWindowStyle.DwmExtendFrameIntoClientArea(Handle, Margins)

			Dim opt As New Theme.SetupWindowStyle.WTA_OPTIONS()
			' Hides the system-drawn caption text and icon so only the custom title label appears
			' over the glass.
			opt.Flags = Theme.SetupWindowStyle.WTNCA_NODRAWCAPTION Or Theme.SetupWindowStyle.WTNCA_NODRAWICON
			opt.Mask = Theme.SetupWindowStyle.WTNCA_NODRAWCAPTION Or Theme.SetupWindowStyle.WTNCA_NODRAWICON
			Theme.SetupWindowStyle.SetWindowThemeAttribute(Handle, _
					Theme.SetupWindowStyle.WindowThemeAttributeType.WTA_NONCLIENT, opt, _
					CUInt(System.Runtime.InteropServices.Marshal.SizeOf(GetType(Theme.SetupWindowStyle.WTA_OPTIONS))))
		End If

		InitializeTitleLabel(AeroEnabled, ScaleFactor)
	End Sub

	Private Sub InitializeTitleLabel(ByVal AeroEnabled As Boolean, ByVal ScaleFactor As Single)
		If AeroEnabled Then
			' If creating the label fails, a white label at y 15 is used instead.
			Try
				L_Title = GetThemedLabel()
				L_Title.Location = New Point(67, 1)
			Catch ex As Exception
				L_Title = New Label()
				L_Title.ForeColor = Color.White
				L_Title.Location = New Point(67, 15)
			End Try
		Else
			L_Title = New Label()
			L_Title.Location = New Point(67, 15)
		End If

		' Only the horizontal position is scaled, e.g. 67 at 1.25 becomes about 84; the size stays
		' fixed at 602 x 37.
		L_Title.Left = L_Title.Left * ScaleFactor
		L_Title.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
		Try
			L_Title.Font = New Font("Corbel", 9.75F, FontStyle.Regular, _
					GraphicsUnit.Point, CType(0, Byte))
		Catch ex As Exception
			'Nothing to do
		End Try
		L_Title.Name = "L_Title"
		L_Title.Size = New Size(602, 37)
		L_Title.TabStop = False
		' Runs the Title setter, which also clears the form caption on Windows 6 and later.
		Title = ""
		Me.Panel3.Controls.Add(L_Title)
		L_Title.Visible = True
	End Sub

	Private Function GetThemedLabel() As Windows.Forms.Control
		' Das ThemedLabel (VistaControls) ist hier nicht verfügbar: einfaches Label, vertikal zentriert.
		Dim l As New Label With {.TextAlign = ContentAlignment.MiddleLeft}
		Return l
	End Function

	''' <summary>
	''' Fehlt dwmapi.dll (z.B. unter Mono), gibt es keine Aero-Glas-Darstellung; Titel und Seiten
	''' werden dann ohne Glas angezeigt.
	''' </summary>
	Private Shared Function IsCompositionEnabled() As Boolean
		' Any failure of the native call, such as a missing dwmapi.dll, counts as no composition.
		Try
			Return Theme.SetupWindowStyle.DwmIsCompositionEnabled()
		Catch ex As Exception
			Return False
		End Try
	End Function
	#End Region

	#Region "Moving the window"
	Private IsFormBeingDragged As Boolean = False
	Private MouseDownPosition As Point

	''' <summary>
	''' Dragging starts only from the header panel or its picture, with the cursor stored in form
	''' client coordinates.
	''' </summary>
	Private Sub SetupWindow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseDown, PictureBox1.MouseDown
		If e.Button = Windows.Forms.MouseButtons.Left Then
			Me.IsFormBeingDragged = True
			Me.MouseDownPosition = Me.PointToClient(Control.MousePosition)
		End If
	End Sub

	Private Sub SetupWindow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseMove, PictureBox1.MouseMove, Me.MouseMove
		If Me.IsFormBeingDragged Then
			' Shifts the form by the change in client-relative cursor position, so the grabbed
			' point stays under the cursor; grabbed at (10,5) and now at (14,5) moves it 4 pixels
			' right.
			Me.Location = Me.Location + CType(Me.PointToClient(Control.MousePosition) _
					- CType(Me.MouseDownPosition, Size), Size)
		End If
	End Sub

	Private Sub SetupWindow_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseUp, PictureBox1.MouseUp, Me.MouseUp
		If e.Button = Windows.Forms.MouseButtons.Left Then
			Me.IsFormBeingDragged = False
		End If
	End Sub
	#End Region

	#Region "Tabs"
	''' <summary>
	''' Called after every tab change so title, back image and next button match the new step.
	''' </summary>
	Public Sub UpdateSetupInterface()
		Me.Title = Me.SetupFile.Title

		If Me.SetupFile.CanGoBack Then
			Me.PB_Zurück.Image = My.Resources.Resources.back_normal
		Else
			Me.PB_Zurück.Image = My.Resources.Resources.back_disabled
		End If

		Me.BT_Weiter.Enabled = Me.SetupFile.CanGoOn
		Me.BT_Weiter.Visible = Me.SetupFile.CanGoOnButtonVisible
		Me.BT_Weiter.Text = Me.SetupFile.GoOnButtonTitle
	End Sub

	''' <summary>
	''' The four mouse handlers swap between hot, pressed and normal images, but keep the disabled
	''' image whenever going back is not allowed.
	''' </summary>
	Private Sub PB_Back_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Zurück.MouseEnter
		If Me.SetupFile.CanGoBack Then
			Me.PB_Zurück.Image = My.Resources.Resources.back_hot
		Else
			Me.PB_Zurück.Image = My.Resources.Resources.back_disabled
		End If
	End Sub

	Private Sub PB_Back_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Zurück.MouseDown
		If Me.SetupFile.CanGoBack Then
			Me.PB_Zurück.Image = My.Resources.Resources.back_pressed
		Else
			Me.PB_Zurück.Image = My.Resources.Resources.back_disabled
		End If
	End Sub

	Private Sub PB_Back_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Zurück.MouseUp
		If Me.SetupFile.CanGoBack Then
			Me.PB_Zurück.Image = My.Resources.Resources.back_hot
		Else
			Me.PB_Zurück.Image = My.Resources.Resources.back_disabled
		End If
	End Sub

	Private Sub PB_Back_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Zurück.MouseLeave
		If Me.SetupFile.CanGoBack Then
			Me.PB_Zurück.Image = My.Resources.Resources.back_normal
		Else
			Me.PB_Zurück.Image = My.Resources.Resources.back_disabled
		End If
	End Sub


	Protected Sub TryMoveNext() Handles BT_Weiter.Click
		If TypeOf (Me.SelectedTab) Is TabPageExtended Then
			Dim e As New TabPageExtended.NextEventArgs()
			Me.SelectedTab.RaiseEventNextButtonClicked(Me, e)
			' The current page may consume the click by setting Handled; then no navigation
			' happens.
			If e.Handled Then Exit Sub
		End If
		If Me.SetupFile.IsLastTab Then
			' On the last step the next button finishes the setup instead of moving.
			Me.CompleteSetup()
		Else
			Me.SetupFile.MoveNext()
			Me.ChangeTab(Me.BT_Weiter, Me.SetupFile.CurrentSetupTab)
		End If
	End Sub

	Protected Sub TryMovePrevious() Handles PB_Zurück.Click
		If Me.SetupFile.CanGoBack Then
			Me.SetupFile.MovePrevious()
			Me.ChangeTab(Me.PB_Zurück, Me.SetupFile.CurrentSetupTab)
		End If
	End Sub

	Protected Sub AbortSetup() Handles BT_Abbrechen.Click
		' Close raises FormClosing, which reads CloseWithOk to pick the result.
		CloseWithOk = False
		Me.Close()
	End Sub

	Protected Sub CompleteSetup()
		CloseWithOk = True
		Me.Close()
	End Sub

	''' <summary>
	''' Pages that have been left at least once; the hide and shown events get True while their page
	''' is not in it yet.
	''' </summary>
	Private ShownTabPages As New List(Of TabPage)

	Private Sub ChangeTab(ByVal sender As Object, ByVal tab As Windows.Forms.TabPage)
		Me.SelectedTab.RaiseEventHided(sender, _
				New TabPageExtended.ExtendetEventArgs(Not ShownTabPages.Contains(Me.SelectedTab)))
		' The old page is recorded only when leaving it for a different page, so reselecting the
		' same page, as Load may do, keeps it counted as not yet left.
		If Not Me.SelectedTab Is tab AndAlso Not ShownTabPages.Contains(Me.SelectedTab) Then
			ShownTabPages.Add(Me.SelectedTab)
		End If
		Me.SelectedTab = tab
		' Focus moves to the next button before the buttons are refreshed and the new page is told
		' it is shown.
		Me.BT_Weiter.Focus()
		Me.UpdateSetupInterface()
		Me.SelectedTab.RaiseEventShown(sender, _
				New TabPageExtended.ExtendetEventArgs(Not ShownTabPages.Contains(Me.SelectedTab)))
	End Sub
	#End Region
	#End Region

End Class
End Namespace
