' Two exceptions end an auto-recognition run. AnalyseCancelledException wraps the cause of a user
' cancel and always carries the same message. RecognitionRestartException carries the best score
' reached and the three control sets belonging to it, with the restart cause as its inner
' exception, so the code that catches it can still read the best result.
Imports FormPrinter.Gui_FP.Gui.SelControls

Namespace App.Core
    ''' <summary>
    ''' Die Auto-Erkennung wurde vom Benutzer abgebrochen.
    ''' </summary>
    Public Class AnalyseCancelledException
        Inherits Exception

        Public Sub New(innerException As Exception)
            MyBase.New("Die Analyse wurde abgebrochen.", innerException)
        End Sub
    End Class

    ''' <summary>
    ''' Die Auto-Erkennung musste mindestens einmal neu gestartet werden; sie übergibt das beste
    ''' erzielte Ergebnis.
    ''' </summary>
    Public Class RecognitionRestartException
        Inherits Exception

        Public ReadOnly Property BestRecognitionResult As Integer
        ''' <summary>
        ''' The sets are kept as the references passed in, so later changes to them by the creator
        ''' show through these properties.
        ''' </summary>
        Public ReadOnly Property BestRecognitionRectBucket As HashSet(Of SelectableControlBase)
        Public ReadOnly Property BestRecognitionLineBucket As HashSet(Of SelectableControlBase)
        Public ReadOnly Property BestRecognitionCheckBoxes As HashSet(Of SelectableControlBase)

        ''' <summary>
        ''' The message is always the same; the specific reason is available only through
        ''' InnerException.
        ''' </summary>
        Public Sub New(result As Integer, rectBucket As HashSet(Of SelectableControlBase), lineBucket As HashSet(Of SelectableControlBase), checkBoxes As HashSet(Of SelectableControlBase), restartCause As Exception)
            MyBase.New("Die Analyse wurde neu gestartet.", restartCause)
            _BestRecognitionResult = result
            _BestRecognitionRectBucket = rectBucket
            _BestRecognitionLineBucket = lineBucket
            _BestRecognitionCheckBoxes = checkBoxes
        End Sub
    End Class
End Namespace
