' A modal form built in code that copies the print settings of one FormularProject into its
' controls on construction and writes them back from the OK button's Click handler. That handler
' runs before the dialog returns. Offsets are held in the formular in hundredths of an inch and
' shown in millimetres, using the Context conversion helpers in both directions. Cancel closes the
' form without writing anything.
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel

Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Die Druckoptionen des geöffneten Formulars: Schablone mitdrucken, ab hartem Rand drucken, Seite
''' gedreht drucken, Kompatibilität, Verschiebung und Anzahl der Kopien. OK übernimmt alle Werte in
''' einem Rückgängig-Schritt "Druckoptionen".
''' </summary>
Public Class Druckoptionen
    Inherits Form

    Private ReadOnly CB_PrintWithSchablone As New CheckBox With {.Text = "Formularschablone mitdrucken", .AutoSize = True}
    Private ReadOnly CB_PrintFromHardMargin As New CheckBox With {.Text = "Ab dem harten Rand des Druckers drucken", .AutoSize = True}
    Private ReadOnly CB_PrintFlippedPage As New CheckBox With {.Text = "Seiten um 180° gedreht drucken", .AutoSize = True}
    Private ReadOnly CB_PrintWithoutCompatible As New CheckBox With {.Text = "Ohne Kompatibilität zu FormPrinter 2.0 drucken", .AutoSize = True}
    Private ReadOnly CB_Translate As New CheckBox With {.Text = "Ausdruck verschieben (mm):", .AutoSize = True}
    ''' <summary>
    ''' A range of ±100 mm with one decimal place gives the limits that ClampToRange applies when
    ''' values are loaded.
    ''' </summary>
    Private ReadOnly NUD_TranslateX As New NumericUpDown With {.Minimum = -100, .Maximum = 100, .DecimalPlaces = 1, .Increment = 0.5D, .Width = 70}
    Private ReadOnly NUD_TranslateY As New NumericUpDown With {.Minimum = -100, .Maximum = 100, .DecimalPlaces = 1, .Increment = 0.5D, .Width = 70}
    Private ReadOnly NUD_CopyCount As New NumericUpDown With {.Minimum = 1, .Maximum = 999, .Width = 70}
    Private ReadOnly B_Ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Private ReadOnly B_Abbrechen As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel}

    Private ReadOnly formular As FormularProject

    ''' <summary>
    ''' Uses the form currently open in Context; with none open, the other constructor throws
    ''' ArgumentNullException.
    ''' </summary>
    Public Sub New()
        Me.New(Context.Formular)
    End Sub

    Public Sub New(formular As FormularProject)
        If formular Is Nothing Then Throw New ArgumentNullException(NameOf(formular))
        Me.formular = formular
        InitializeComponent()
        LoadFromFormular()
    End Sub

    Private Sub InitializeComponent()
        Text = "Druckoptionen"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        AcceptButton = B_Ok
        CancelButton = B_Abbrechen

        Dim layout As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(10), .Dock = DockStyle.Fill}
        Dim translateLine As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        translateLine.Controls.AddRange({CB_Translate, New Label With {.Text = "X", .AutoSize = True, .Anchor = AnchorStyles.Left}, NUD_TranslateX,
                                         New Label With {.Text = "Y", .AutoSize = True, .Anchor = AnchorStyles.Left}, NUD_TranslateY})
        Dim copyLine As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        copyLine.Controls.AddRange({New Label With {.Text = "Anzahl der Kopien:", .AutoSize = True, .Anchor = AnchorStyles.Left}, NUD_CopyCount})
        Dim buttonLine As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False, .Anchor = AnchorStyles.Right}
        buttonLine.Controls.AddRange({B_Ok, B_Abbrechen})
        layout.Controls.AddRange({CB_PrintWithSchablone, CB_PrintFromHardMargin, CB_PrintFlippedPage, CB_PrintWithoutCompatible, translateLine, copyLine, buttonLine})
        Controls.Add(layout)

        AddHandler CB_Translate.CheckedChanged, Sub() UpdateTranslateEnabled()
        AddHandler B_Ok.Click, Sub() StoreToFormular()
    End Sub

    Private Sub UpdateTranslateEnabled()
        NUD_TranslateX.Enabled = CB_Translate.Checked
        NUD_TranslateY.Enabled = CB_Translate.Checked
    End Sub

    Private Sub LoadFromFormular()
        CB_PrintWithSchablone.Checked = formular.Flags(FormularProject.FormularProjectFlags.PrintWithSchablone)
        CB_PrintFromHardMargin.Checked = formular.Flags(FormularProject.FormularProjectFlags.PrintFromHardMargin)
        CB_PrintFlippedPage.Checked = formular.Flags(FormularProject.FormularProjectFlags.PrintFlippedPage)
        CB_PrintWithoutCompatible.Checked = formular.Flags(FormularProject.FormularProjectFlags.PrintWithoutCompatible)
        CB_Translate.Checked = formular.TranslateForm.EnableTranslate
        NUD_TranslateX.Value = ClampToRange(NUD_TranslateX, Context.ConvertInch100ToMm(formular.TranslateForm.TranslateForm.X))
        NUD_TranslateY.Value = ClampToRange(NUD_TranslateY, Context.ConvertInch100ToMm(formular.TranslateForm.TranslateForm.Y))
        NUD_CopyCount.Value = ClampToRange(NUD_CopyCount, formular.PrintCopyCount)
        ' This call is needed because CheckedChanged fires only on a change. When translation is
        ' stored as off, Checked stays False, the handler never runs, and the fields would
        ' otherwise stay enabled.
        UpdateTranslateEnabled()
    End Sub

    ''' <summary>
    ''' Rounds to the box's decimal places, then clamps into Minimum..Maximum so that setting Value
    ''' cannot throw. For example, 127.34 gives 100.0, -3.26 gives -3.3, and a copy count of 0 gives
    ''' 1.
    ''' </summary>
    Private Shared Function ClampToRange(box As NumericUpDown, value As Single) As Decimal
        Return Math.Min(box.Maximum, Math.Max(box.Minimum, CDec(Math.Round(value, box.DecimalPlaces))))
    End Function

    ''' <summary>
    ''' Only real changes reach the formular; they form one undo step.
    ''' </summary>
    Private Sub StoreToFormular()
        ' Closing in Finally means an exception from a setter cannot leave the undo container open
        ' for later edits.
        formular.UndoRedoManager.OpenUndoContainer("Druckoptionen")
        Try
            formular.Flags(FormularProject.FormularProjectFlags.PrintWithSchablone) = CB_PrintWithSchablone.Checked
            formular.Flags(FormularProject.FormularProjectFlags.PrintFromHardMargin) = CB_PrintFromHardMargin.Checked
            formular.Flags(FormularProject.FormularProjectFlags.PrintFlippedPage) = CB_PrintFlippedPage.Checked
            formular.Flags(FormularProject.FormularProjectFlags.PrintWithoutCompatible) = CB_PrintWithoutCompatible.Checked
            ' With translation off, the stored vector is reset to empty, so numbers left in the
            ' disabled fields are dropped.
            Dim vector = If(CB_Translate.Checked,
                            New UPointF(Context.ConvertMmToInch100(NUD_TranslateX.Value), Context.ConvertMmToInch100(NUD_TranslateY.Value)),
                            UPointF.Empty)
            formular.TranslateForm = New FormularProject.TranslateFormClass(CB_Translate.Checked, vector)
            formular.PrintCopyCount = CInt(NUD_CopyCount.Value)
        Finally
            formular.UndoRedoManager.CloseUndoContainer()
        End Try
    End Sub

End Class
End Namespace
