' Groups several container controls into a single-choice picker that behaves like radio buttons,
' and shrinks sketch images to thumbnail size. Each member's events, and those of all its nested
' children, are wired so that hovering, clicking or pressing Space anywhere on a member acts on
' that member. Selection and hover are kept as state in the group, and each change to either
' repaints all members at once. Focus changes repaint only the focused member's own background.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.Utils
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.ExceptionHandling
Imports FormPrinter.App.Common.ExeptionHandling
Imports FormPrinter.App.Common.Scan
Imports FormPrinter.App.Common.Utils.Settings
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Core.Rendering
Imports FormPrinter.Gui_FP.Gui.Controls.myProgressBar.FormPrinter.Gui_FP.Gui.Controls.myProgressBar
Imports FormPrinter.Gui_FP.Gui.Theme.SyroRelTheme
Imports FormPrinter.App.Core.Rendering.OutputTasks
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Common.Scan.Device
Imports FormPrinter.App.Common.Scan.Device.WIA
Namespace Gui_FP.Gui.FPWindows.SetupWindow
Partial Public Class SetupWindowScannerType
    Inherits SetupWindowBase

#Region "HELPER CLASSES"

    ''' <summary>
    ''' Helpers to group radio buttons
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ImageRadioButtonGroup
        ''' <summary>
        ''' Members in the order given to the constructor; SelectedIndex is a position in this list.
        ''' </summary>
        Private ReadOnly _members As IList(Of Control)
        Private _selectedIndex As Integer
        Private _HoverMember As Control

        Private ReadOnly defaultBg As Color
        Private ReadOnly hoverBg As Color
        Private ReadOnly selectionBg As Color
        Private ReadOnly focusBorder As Color
        Private ReadOnly noFocusBorder As Color

        Public Sub New(ByVal ParamArray memberGroup() As Control)
            ' -1 stands for no selection, and SelectedMember then returns Nothing.
            _selectedIndex = -1
            _HoverMember = Nothing
            defaultBg = Color.White
            hoverBg = Color.FromArgb(255, 211, 166)
            selectionBg = Color.FromArgb(255, 161, 66)
            focusBorder = Color.LightGray
            noFocusBorder = Color.White

            _members = memberGroup
            For Each c In memberGroup
                InitControl(c)
            Next
        End Sub

#Region "Properties"

        Public ReadOnly Property Members As IList(Of Control)
            Get
                Return _members
            End Get
        End Property

        Public Property SelectedMember As Control
            Get
                If SelectedIndex = -1 Then
                    Return Nothing
                Else
                    Return Members(SelectedIndex)
                End If

            End Get
            Set(ByVal value As Control)
                ' IndexOf gives -1 for Nothing or for a control outside the group, so assigning
                ' either clears the selection.
                SelectedIndex = Members.IndexOf(value)
            End Set
        End Property

        Private Property HoverMember As Control
            Get
                Return _HoverMember
            End Get
            Set(ByVal value As Control)
                ' Repaints only on a real change, so repeated MouseEnter events from nested
                ' children cause no extra work.
                If value IsNot _HoverMember Then
                    _HoverMember = value
                    UpdateBackColors()
                End If
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(ByVal value As Integer)
                If value <> _selectedIndex Then
                    _selectedIndex = value
                    UpdateBackColors()
                End If
            End Set
        End Property

#End Region

        Private Sub InitControl(ByVal c As Control)
            c.TabStop = True

            AddHandler c.GotFocus, Sub() UpdateFocusStyle(c)
            AddHandler c.LostFocus, Sub() UpdateFocusStyle(c)

            ' Hover, click and key handlers go onto the member and all its descendants. Focus
            ' handlers go only onto the member itself, which is the only control set to TabStop
            ' here.
            AddControlEventsRec(c, c)
        End Sub

        Private Sub AddControlEventsRec(ByVal c As Control, ByVal base As Control)
            AddHandler c.MouseEnter, Sub() HoverMember = base
            AddHandler c.MouseLeave, Sub()
                                         ' Moving the cursor from a member onto one of its
                                         ' children raises MouseLeave on the member. This hit test
                                         ' keeps the hover while the pointer is still inside the
                                         ' member's client rectangle. MousePosition is in screen
                                         ' coordinates, hence PointToClient.
                                         If Not c.ClientRectangle.Contains(c.PointToClient(MousePosition)) Then _
                                            HoverMember = Nothing
                                     End Sub
            ' base is always the top-level member, so a click on a nested picture or label selects
            ' the whole member.
            AddHandler c.Click, Sub() SelectedMember = base
            AddHandler c.KeyDown, Sub(sender, e)
                                      If e.KeyCode = Keys.Space Then _
                                          SelectedMember = base
                                  End Sub
            For Each cc As Control In c.Controls
                AddControlEventsRec(cc, base)
            Next
        End Sub

        Private Sub UpdateBackColors()
            For Each c As Control In Members
                ' Selection outranks hover: a member that is both hovered and selected keeps the
                ' selection colour.
                If SelectedMember Is c Then
                    SetBackColor(c, selectionBg)
                ElseIf HoverMember Is c Then
                    SetBackColor(c, hoverBg)
                Else
                    SetBackColor(c, defaultBg)
                End If
            Next
        End Sub

        Private Shared Sub SetBackColor(ByVal c As Control, ByVal bg As Color)
            ' The fill colour goes to the first child control, so every member must contain at
            ' least one child or this throws.
            c.Controls(0).BackColor = bg
        End Sub

        Private Shared Sub SetBorderColor(ByVal c As Control, ByVal bg As Color)
            ' The member's own BackColor serves as the focus frame, separate from the fill on its
            ' child.
            c.BackColor = bg
        End Sub

        Private Sub UpdateFocusStyle(ByVal c As Control)
            If c.Focused Then
                SetBorderColor(c, focusBorder)
            Else
                SetBorderColor(c, noFocusBorder)
            End If
        End Sub
    End Class

#End Region

    Private Shared Function ResizeSkatch(ByVal img As Image) As Image
        Dim maxSkatchSize As Size = New Size(106, 73)

        Try
            ' Wider-than-tall sketches get a 106x73 box, and portrait or square ones get the
            ' swapped 73x106 box. For example, a 600x800 image is zoomed toward 73x106.
            If img.Width > img.Height Then
                Return img.Zoom(maxSkatchSize)
            Else
                Return img.Zoom(New Size(maxSkatchSize.Height, maxSkatchSize.Width))
            End If
        Catch ex As Exception
            ' Any failure while zooming falls back to the unscaled original image.
            Return img
        End Try
    End Function

End Class
End Namespace
