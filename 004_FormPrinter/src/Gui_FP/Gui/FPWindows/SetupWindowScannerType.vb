' Declares the child controls, three SetupPage pages and four image radio-button groups of a
' designer-generated partial form class derived from SetupWindowBase. Nothing here assigns these
' fields, so each one holds Nothing until it is assigned.
Option Strict On
Imports System.Drawing.Text
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.SetupWindow
Imports log4net
Imports FormPrinter.Scanner_FP.Commands
Imports FormPrinter.Scanner_FP.Parameters

Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SetupWindowScannerType
    Inherits SetupWindowBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class handle these controls' events through Handles clauses.
    ''' Assigning a new object to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents PictureBox42 As System.Windows.Forms.PictureBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel28 As Controls.SelectablePanel
    Friend WithEvents Panel48 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox43 As System.Windows.Forms.PictureBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents SelectablePanel27 As Controls.SelectablePanel
    Friend WithEvents Panel52 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox47 As System.Windows.Forms.PictureBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents SP_Type As Controls.SetupPage
    Friend WithEvents SP_FeedSheetScannerAlign As Controls.SetupPage
    Friend WithEvents SP_DeskScannerAlignVertical As Controls.SetupPage

    ''' <summary>
    ''' These groups are declared without WithEvents, so Handles clauses cannot bind their events
    ''' and AddHandler is needed instead.
    ''' </summary>
    Private _t1TypeGroup As ImageRadioButtonGroup
    Private _t2Orientation As ImageRadioButtonGroup
    Private _t2Align As ImageRadioButtonGroup
    Private _t3Align As ImageRadioButtonGroup

End Class
End Namespace
