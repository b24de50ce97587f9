' Runs the print-result optimization as a question tree. RegisterGuide maps action keys to pages
' or decisions in a GuideManager, the window's CommandLinks pass their action to
' MoveToGuideAction, and the navigation overrides delegate to that guide. For the position
' correction, the first printed page with drawable content is chosen, its controls are wrapped
' once as AdjustContent objects, and the user assigns one of them to each of up to three steps.
' From each chosen content's HotSpot and CorrectionDelta a correction matrix is built and combined
' with the matrix used for the last print. CompleteSetup stores one of three outcomes in the form,
' and both completing and aborting move the shown contents back to where they started.
Imports System.Drawing.Drawing2D
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.Gui_FP.GuiLogic

Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Ablauf der Druckergebnis-Optimierung (SetupWindowPrintResultOptimization): ein Frage-Baum über
''' den GuideManager (die CommandLinks des Fensters lösen über ihren Tag die Aktionen aus) und die
''' Korrektur der Druckposition am zuletzt gedruckten Formular. Dafür zeigt der Benutzer an bis zu
''' drei Textstellen (oben links, oben rechts, unten), wo der Text tatsächlich gedruckt wurde; daraus
''' entsteht die formularspezifische CalibrationMatrix für Drucker, Papiereinzug und Papiergröße.
''' </summary>
Public Class SetupWindowFile_PrintResultOptimization
    Inherits Gui.SetupWindow.SetupWindowFile

    ''' <summary>
    ''' The three positions to be corrected. CurrentStep derives the step from the current guide
    ''' page, and usedAdjustContents is keyed by it.
    ''' </summary>
    Private Enum CalibrationStep
        TopLeft
        TopRight
        Bottom
    End Enum

    Friend ReadOnly _formular As FormularProject
    ''' <summary>
    ''' Nothing when no log was given or the value is not a PrintLog; every access checks for this.
    ''' </summary>
    Private ReadOnly lastPrintLog As PrintLog
    Private ReadOnly startedAfterPrint As Boolean
    Private ReadOnly guide As New GuideManager
    ''' <summary>
    ''' The content chosen for each step. The same content may appear under several steps and is
    ''' counted once when the matrix is calculated.
    ''' </summary>
    Private ReadOnly usedAdjustContents As New Dictionary(Of CalibrationStep, AdjustContent)
    ''' <summary>
    ''' A cache per page, so each access returns the same AdjustContent instances that the chosen
    ''' contents and the index lookups compare against.
    ''' </summary>
    Private ReadOnly adjustContentsOfPage As New Dictionary(Of AppWorkspacePage, List(Of AdjustContent))
    ''' <summary>
    ''' -1 means no page to correct, and AdjustPage then returns Nothing.
    ''' </summary>
    Private _AdjustPageIndex As Integer = -1
    ''' <summary>
    ''' Both flags are set by decisions in the guide and decide the outcome in CompleteSetup.
    ''' </summary>
    Private printWasSuccessful As Boolean = False
    Private resetCalibration As Boolean = False

    ''' <summary>
    ''' Wird ausgelöst, wenn die Seite gewechselt wird, auf der korrigiert wird.
    ''' </summary>
    Public Event AdjustPageChanged As EventHandler

    ''' <summary>
    ''' Aufruf über das Menü: optimiert das Ergebnis des letzten Druckvorgangs des Formulars.
    ''' </summary>
    Public Sub New(formular As FormularProject)
        ' A form attribute that is not a PrintLog results in a Nothing log through the TryCast in
        ' the private constructor.
        Me.New(formular, formular.Attributes.GetAttribute("LastPrintLog"), False)
    End Sub

    ''' <summary>
    ''' Aufruf direkt nach einem Druck (ShowPrintOptimizationAfterPrintTask).
    ''' </summary>
    Public Sub New(formular As FormularProject, lastPrintLog As Object)
        Me.New(formular, lastPrintLog, True)
    End Sub

    Private Sub New(formular As FormularProject, lastPrintLog As Object, startedAfterPrint As Boolean)
        MyBase.New("Druckergebnis optimieren")
        If formular Is Nothing Then Throw New ArgumentNullException(NameOf(formular))
        Me._formular = formular
        Me.lastPrintLog = TryCast(lastPrintLog, PrintLog)
        Me.startedAfterPrint = startedAfterPrint
        ' Korrigiert wird auf der ersten gedruckten Seite mit Inhalt
        Dim pages = PrintedPages.ToList()
        ' The field is set directly rather than through AdjustPageIndex, so no event is raised. It
        ' stays -1 when nothing with content was printed.
        Dim firstWithContent = pages.FirstOrDefault(Function(p) HasContentInPage(p))
        If firstWithContent IsNot Nothing Then _AdjustPageIndex = _formular.Pages.IndexOf(firstWithContent)
    End Sub

    Public Overrides ReadOnly Property SetupWindowClass As Type
        Get
            Return GetType(SetupWindowPrintResultOptimization)
        End Get
    End Property

    Private ReadOnly Property Window As SetupWindowPrintResultOptimization
        Get
            Return DirectCast(SetupWindow, SetupWindowPrintResultOptimization)
        End Get
    End Property

    Protected Overrides Function GetSetupPages() As IEnumerable(Of SetupPage)
        With Window
            ' Holds every page that RegisterGuide navigates to.
            Return New SetupPage() {.SP_Init, .SP_MenuInit, .SP_ErrorInit, .SP_BorderMissing, .SP_SolPrintBorder, .SP_GenNoSolution,
                                    .SP_PrintWrong, .SP_SolRot, .SP_NoPrint, .SP_NoPrint2, .SP_KalibrationTopLeft, .SP_KalibrationTopRight,
                                    .SP_KalibrationBottom, .SP_KalibrationFinished, .SP_GenCauseFound, .SP_PaperFormat, .SP_SolCheckFitToPage,
                                    .SP_ResetCalibration, .SP_CalibrationInitialization, .SP_SolMissElem}
        End With
    End Function

#Region "Ablauf"
    Protected Overrides Sub SetupWindowChanged()
        ' The guide is registered once the window exists, because its pages come from it.
        RegisterGuide()
        guide.GoToInitPage()
    End Sub

    Private Sub RegisterGuide()
        Dim w = Window
        ' The decision lambdas read flags and counts when the guide calls them, not at
        ' registration.
        guide.OnInit().DecideNextAction(Function() New ActionKey(If(startedAfterPrint, "Init", "MenuInit")))
        guide.OnAction("Init").GotoPage(w.SP_Init)
        guide.OnAction("MenuInit").GotoPage(w.SP_MenuInit).ContinueWith("ErrorInit")
        guide.OnAction("SuccessfulPrint").DecideNextAction(Function()
                                                                 printWasSuccessful = True
                                                                 Return New ActionKey("Complete")
                                                             End Function)
        guide.OnAction("Complete").CompleteSetup()
        guide.OnAction("ErrorInit").GotoPage(w.SP_ErrorInit)

        ' Text an falscher Position: Korrektur der Druckposition (nur möglich, wenn etwas gedruckt wurde)
        guide.OnAction("PrintedAtWrongPosition").DecideNextAction(Function() New ActionKey(If(CalibrationSteps > 0, "CalibrationInitialization", "CalibrationFinished")))
        guide.OnAction("CalibrationInitialization").GotoPage(w.SP_CalibrationInitialization)
        guide.OnAction("StartCalibration").GotoPage(w.SP_KalibrationTopLeft).ContinueWithDecision(Function() New ActionKey(If(CalibrationSteps >= 2, "CalibrationTopRight", "CalibrationFinished")))
        guide.OnAction("CalibrationTopRight").GotoPage(w.SP_KalibrationTopRight).ContinueWithDecision(Function() New ActionKey(If(CalibrationSteps >= 3, "CalibrationBottom", "CalibrationFinished")))
        guide.OnAction("CalibrationBottom").GotoPage(w.SP_KalibrationBottom).ContinueWith("CalibrationFinished")
        guide.OnAction("CalibrationFinished").GotoPage(w.SP_KalibrationFinished).AsLastPage()

        ' Text fehlt
        guide.OnAction("NotAllPrinted").GotoPage(w.SP_BorderMissing)
        guide.OnAction("MissingTextInFormularMiddle").GotoPage(w.SP_SolMissElem).AsLastPage()
        guide.OnAction("MissingTextAtBorder").GotoPage(w.SP_SolPrintBorder).AsLastPage()

        ' Nichts gedruckt
        guide.OnAction("NothingPrinted").GotoPage(w.SP_NoPrint)
        ' ShowCause stores the text and leads to the "cause found" page.
        guide.OnAction("NoPrintInAnyProgram").DecideNextAction(
            Function() ShowCause("Der Drucker druckt zur Zeit mit keinem Programm. Prüfen Sie, ob der Drucker eingeschaltet, verbunden und betriebsbereit ist (Papier, Toner bzw. Tinte) und ob der Druckauftrag in der Druckerwarteschlange hängt."))
        guide.OnAction("NoPrintButWithOtherProgramm").GotoPage(w.SP_NoPrint2)
        guide.OnAction("TriesToPrint").DecideNextAction(
            Function() ShowCause("Der Drucker hat ein Blatt eingezogen, aber nichts darauf gedruckt. Vermutlich wurde außerhalb des Papiers gedruckt: Prüfen Sie, ob das Papier im eingestellten Papierformat und im gewählten Papierschacht eingelegt ist."))
        guide.OnAction("NotTriesToPrint").GotoPage(w.SP_GenNoSolution).AsLastPage()

        ' Völlig verkehrt gedruckt: eine bestehende Korrektur könnte die Ursache sein
        guide.OnAction("PrintTotallyWrong").DecideNextAction(Function() New ActionKey(If(HasFormularSpecificCalibration, "OfferResetCalibration", "PrintTotallyWrongConcreteProblem")))
        guide.OnAction("OfferResetCalibration").GotoPage(w.SP_ResetCalibration)
        guide.OnAction("ResetCalibration").DecideNextAction(Function()
                                                                  resetCalibration = True
                                                                  Return New ActionKey("Complete")
                                                              End Function)
        guide.OnAction("PrintTotallyWrongConcreteProblem").GotoPage(w.SP_PrintWrong)
        ' A shifted print is handled by the same correction branch as a wrong position.
        guide.OnAction("TextTranslated").DecideNextAction(Function() New ActionKey("PrintedAtWrongPosition"))
        guide.OnAction("TextRotated").GotoPage(w.SP_SolRot).AsLastPage()
        guide.OnAction("TextScaled").GotoPage(w.SP_PaperFormat)
        guide.OnAction("WrongPaperFormat").DecideNextAction(
            Function() ShowCause(String.Format("Das Formular ist für Papier im Format {0} x {1} cm gedacht. Legen Sie Papier in diesem Format in den Drucker ein bzw. wählen Sie beim Druck den passenden Papierschacht.",
                                               Context.ConvertToCm(_formular.Format.Width, True), Context.ConvertToCm(_formular.Format.Height, True))))
        guide.OnAction("CorrectPaperFormat").GotoPage(w.SP_SolCheckFitToPage).AsLastPage()
        guide.OnAction("GenCauseFound").GotoPage(w.SP_GenCauseFound).AsLastPage()
    End Sub

    Private Function ShowCause(message As String) As ActionKey
        ' Read by the page through GenCauseSolutionMsg.
        _genCauseSolutionMsg = message
        Return New ActionKey("GenCauseFound")
    End Function

    ''' <summary>
    ''' Führt die Aktion eines CommandLinks (dessen Tag) aus.
    ''' </summary>
    Public Sub MoveToGuideAction(action As String)
        guide.MoveToGuideAction(New ActionKey(action))
    End Sub

    Public Overrides ReadOnly Property CurrentSetupPage As SetupPage
        Get
            Return guide.CurrentPage
        End Get
    End Property

    Public Overrides ReadOnly Property IsLastPage As Boolean
        Get
            Return guide.IsLastPage
        End Get
    End Property

    Public Overrides ReadOnly Property CanGoBack As Boolean
        Get
            Return guide.CanMoveBack
        End Get
    End Property

    ''' <summary>
    ''' Auf Seiten mit Auswahl (CommandLinks) geht es nur über die Links weiter.
    ''' </summary>
    Public Overrides ReadOnly Property CanGoOnButtonVisible As Boolean
        Get
            ' Pages that offer only CommandLinks have no fixed next step, so the button is hidden
            ' there unless the page is the last one.
            Return guide.IsLastPage OrElse guide.CanMoveNext
        End Get
    End Property

    Public Overrides Sub MoveNext()
        guide.TryMoveNext()
    End Sub

    Public Overrides Sub MovePrevious()
        guide.TryMovePrevious()
    End Sub

    Private _genCauseSolutionMsg As String = ""
    ''' <summary>
    ''' Die gefundene Ursache mit Lösung (Seite "Ursache gefunden").
    ''' </summary>
    Public ReadOnly Property GenCauseSolutionMsg As String
        Get
            Return _genCauseSolutionMsg
        End Get
    End Property

    ''' <summary>
    ''' Die andere Ausrichtung als beim letzten Druck, wie sie der Druckdialog nennt.
    ''' </summary>
    Public ReadOnly Property OtherPrintAlignTitle As String
        Get
            ' Without a log, portrait is assumed, and the text always names the opposite
            ' orientation.
            Dim lastAlign = If(lastPrintLog Is Nothing, PageAlign.Portait, lastPrintLog.PapeAlign)
            Return If(lastAlign = PageAlign.Landscape, "Vertikal in den Drucker legen", "Horizontal in den Drucker legen")
        End Get
    End Property

    Public ReadOnly Property WeblinkForFurtherErrorTipps As String
        Get
            Return App.Core.Configuration.Weblinks.UrlDruckproblemeBeheben
        End Get
    End Property

    ''' <summary>
    ''' Sollen nach der Korrektur auch die Soll-Positionen angepasst werden (vom Benutzer gewählt).
    ''' </summary>
    Public Property AdjustShouldPosAfterFinish As Boolean
