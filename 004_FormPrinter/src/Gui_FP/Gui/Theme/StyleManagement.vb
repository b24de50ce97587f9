' Defines a fixed set of color skins, keeps one of them as the active skin, and pushes its colors,
' brushes and renderers onto the main form and launcher controls. The constructor builds two
' skins, adds them to the list and selects the silver one. Assigning a different skin to
' CurrentStyle raises StyleChanged and then calls RefreshTargets to restyle the controls. The
' nested Skin class holds the values, falling back to black defaults for anything a skin leaves
' unset, and also draws owner-drawn list and combo box items in a shared highlight look that
' CB_X_DrawItem uses at paint time.
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports System.Drawing.Drawing2D

Namespace Gui_FP.Gui.Theme
    Public Class StyleManagement
        ''' <summary>
        ''' Registered skins in insertion order; GetStyleBySkinKey returns the first match, so keys
        ''' should stay distinct.
        ''' </summary>
        Private ReadOnly _Styles As New List(Of Skin)
        ''' <summary>
        ''' Stays Nothing until the first successful assignment; the CurrentStyle getter covers that
        ''' gap by falling back to the silver skin.
        ''' </summary>
        Private _CurrentStyle As Skin

        Public Sub New()
            ' The first constructor argument is the lookup key and the second is the display name
            ' returned by ToString. The Func properties are called with a control's client
            ' rectangle and build a new brush on each call.
            Dim blueSkin = New Theme.StyleManagement.Skin("BlueSkin", "Blau") With {
                    .MenuAndToolbarColors = New BlueSkinMenuAndToolbarColors(),
                    .WorkspaceBasesColor = Color.FromArgb(130, 143, 164),
                    .WorkspaceRenderBrush = Function(clientRectangle) New LinearGradientBrush(clientRectangle, Color.FromArgb(62, 87, 127), Color.FromArgb(62, 87, 127), LinearGradientMode.Vertical),
                    .PageSliderForeColor = Color.FromArgb(180, 201, 237),
                    .LeftPanelBg = Color.FromArgb(214, 219, 233),
                    .LeftPanelBorderColor = Color.FromArgb(130, 155, 183),
                    .InputFieldBackColor = Color.FromArgb(225, 230, 237),
                    .PbCloseImage = My.Resources.closebutton,
                    .GroupPanelTitleBrush = Function(clientRectangle) New LinearGradientBrush(clientRectangle, Color.FromArgb(76, 95, 129), Color.FromArgb(61, 82, 119), LinearGradientMode.Vertical),
                    .GroupPanelForeColor = Color.White,
                    .GroupPanelFooterBg = Color.FromArgb(149, 169, 197),
                    .ActiveTabBrush = New SolidBrush(Color.FromArgb(100, 122, 161)),
                    .HoverTabBrush = New SolidBrush(Color.FromArgb(106, 123, 159)),
                    .ShadowShadowColor = Color.FromArgb(62, 87, 127),
                    .TopShadowBgRenderBrush = Function(clientRectangle) New SolidBrush(Color.FromArgb(62, 87, 127)),
                    .BottomInfoLineTopLineBrush = New SolidBrush(Color.FromArgb(97, 122, 164)),
                    .BottomInfoLineRenderBrush = Function(clientRectangle) New LinearGradientBrush(New Point(0, 1), New Point(0, clientRectangle.Height - 1), Color.FromArgb(97, 122, 164), Color.FromArgb(97, 122, 164)),
                    .BottomInfoForeColor = Color.FromArgb(218, 232, 255),
                    .LauncherBg = Color.FromArgb(240, 244, 253)
            }

            ' Properties left out of this initializer keep the Skin defaults. The silver skin sets
            ' no PageSliderForeColor, so RefreshTargets gives the page slider black (defaultColor)
            ' for inactive page numbers.
            Dim silverSkin = New Theme.StyleManagement.Skin("SilverSkin", "Silber") With {
                    .MenuAndToolbarColors = New SilverSkinMenuAndToolbarColors(),
                    .WorkspaceBasesColor = Color.FromArgb(240, 241, 243),
                    .WorkspaceRenderBrush = Function(clientRectangle) New LinearGradientBrush(clientRectangle, Color.FromArgb(194, 198, 202), Color.FromArgb(194, 198, 202), LinearGradientMode.Vertical),
                    .LeftPanelBg = Color.FromArgb(220, 224, 229),
                    .LeftPanelBorderColor = Color.FromArgb(152, 154, 158),
                    .InputFieldBackColor = Color.FromArgb(247, 247, 247),
                    .PbCloseImage = My.Resources.closebutton_dark,
                    .GroupPanelTitleBrush = Function(clientRectangle) New LinearGradientBrush(clientRectangle, Color.FromArgb(201, 201, 201), Color.FromArgb(173, 173, 173), LinearGradientMode.Vertical),
                    .GroupPanelForeColor = Color.FromArgb(13, 13, 13),
                    .GroupPanelFooterBg = Color.FromArgb(212, 212, 212),
                    .ActiveTabBrush = New SolidBrush(Color.FromArgb(220, 224, 229)),
                    .HoverTabBrush = New SolidBrush(Color.FromArgb(204, 208, 212)),
                    .ShadowShadowColor = Color.FromArgb(174, 177, 182),
                    .TopShadowBgRenderBrush = Function(clientRectangle) New SolidBrush(Color.FromArgb(194, 198, 202)),
                    .BottomInfoLineTopLineBrush = New SolidBrush(Color.FromArgb(147, 154, 163)),
                    .BottomInfoLineRenderBrush = Function(clientRectangle) New LinearGradientBrush(New Point(0, 1), New Point(0, clientRectangle.Height - 1), Color.FromArgb(238, 238, 242), Color.FromArgb(238, 238, 242)),
                    .BottomInfoForeColor = Color.FromArgb(100, 100, 100),
                    .LauncherBg = Color.FromArgb(240, 240, 240)
            }

            ' List order matters only for lookups: GetStyleBySkinKey takes the first skin whose
            ' key matches.
            Styles.Add(blueSkin)
            Styles.Add(silverSkin)

            ' The lookup sits outside the Try, so a missing key would fail construction.
            ' Exceptions from the setter, including ones thrown inside RefreshTargets, are
            ' swallowed; by then _CurrentStyle is already assigned.
            Dim style = GetStyleBySkinKey("SilverSkin")
            Try
                CurrentStyle = style
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Returns the live list rather than a copy, so skins added by callers become visible to
        ''' GetStyleBySkinKey.
        ''' </summary>
        Public ReadOnly Property Styles As List(Of Skin)
            Get
                Return _Styles
            End Get
        End Property

        Public Function GetStyleBySkinKey(skinKey As String) As StyleManagement.Skin
            ' Compares keys after ToLower on both sides, so "silverskin" finds "SilverSkin". First
            ' throws InvalidOperationException when no key matches, and a Nothing key fails on
            ' ToLower.
            Return Styles.First(Function(v) v.SkinKey.ToLower() = skinKey.ToLower())
        End Function

        Public Property CurrentStyle As Skin
            Get
                ' The fallback does not store the skin, so it raises no StyleChanged and runs no
                ' RefreshTargets; each read repeats the lookup.
                If _CurrentStyle Is Nothing Then
                    Return GetStyleBySkinKey("SilverSkin")
                Else
                    Return _CurrentStyle
                End If
            End Get
            Set(value As Skin)
                ' Nothing is rejected; a caller has to pick a real skin, such as one from
                ' GetStyleBySkinKey.
                If value Is Nothing Then
                    Throw New ArgumentException("Value für Skin darf nicht nothing sein")
                End If

                ' Reference comparison, so assigning the current skin again raises no event and
                ' does not restyle. StyleChanged fires after _CurrentStyle is assigned, so
                ' handlers reading CurrentStyle get the new skin.
                If Not _CurrentStyle Is value Then
                    _CurrentStyle = value
                    ' Handlers run before RefreshTargets, so controls they inspect still show the
                    ' old skin's colors at that moment.
                    OnStyleChanged()
                    RefreshTargets()
                End If
            End Set
        End Property


        ' Oganisation der Stile
        Public Sub RefreshTargets()
            ' Without a main form nothing is restyled, but the skin stays current, so a later
            ' RefreshTargets call applies it.
            If Context.MainForm Is Nothing Then
                Exit Sub
            End If

            ' Read once so every target gets values from the same skin, even if the getter falls
            ' back to a lookup.
            Dim style = CurrentStyle

            ' Launcher
            FPWindows.Launcher.BackColor = style.LauncherBg
            ' The list and its label get the launcher background so they blend into the launcher.
            FPWindows.Launcher.LB_LastOpened.BackColor = style.LauncherBg
            FPWindows.Launcher.L_LastOpened.BackColor = style.LauncherBg

            ' MainMenu
            Context.MainForm.MS_MainMenu.Renderer = New ToolStripProfessionalRenderer(style.MenuAndToolbarColors)
            ' Each refresh builds a new renderer from the skin's color table. The tables override
            ' only the menu and tool strip gradient stops; every other color comes from the
            ' ProfessionalColorTable base.
            Context.MainForm.TS_MainStrip.Renderer = New ToolStripProfessionalRenderer(style.MenuAndToolbarColors)
            Context.MainForm.SP_DataConnect.MenuAndToolbarRenderere = New ToolStripProfessionalRenderer(style.MenuAndToolbarColors)
            Context.MainForm.SP_Database.MenuAndToolbarRenderere = New ToolStripProfessionalRenderer(style.MenuAndToolbarColors)

            ' Workspace
            Context.MainForm.SC_Pages_Workspace.BackColor = style.WorkspaceBasesColor

            ' LeftBar
            Context.MainForm.PGH_LeftBar.BackColor = style.LeftPanelBorderColor

            ' EditFormularPanel
            Context.MainForm.P_EditFormular.BackColor = style.LeftPanelBg

            ' DataConnectionPanel
            Context.MainForm.P_DataConnect.BackColor = style.LeftPanelBg
            ' A skin that leaves PbCloseImage at its default of Nothing clears the close button's
            ' image.
            Context.MainForm.PB_Close.Image = style.PbCloseImage

            ' ElementEditPanel
            Context.MainForm.TB_DTP_Format.BackColor = style.InputFieldBackColor
            Context.MainForm.NUP_Zeichenbegrenzung.BackColor = style.InputFieldBackColor

            ' Page Slider
            Context.MainForm.PS_PageSlider.PageNumberInactiveColor = style.PageSliderForeColor

            ' GroupPanels
            Context.MainForm.GP_FormularProperties.ForeColor = style.GroupPanelForeColor
            Context.MainForm.GP_NewElementAutoDetection.ForeColor = style.GroupPanelForeColor
            Context.MainForm.GP_ElementProperties.ForeColor = style.GroupPanelForeColor

            Context.MainForm.LB_newElement.BackColor = style.LeftPanelBg

            ' Shadows
            Context.MainForm.TSS_TopShadow.TopShadowColor = style.ShadowShadowColor
            ' The delegate itself is handed over, not a brush; the control calls it with its own
            ' rectangle when it paints.
            Context.MainForm.TSS_TopShadow.BackRenderBrush = style.TopShadowBgRenderBrush
            Context.MainForm.CSS_BottomInfoLine.BackRenderBrush = style.BottomInfoLineRenderBrush
            Context.MainForm.CSS_BottomInfoLine.TopLineBrush = style.BottomInfoLineTopLineBrush

            Context.MainForm.FLP_RulerInfos.ForeColor = style.BottomInfoForeColor
            Context.MainForm.l_Zoom.ForeColor = style.BottomInfoForeColor

            ' SetRibbonButtonStyle uses fixed colors that do not depend on the skin, so the ribbon
            ' buttons look the same in both skins.
            style.SetRibbonButtonStyle(Context.MainForm.RMB_AutoRecognition)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_AlignCenter)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_AlignLeft)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_AlignRight)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_CursorTool)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_Font)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_ForeColor)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_Format)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_Formularschablone)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_MergeTool)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_PrintOptions)
            style.SetRibbonButtonStyle(Context.MainForm.RMB_SeperatorTool)

            ' Invalidate(True) repaints the form and all its children, so colors and render
            ' delegates that are read while painting take effect at once.
            Context.MainForm.Invalidate(True)
        End Sub

        ''' <summary>
        ''' Begin, middle and end of the tool strip gradient share one color, as do both menu strip
        ''' stops, so both strips draw flat.
        ''' </summary>
        Private Class BlueSkinMenuAndToolbarColors
            Inherits ProfessionalColorTable
            Public Overrides ReadOnly Property ToolStripGradientBegin As Color
                Get
                    Return Color.FromArgb(207, 214, 229)
                End Get
            End Property

            Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
                Get
                    Return Color.FromArgb(207, 214, 229)
                End Get
            End Property

            Public Overrides ReadOnly Property ToolStripGradientEnd As Color
                Get
                    Return Color.FromArgb(207, 214, 229)
                End Get
            End Property

            Public Overrides ReadOnly Property MenuStripGradientBegin As Color
                Get
                    Return Color.FromArgb(214, 219, 233)
                End Get
            End Property

            Public Overrides ReadOnly Property MenuStripGradientEnd As Color
                Get
                    Return Color.FromArgb(214, 219, 233)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' All five overridden stops return the same color, so menu and tool strips share one flat
        ''' fill.
        ''' </summary>
        Private Class SilverSkinMenuAndToolbarColors
            Inherits ProfessionalColorTable
            Public Overrides ReadOnly Property ToolStripGradientBegin As Color
                Get
                    Return Color.FromArgb(238, 238, 242)
                End Get
            End Property

            Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
                Get
                    Return Color.FromArgb(238, 238, 242)
                End Get
            End Property

            Public Overrides ReadOnly Property ToolStripGradientEnd As Color
                Get
                    Return Color.FromArgb(238, 238, 242)
                End Get
            End Property

            Public Overrides ReadOnly Property MenuStripGradientBegin As Color
                Get
                    Return Color.FromArgb(238, 238, 242)
                End Get
            End Property

            Public Overrides ReadOnly Property MenuStripGradientEnd As Color
                Get
                    Return Color.FromArgb(238, 238, 242)
                End Get
            End Property
        End Class


        ''' <summary>
        ''' Holds a skin's colors, brushes and brush factories, and draws owner-drawn items with the
        ''' shared highlight look.
        ''' </summary>
        Public Class Skin
            Private ReadOnly _Name As String
            Private ReadOnly _SkinKey As String
            Private ReadOnly defaultColor As Color = Color.Black
            ''' <summary>
            ''' Initializers run in declaration order, so defaultColor must stay above this brush,
            ''' and both above the property defaults that use them.
            ''' </summary>
            Private ReadOnly defaultBrush As New SolidBrush(defaultColor)
            ''' <summary>
            ''' Returns the same shared black brush on every call instead of creating one, so all
            ''' unset render delegates of a skin paint with that one instance.
            ''' </summary>
            Private ReadOnly defaultRenderBrush As New Func(Of Rectangle, Brush)(Function(clientRectangle) defaultBrush)

            Public ReadOnly Property Name As String
                Get
                    Return _Name
                End Get
            End Property

            Public ReadOnly Property SkinKey As String
                Get
                    Return _SkinKey
                End Get
            End Property


            ' Menüeigenschaften Farben

            Public Property MenuAndToolbarColors As New ProfessionalColorTable

            Public Property WorkspaceBasesColor As Color = defaultColor
            Public Property WorkspaceRenderBrush As Func(Of Rectangle, Brush) = defaultRenderBrush

            Public Property PageSliderForeColor As Color = defaultColor

            ' Halten Informationen über Farben und Formatierungen der zuweisbaren Eigenschaften von Elemtenten
            Public Property InputFieldBackColor As Color = Color.White
            Public Property LeftPanelBg As Color = defaultColor
            Public Property LeftPanelBorderColor As Color = defaultColor
            Public Property PbCloseImage As System.Drawing.Image = Nothing
            Public Property GroupPanelForeColor As Color = defaultColor
            Public Property GroupPanelTitleBrush As Func(Of Rectangle, Brush) = defaultRenderBrush
            Public Property GroupPanelFooterBg As Color = defaultColor
            ''' <summary>
            ''' Holds one brush instance that every user of the property shares, unlike the Func
            ''' properties, which build a brush per call.
            ''' </summary>
            Public Property ActiveTabBrush As Brush = defaultBrush
            Public Property HoverTabBrush As Brush = defaultBrush
            Public Property ShadowShadowColor As Color = defaultColor
            Public Property TopShadowBgRenderBrush As Func(Of Rectangle, Brush) = defaultRenderBrush
            Public Property BottomInfoLineRenderBrush As Func(Of Rectangle, Brush) = defaultRenderBrush
            Public Property BottomInfoLineTopLineBrush As Brush = defaultBrush
            Public Property BottomInfoForeColor As Color = defaultColor

            Public Property LauncherBg As Color = defaultColor

            Sub New(skinKey As String, name As String)
                ' Only the display name is tested: a name such as "42" throws, while the key is
                ' not checked. The parsed number is discarded.
                If (Double.TryParse(name, New Double)) Then
                    Throw New ArgumentException("Der SkinKey darf aus Kompatibilitätsgründen nicht rein nummerisch sein")
                End If

                _Name = name
                _SkinKey = skinKey
            End Sub


            ''' <summary>
            ''' Returns the display name, so a control listing Skin objects shows "Blau" or
            ''' "Silber".
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Name
            End Function

            ' Schaltflächen am Ribbonbar
            Public Sub SetRibbonButtonStyle(button As Gui.Controls.RibbonMenuButton)

                ' Hover and press colors are fixed here and are the same for every skin.
                With button
                    .ColorOn = Color.FromArgb(250, 219, 108)
                    .ColorOnStroke = Color.FromArgb(238, 205, 79)
                    .ColorPress = Color.FromArgb(255, 209, 82)
                    .ColorPressStroke = Color.FromArgb(194, 148, 60)
                End With
            End Sub

            ' Zeichnet einen einheitlichen Markierungsmodus für Elemente in ComboBoxen/Listen
            Public Sub DrawStyledItem(e As DrawItemEventArgs, text As String, defaultBackColor As Color, foreColor As Color, Optional alternateBounds As Rectangle = Nothing)

                ' Focused or selected items are highlighted, except in the edit part of a closed
                ' combo box. For example, a selected entry in the open dropdown gets the
                ' highlight, but the same entry shown in the closed box gets the plain background.
                If ((e.State And DrawItemState.Focus) = DrawItemState.Focus _
                    OrElse (e.State And DrawItemState.Selected) = DrawItemState.Selected) _
                    AndAlso Not (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then

                    Dim targetBounds = e.Bounds
                    ' The optional parameter defaults to an empty Rectangle, so passing
                    ' Rectangle.Empty also falls back to e.Bounds.
                    If Not alternateBounds = Nothing Then
                        targetBounds = alternateBounds
                    End If

                    ' Rand um das aktivierte Item
                    Dim borderColor = Color.FromArgb(229, 195, 101)
                    ' Hintergrund des Aktivierten
                    Dim bgColorBrush As Brush = New SolidBrush(Color.FromArgb(255, 236, 181))
                    Dim bgHighlightBrush As Brush = New SolidBrush(Color.FromArgb(255, 236, 181))
                    ' Both paths come from the same bounds, the second with the extra flag. The
                    ' border is drawn on the first path after both fills so it stays on top.
                    Dim bgColorBrushPath = RoudedRectanglePath(targetBounds, 1)
                    Dim bgHightlightBrush = RoudedRectanglePath(targetBounds, 1, True)

                    Dim borderPen As New Pen(borderColor)

                    With e.Graphics
                        .FillPath(bgColorBrush, bgColorBrushPath)
                        .FillPath(bgHighlightBrush, bgHightlightBrush)
                        .DrawPath(borderPen, bgColorBrushPath)
                    End With

                    ' The pen, brushes and paths are created fresh for each highlighted item and
                    ' released once it is drawn.
                    borderPen.Dispose()
                    bgColorBrush.Dispose()
                    bgHighlightBrush.Dispose()
                    bgColorBrushPath.Dispose()
                    bgHightlightBrush.Dispose()
                Else

                    ' The plain case fills with the caller's color and draws the focus rectangle
                    ' only when the item has focus and NoFocusRect is not set.
                    Using defaultBackBrush As New SolidBrush(defaultBackColor)
                        e.Graphics.FillRectangle(defaultBackBrush, e.Bounds)
                    End Using

                    If (e.State And DrawItemState.Focus) = DrawItemState.Focus AndAlso (e.State And DrawItemState.NoFocusRect) <> DrawItemState.NoFocusRect Then
                        e.DrawFocusRectangle()
                    End If
                End If

                ' Text is drawn in both branches and is always positioned from e.Bounds, even when
                ' alternateBounds was given. The "/" yields a Double that is rounded to Integer:
                ' height 21 and font height 14 give 3.5, which rounds to a Y offset of 4.
                TextRenderer.DrawText(e.Graphics, text, e.Font, New Point(e.Bounds.Left, e.Bounds.Top + (e.Bounds.Height - e.Font.Height) / 2), foreColor)
            End Sub

            ' Zeichnet einen einheitlichen Markierungsmodus für Elemente in ComboBoxen/Listen
            Public Sub DrawStyledNewElementItem(e As DrawItemEventArgs, item As MainWorkspaceForm.SelControlToolboxEntry, selected As Boolean)

                ' A text indent of 26 pixels at 100% scaling; at a scale factor of 1.5 it becomes
                ' 39.
                Dim scaledSpacingLeftTextOnly As Integer = Convert.ToInt32(26 * SystemUtils.WindowsScaleFactor.X)
                ' A 16x20 icon slot two pixels from the left edge, passed through Multiply with
                ' the same scale factor as the text indent.
                Dim scaledIconPosition = New RectangleF(2, 0, 16, 20).Multiply(SystemUtils.WindowsScaleFactor)
                ' Static locals in an instance method exist once per Skin instance, so this brush
                ' and pen are created once, reused for every item and never disposed. Their colors
                ' do not depend on the skin.
                Static selectedBackBrush = New SolidBrush(Color.FromArgb(255, 216, 108))
                Static selectedBorderPen = New Pen(Color.FromArgb(234, 193, 102))
                With e.Graphics
                    If selected Then
                        .FillRectangle(selectedBackBrush, e.Bounds)
                        .DrawRectangle(selectedBorderPen, New Rectangle(e.Bounds.Left, e.Bounds.Top, e.Bounds.Width - 1, e.Bounds.Height - 1))
                    Else
                        ' Unselected rows use LeftPanelBg, the same color RefreshTargets gives
                        ' LB_newElement, so the rows blend into the list.
                        Using bfs = New SolidBrush(LeftPanelBg)
                            .FillRectangle(bfs, e.Bounds)
                        End Using
                    End If
                End With

                ' The title is always black, starts after the icon slot and is centered vertically
                ' in the row.
                TextRenderer.DrawText(e.Graphics, item.Title, e.Font, Rectangle.FromLTRB(e.Bounds.Left + scaledSpacingLeftTextOnly, e.Bounds.Top, e.Bounds.Right, e.Bounds.Bottom), Color.Black, TextFormatFlags.VerticalCenter)

                Dim iconPosition = New RectangleF(PointF.Empty, item.Icon.Size).Multiply(SystemUtils.WindowsScaleFactor)
                ' Centers the scaled icon inside the slot. At scale 1, a 16x16 icon in the 16x20
                ' slot lands at Left+2, Top+2, and the Point conversion rounds fractional offsets.
                iconPosition.Location = New Point(e.Bounds.Left + scaledIconPosition.Left + (scaledIconPosition.Width - iconPosition.Width) / 2, e.Bounds.Top + scaledIconPosition.Top + (scaledIconPosition.Height - iconPosition.Height) / 2)

                e.Graphics.DrawImage(item.Icon, iconPosition)
            End Sub
        End Class

        ''' <summary>
        ''' Raised only when the setter stores a different skin, never when the getter falls back to
        ''' the silver skin.
        ''' </summary>
        Public Event StyleChanged As EventHandler

        Protected Sub OnStyleChanged()
            RaiseEvent StyleChanged(Me, New EventArgs())
        End Sub


        ''' <summary>
        ''' A DrawItem handler for owner-drawn combo boxes: the sender is cast to ComboBox, so any
        ''' other control type throws InvalidCastException. It draws through CurrentStyle at paint
        ''' time, so a skin switch applies on the next repaint.
        ''' </summary>
        Public Sub CB_X_DrawItem(sender As Object, e As DrawItemEventArgs)
            ' Disabled items draw DimGray text on a light gray background; otherwise the control's
            ' own colors are used.
            Dim foreColor As Color = If((e.State And DrawItemState.Disabled) <> DrawItemState.None, Color.DimGray, DirectCast(sender, Control).ForeColor)
            Dim backColor As Color = If((e.State And DrawItemState.Disabled) <> DrawItemState.None, Color.FromArgb(240, 240, 240), DirectCast(sender, Control).BackColor)
            ' An Index of -1 means there is no item to draw, and in that case nothing at all is
            ' painted.
            If e.Index >= 0 Then
                CurrentStyle.DrawStyledItem(e, DirectCast(sender, ComboBox).Items(e.Index).ToString, backColor, foreColor)
            End If
        End Sub
    End Class
End Namespace
