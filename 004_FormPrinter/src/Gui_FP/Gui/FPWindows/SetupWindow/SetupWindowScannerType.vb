' Declares the designer half of a setup window page built on SetupWindowBase: the child controls
' it holds, the container for designer components, and how both are released. Most controls are
' declared in repeated sets of a SelectablePanel, a Panel, a PictureBox and a Label, and four
' ImageRadioButtonGroup fields sit beside them. Dispose frees the components container before
' handing off to the base class.
Namespace Gui_FP.Gui.FPWindows.SetupWindow
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupWindowScannerType
    Inherits SetupWindowBase

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs when releasing the components
        ' container throws, so the base class always gets to clean up its own resources.
        Try
            ' Components are released only on an explicit Dispose call, where disposing is True;
            ' when disposing is False, no managed objects are touched here. The Nothing check
            ' covers a form whose designer never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field lets methods bind to the control's events through Handles clauses, and
    ''' assigning another instance to the field moves those bindings to the new control. Friend
    ''' access makes the controls reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents T3_P_TopRightH As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents PictureBox17 As System.Windows.Forms.PictureBox
    Friend WithEvents T3_P_TopLeftH As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents PictureBox18 As System.Windows.Forms.PictureBox
    Friend WithEvents T3_P_TopRightV As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents T3_P_TopLeftV As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents T3_P_BottomRightV As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents T3_P_BottomLeftV As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    ''' <summary>
    ''' T2_P_Orientations is a plain Panel, unlike the SelectablePanel fields around it, so it is
    ''' typed without the SelectablePanel behaviour.
    ''' </summary>
    Friend WithEvents T2_P_Orientations As System.Windows.Forms.Panel
    Friend WithEvents T2_P_AlignCenter As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel33 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel1 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel3 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel34 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel2 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel40 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox35 As System.Windows.Forms.PictureBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel20 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel41 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox36 As System.Windows.Forms.PictureBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel22 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel42 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox37 As System.Windows.Forms.PictureBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel21 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel46 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox41 As System.Windows.Forms.PictureBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel26 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel47 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox42 As System.Windows.Forms.PictureBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel28 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel48 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox43 As System.Windows.Forms.PictureBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel27 As FormPrinter.Gui_FP.Gui.Controls.SelectablePanel
    Friend WithEvents Panel52 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox47 As System.Windows.Forms.PictureBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    ''' <summary>
    ''' Label24 is declared on its own, outside the panel, picture and label sets above it.
    ''' </summary>
    Friend WithEvents Label24 As System.Windows.Forms.Label

    ''' <summary>
    ''' These four groups are ordinary Private fields without WithEvents, so Handles clauses cannot
    ''' bind to their events and any handlers must be attached with AddHandler. Each one stays
    ''' Nothing until an instance is assigned to it.
    ''' </summary>
    Private T1_TypeGroup As ImageRadioButtonGroup
    Private T2_Orientation As ImageRadioButtonGroup
    Private T2_Align As ImageRadioButtonGroup
    Private T3_Align As ImageRadioButtonGroup
End Class
End Namespace
