Imports System.Threading
Imports FormPrinter.App.Core
Imports FormPrinter.Gui_FP.Gui.SelControls

Namespace Gui_FP.Gui.FPWindows.MainForm
    Partial Public NotInheritable Class MainWorkspaceForm

        ''' <summary>
        ''' Sucht auf der Formularschablone der aktuellen Seite nach Linien, Rechtecken/Kästchen und
        ''' Kontrollkästchen (AutoRecognition über ImgAnalyse) und erzeugt dafür Textfelder und
        ''' Kontrollkästchen mit der zuletzt gewählten Schrift und Farbe. Läuft im Hintergrund-Thread;
        ''' die Controls werden auf dem Thread des Fensters erzeugt.
        ''' Rückgabe: Anzahl der wegen Überschneidung verworfenen Elemente.
        ''' Bei Speichermangel wird die Analyse einmal neu gestartet (RecognitionRestartException mit
        ''' dem Ergebnis des Neustarts); ein Abbruch über tokenSource ergibt AnalyseCancelledException.
        ''' </summary>
        Private Function RecognizeFields(resolution As Object,
                                         bounds As RectangleF,
                                         ByRef rectTBs As HashSet(Of SelectableControlBase),
                                         ByRef lineTBs As HashSet(Of SelectableControlBase),
                                         ByRef checkBoxes As HashSet(Of SelectableControlBase),
                                         tokenSource As CancellationTokenSource,
                                         fieldsDetected As Action(Of Integer)) As Integer
            Dim page = AWS_Main.SelectedPage
            rectTBs = New HashSet(Of SelectableControlBase)
            lineTBs = New HashSet(Of SelectableControlBase)
            checkBoxes = New HashSet(Of SelectableControlBase)
            ' Ohne Bildinhalt gibt es nichts zu erkennen
            If page Is Nothing OrElse page.BackgroundImage Is Nothing OrElse bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return 0

            Dim restartCause As Exception = Nothing
            For attempt = 1 To 2
                Try
                    Dim foundLines As IEnumerable(Of SelectableControlBase) = Nothing
                    Dim foundRects As IEnumerable(Of SelectableControlBase) = Nothing
                    Dim foundCheckBoxes As IEnumerable(Of SelectableControlBase) = Nothing
                    Dim result = AutoRecognition.AutoRecognition.RecognizedElements(page,
                                                                                    Context.Formular.LastSettedFont,
                                                                                    Context.Formular.LastSettedColor,
                                                                                    Me,
                                                                                    foundLines, foundRects, foundCheckBoxes,
                                                                                    tokenSource.Token)
                    rectTBs = New HashSet(Of SelectableControlBase)(foundRects)
                    lineTBs = New HashSet(Of SelectableControlBase)(foundLines)
                    checkBoxes = New HashSet(Of SelectableControlBase)(foundCheckBoxes)
                    If fieldsDetected IsNot Nothing Then fieldsDetected(rectTBs.Count + lineTBs.Count + checkBoxes.Count)
                    If restartCause IsNot Nothing Then Throw New RecognitionRestartException(result, rectTBs, lineTBs, checkBoxes, restartCause)
                    Return result
                Catch ex As OperationCanceledException
                    Throw New AnalyseCancelledException(ex)
                Catch ex As OutOfMemoryException When attempt = 1
                    ' Speicher freigeben und einmal neu starten
                    restartCause = ex
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End Try
            Next
            Return 0
        End Function

    End Class
End Namespace
