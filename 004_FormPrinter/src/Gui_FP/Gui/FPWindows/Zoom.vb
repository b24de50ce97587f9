' Lets the user pick a zoom factor from fixed presets, a factor taken from the window, or a custom
' percentage. Every input ends in the ZoomFactor setter. The setter clamps the value to
' Context.ZoomRange, copies it into the percent box and checks the matching radio button. Those
' updates raise the controls' change events, which call the setter again, and its equality check
' ends that loop. Accept closes with DialogResult.OK, while Cancel only closes.
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.FPWindows
Public Class Zoom

    Public Property WindowZoomFactor As Single
        Get
            Return _WindowZoomFactor
        End Get
        Set
            If Value = WindowZoomFactor Then Return
            _WindowZoomFactor = Value
            ' The zoom follows a new window factor only while that option is selected.
            If RB_WindowZoomFactor.Checked Then ZoomFactor = Value
        End Set
    End Property

    Private _ZoomFactor As Single = -1
    Public Property ZoomFactor As Single
        Get
            Return _ZoomFactor
        End Get
        Set
            ' Returning early on an equal value stops the event feedback loop, and sets made
            ' before the constructor finishes are ignored.
            If Value = _ZoomFactor OrElse Not componentsInitialized Then Return
            Value = AssureValueInRange(Value, Context.ZoomRange)
            _ZoomFactor = Value
            ' This raises ValueChanged, which calls the setter again with the rounded percent, so
            ' 0.755 ends as 0.76.
            NUP_Custom.Value = CDec(Math.Round(Value * 100))

            Dim rb As RadioButton
            ' Values must match exactly, and presets are tested first, so a window factor of 1
            ' checks RB_100.
            Select Case Value
                Case 3
                    rb = RB_300
                Case 2
                    rb = RB_200
                Case 1
                    rb = RB_100
                Case 0.75
                    rb = RB_75
                Case 0.5
                    rb = RB_50
                Case WindowZoomFactor
                    rb = RB_WindowZoomFactor
                Case Else
                    rb = RB_Custom
            End Select
            rb.Checked = True
            rb.Select()
        End Set
    End Property

    Private _WindowZoomFactor As Single

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem Aufruf InitializeComponent() hinzu.
        NUP_Custom.Minimum = Context.ZoomRange.LowerBound * 100
        NUP_Custom.Maximum = Context.ZoomRange.UpperBound * 100
        componentsInitialized = True
        ' _ZoomFactor starts at -1, so this first set to 1 is not skipped by the equality check.
        ZoomFactor = 1

    End Sub

    Private componentsInitialized As Boolean = False

    Private Sub B_Accept_Click(sender As Object, e As EventArgs) Handles B_Accept.Click
        ' Taking focus away from the numeric box commits a value that is still being typed.
        B_Accept.Focus()
        DialogResult = DialogResult.OK
        Close()
    End Sub
    Private Sub B_Cancel_Click(sender As Object, e As EventArgs) Handles B_Cancel.Click
        Close()
    End Sub

    Private Sub RB_X_CheckedChanged(sender As Object, e As EventArgs) _
        Handles RB_50.CheckedChanged, RB_75.CheckedChanged, RB_100.CheckedChanged, RB_200.CheckedChanged, RB_300.CheckedChanged, RB_WindowZoomFactor.CheckedChanged
        Dim b = TryCast(sender, RadioButton)
        ' Unchecking a button also raises the event, so only the newly checked button acts.
        If b Is Nothing OrElse Not b.Checked Then Return
        Dim newZoomFactor = 1.0F
        If sender Is RB_300 Then
            newZoomFactor = 3
        ElseIf sender Is RB_200 Then
            newZoomFactor = 2
        ElseIf sender Is RB_100 Then
            newZoomFactor = 1
        ElseIf sender Is RB_75 Then
            newZoomFactor = 0.75
        ElseIf sender Is RB_50 Then
            newZoomFactor = 0.5
        ElseIf sender Is RB_WindowZoomFactor Then
            newZoomFactor = WindowZoomFactor
        Else
            ' Only RB_Custom reaches this branch, through its own handler.
            newZoomFactor = CSng(NUP_Custom.Value / 100)
        End If
        ZoomFactor = newZoomFactor
    End Sub

    Private Sub RB_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Custom.CheckedChanged
        RB_X_CheckedChanged(sender, e)
        If RB_Custom.Checked Then
            NUP_Custom.Select()
        End If
    End Sub

    Private Sub NUP_Custom_ValueChanged(sender As Object, e As EventArgs) Handles NUP_Custom.ValueChanged
        ' A value of 150 percent becomes 1.5.
        ZoomFactor = CSng(NUP_Custom.Value / 100)
    End Sub

    Private Sub NUP_CustomTextChanged(sender As Object, e As EventArgs) Handles NUP_Custom.TextChanged
        'It doesn't have to be really focused in the first time
        'but it will be, and without this if the checkbox is checked it causes an exception
        If NUP_Custom.Focused Then
            ' Text updates made by the setter while another control has focus leave the chosen
            ' button alone.
            RB_Custom.Checked = True
        End If
    End Sub

End Class
End Namespace