#End Region

#Region "Korrektur der Druckposition"
    Private ReadOnly Property PrintedPages As IEnumerable(Of AppWorkspacePage)
        Get
            If lastPrintLog Is Nothing OrElse lastPrintLog.PrintedPages Is Nothing Then Return Enumerable.Empty(Of AppWorkspacePage)()
            Return lastPrintLog.PrintedPages
        End Get
    End Property

    ''' <summary>
    ''' Auf der Seite wurde beim letzten Druck etwas gedruckt.
    ''' </summary>
    Public Function HasContentInPage(page As AppWorkspacePage) As Boolean
        ' The page must belong to the last print and contain at least one SelectableControlBase
        ' with drawable content.
        If page Is Nothing OrElse Not PrintedPages.Contains(page) Then Return False
        Return page.Objects.OfType(Of SelectableControlBase)().Any(Function(c) c.HasDrawableContent)
    End Function

    Public Property AdjustPageIndex As Integer
        Get
            Return _AdjustPageIndex
        End Get
        Set(value As Integer)
            ' The chosen contents belong to the old page, so they are dropped. The per-page cache
            ' is kept.
            If value <> _AdjustPageIndex Then
                _AdjustPageIndex = value
                usedAdjustContents.Clear()
                RaiseEvent AdjustPageChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public ReadOnly Property AdjustPage As AppWorkspacePage
        Get
            If _AdjustPageIndex < 0 OrElse _AdjustPageIndex >= _formular.Pages.Count Then Return Nothing
            Return _formular.Pages(_AdjustPageIndex)
        End Get
    End Property

    ''' <summary>
    ''' Anzahl der Textstellen (bis zu drei), die für die Korrektur gezeigt werden.
    ''' </summary>
    Public ReadOnly Property CalibrationSteps As Integer
        Get
            ' Example: five contents give 3 steps and two contents give 2.
            Return Math.Min(3, AdjustContents.Count)
        End Get
    End Property

    Private ReadOnly Property AdjustContents As List(Of AdjustContent)
        Get
            Dim page = AdjustPage
            ' Pages that were not printed yield a new empty list, which is not cached.
            If page Is Nothing OrElse Not HasContentInPage(page) Then Return New List(Of AdjustContent)
            Dim contents As List(Of AdjustContent) = Nothing
            If Not adjustContentsOfPage.TryGetValue(page, contents) Then
                contents = page.Objects.OfType(Of SelectableControlBase)().
                    Where(Function(c) c.HasDrawableContent).
                    Select(Function(c) New AdjustContent(c)).ToList()
                adjustContentsOfPage.Add(page, contents)
            End If
            Return contents
        End Get
    End Property

    Private ReadOnly Property CurrentStep As CalibrationStep
        Get
            Dim page = guide.CurrentPage
            If page Is Window.SP_KalibrationTopRight Then Return CalibrationStep.TopRight
            If page Is Window.SP_KalibrationBottom Then Return CalibrationStep.Bottom
            ' Every page other than the right and bottom steps, including the finished page,
            ' counts as TopLeft.
            Return CalibrationStep.TopLeft
        End Get
    End Property

    Public Property CurrentPageUsedAdjustContent As AdjustContent
        Get
            Dim content As AdjustContent = Nothing
            usedAdjustContents.TryGetValue(CurrentStep, content)
            Return content
        End Get
        Set(value As AdjustContent)
            usedAdjustContents(CurrentStep) = value
        End Set
    End Property

    ''' <summary>
    ''' Die Textstellen nach Eignung für den aktuellen Schritt: die der jeweiligen Ecke am nächsten
    ''' liegende zuerst; in anderen Schritten bereits verwendete zuletzt.
    ''' </summary>
    Private Function OrderedAdjustContentsForCurrentStep() As List(Of AdjustContent)
        Dim page = AdjustPage
        ' The targets are the top-left corner (0,0), the top-right corner (width,0) and the bottom
        ' middle (width/2,height). Example: on a 210 x 297 canvas the bottom target is (105,297).
        Dim size As SizeF = page.CanvasSize
        Dim target As PointF
        Select Case CurrentStep
            Case CalibrationStep.TopLeft : target = PointF.Empty
            Case CalibrationStep.TopRight : target = New PointF(size.Width, 0)
            Case Else : target = New PointF(size.Width / 2, size.Height)
        End Select
        Dim otherSteps = usedAdjustContents.Where(Function(kv) kv.Key <> CurrentStep).Select(Function(kv) kv.Value).ToList()
        ' False sorts before True, so contents not used by another step come first, then by
        ' squared distance to the target. Example: for TopRight on a 210-wide canvas, a hotspot at
        ' (200,15) has distance 100+225=325 and one at (10,10) has 40000+100=40100, so (200,15)
        ' wins unless another step already uses it.
        Return AdjustContents.
            OrderBy(Function(c) otherSteps.Contains(c)).
            ThenBy(Function(c) Math.Pow(c.HotSpot.X - target.X, 2) + Math.Pow(c.HotSpot.Y - target.Y, 2)).
            ToList()
    End Function

    Public Function GetBestAdjustControlForCurrentPage() As AdjustContent
        Return OrderedAdjustContentsForCurrentStep().FirstOrDefault()
    End Function

    ''' <summary>
    ''' Die nächstbeste Textstelle nach der aktuell verwendeten (am Ende wieder die beste).
    ''' </summary>
    Public Function GetNextBestAdjustControlForCurrentPage() As AdjustContent
        Dim ordered = OrderedAdjustContentsForCurrentStep()
        If ordered.Count = 0 Then Return Nothing
        ' IndexOf gives -1 when nothing is chosen yet, so (−1+1) Mod n returns the best content.
        ' With three contents and index 2, it wraps round to index 0.
        Dim index = ordered.IndexOf(CurrentPageUsedAdjustContent)
        Return ordered((index + 1) Mod ordered.Count)
    End Function

    Public ReadOnly Property HasAdjustChanges As Boolean
        Get
            ' True as soon as any chosen content has been moved.
            Return usedAdjustContents.Values.Any(Function(c) Not c.CorrectionDelta.IsEmpty)
        End Get
    End Property

    Public ReadOnly Property HasCalibrationCalculationError As Boolean
        Get
            ' An exception during the calculation counts as an error, as does a matrix with
            ' unrealistic values or one that cannot be used for transformation.
            Try
                Dim matrix = CalculateCalibrationMatrix()
                Return Not (matrix.HasRealisticValues AndAlso matrix.IsValidForTransformation)
            Catch ex As Exception
                Return True
            End Try
        End Get
    End Property

    Private ReadOnly Property HasFormularSpecificCalibration As Boolean
        Get
            Dim used = UsedCalibrationMatrix
            ' An identity matrix means the last print had no form-specific correction.
            Return used IsNot Nothing AndAlso Not used.IsIdentity
        End Get
    End Property

    Private ReadOnly Property UsedCalibrationMatrix As CalibrationMatrix
        Get
            If lastPrintLog Is Nothing OrElse lastPrintLog.Context Is Nothing Then Return Nothing
            Return lastPrintLog.Context.FormularSpecificCalibrationMatrix
        End Get
    End Property

    ''' <summary>
    ''' Neue Matrix: zuerst die Abbildung "tatsächlich gedruckt → gewollt" aus den gezeigten
    ''' Textstellen (3 Stellen: affin, 2: Maßstab und Verschiebung, 1: Verschiebung), danach die
    ''' Matrix, mit der gedruckt wurde. Im Querformat wird in Hochformat-Koordinaten umgerechnet.
    ''' </summary>
    Private Function CalculateCalibrationMatrix() As CalibrationMatrix
        Dim used = UsedCalibrationMatrix
        ' The wanted point is the printed hotspot minus its delta. Example: a hotspot at (50,40)
        ' with delta (3,-2) should have been printed at (47,42).
        Dim pairs = usedAdjustContents.Values.Distinct().Select(Function(c) New With {.Printed = c.HotSpot, .Wanted = New PointF(c.HotSpot.X - c.CorrectionDelta.X, c.HotSpot.Y - c.CorrectionDelta.Y)}).ToList()
        Dim correction As Matrix
        If pairs.Count >= 3 Then
            ' The three pairs are used as top-left, top-right and bottom-left markers to build the
            ' affine map from printed to wanted.
            correction = Calibration.CreateAffineMatrix(New MarkerGroup With {.TopLeft = New UPointF(pairs(0).Printed), .TopRight = New UPointF(pairs(1).Printed), .BottomLeft = New UPointF(pairs(2).Printed)},
                                                        New MarkerGroup With {.TopLeft = New UPointF(pairs(0).Wanted), .TopRight = New UPointF(pairs(1).Wanted), .BottomLeft = New UPointF(pairs(2).Wanted)})
        ElseIf pairs.Count = 2 Then
            ' Scale per axis from two points; equal printed coordinates give a scale of 1 instead
            ' of a division by zero. Example: printed X 20 and 180, wanted 18 and 182 give sx =
            ' 164/160 = 1.025 and an offset of 18 − 1.025·20 = −2.5.
            Dim sx = If(pairs(1).Printed.X = pairs(0).Printed.X, 1, (pairs(1).Wanted.X - pairs(0).Wanted.X) / (pairs(1).Printed.X - pairs(0).Printed.X))
            Dim sy = If(pairs(1).Printed.Y = pairs(0).Printed.Y, 1, (pairs(1).Wanted.Y - pairs(0).Wanted.Y) / (pairs(1).Printed.Y - pairs(0).Printed.Y))
            correction = New Matrix(sx, 0, 0, sy, pairs(0).Wanted.X - sx * pairs(0).Printed.X, pairs(0).Wanted.Y - sy * pairs(0).Printed.Y)
        ElseIf pairs.Count = 1 Then
            correction = New Matrix(1, 0, 0, 1, pairs(0).Wanted.X - pairs(0).Printed.X, pairs(0).Wanted.Y - pairs(0).Printed.Y)
        Else
            ' With no chosen content the correction is the identity.
            correction = New Matrix()
        End If

        Dim landscape = lastPrintLog IsNot Nothing AndAlso lastPrintLog.Context IsNot Nothing AndAlso lastPrintLog.Context.Landscape
        If landscape Then
            ' Points are rotated by the first matrix, corrected, then rotated back by its inverse.
            ' This expresses a correction measured in the rotated frame in the unrotated frame.
            Using toLandscape = New Matrix(0, -1, 1, 0, 0, 0), toPortrait = New Matrix(0, -1, 1, 0, 0, 0)
                toPortrait.Invert()
                correction.Multiply(toLandscape, MatrixOrder.Prepend)
                correction.Multiply(toPortrait, MatrixOrder.Append)
            End Using
        End If

        Using m = If(used IsNot Nothing, used.GetMatrix(), New Matrix())
            ' With Prepend, a point passes through the correction first and then the matrix used
            ' for the last print.
            m.Multiply(correction, MatrixOrder.Prepend)
            correction.Dispose()
            Return New CalibrationMatrix(PrinterName, PaperSourceName, PrinterPaperSize, m, False)
        End Using
    End Function

    Private ReadOnly Property PrinterName As String
        Get
            Dim used = UsedCalibrationMatrix
            ' Falls back to the printer from the print context and finally to "".
            Return If(used IsNot Nothing, used.PrinterName, If(lastPrintLog?.Context?.PrinterName, ""))
        End Get
    End Property

    Private ReadOnly Property PaperSourceName As String
        Get
            Dim used = UsedCalibrationMatrix
            ' Only the used matrix provides a paper source; otherwise it is "".
            Return If(used IsNot Nothing, used.PaperSourceName, "")
        End Get
    End Property

    Private ReadOnly Property PrinterPaperSize As USize
        Get
            Dim used = UsedCalibrationMatrix
            ' Without a used matrix and without a print context this is Nothing.
            Return If(used IsNot Nothing, used.PrinterPaperSize, lastPrintLog?.Context?.PrinterPaperSize)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Speichert das Ergebnis im Formular: ein gutes Druckergebnis bestätigt die verwendete Matrix,
    ''' eine Korrektur ergibt eine neue (unbestätigte, der nächste Druck wird wieder geprüft), das
    ''' Zurücksetzen eine Matrix ohne Korrektur.
    ''' </summary>
    Public Overrides Sub CompleteSetup()
        ' Only one outcome is stored, in this priority: a good print, then a reset, then a
        ' correction. A good print without a used matrix stores nothing.
        MyBase.CompleteSetup()
        Dim used = UsedCalibrationMatrix
        If printWasSuccessful Then
            If used IsNot Nothing Then _formular.SetCalibrationHiddenAndTrySaveSilently(used.AsConfirmed())
        ElseIf resetCalibration Then
            _formular.SetCalibrationHiddenAndTrySaveSilently(CalibrationMatrix.CreateIdentity(PrinterName, PaperSourceName, PrinterPaperSize))
        ElseIf HasAdjustChanges AndAlso Not HasCalibrationCalculationError Then
            _formular.SetCalibrationHiddenAndTrySaveSilently(CalculateCalibrationMatrix())
        End If
        ResetAdjustContents()
    End Sub

    Public Overrides Sub AbortSetup()
        MyBase.AbortSetup()
        ResetAdjustContents()
    End Sub

    ''' <summary>
    ''' Das Verschieben einer Textstelle verschiebt auch deren Element im Formular: zurück an die
    ''' Ausgangsposition.
    ''' </summary>
    Private Sub ResetAdjustContents()
        For Each content In usedAdjustContents.Values
            content.Location = content.OriginalLocation
        Next
    End Sub
End Class
End Namespace
