Imports System.Drawing.Printing
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Print
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Config
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Core.DataModel

Namespace Gui_FP.GuiLogic.Printing
    ''' <summary>
    ''' Builds the PrintDocument: preferred printer, paper size from the selector, zero margins,
    ''' page range, optional resolution and dialog. Disposing this also disposes the document.
    ''' </summary>
    Public Class PrintConfigurator
        Implements IDisposable

        Private _document As PrintDocument
        Private ReadOnly landscape As Boolean
        Private ReadOnly pageCount As Integer
        Private ReadOnly isSerialPrint As Boolean
        Private ReadOnly paperSizeSelector As PaperSizeSelector
        Private hasSelectedPage As Boolean = False

        ''' <summary>
        ''' Das Printdocument, welches vorbereitet wurde.
        ''' </summary>
        Public ReadOnly Property Document() As PrintDocument
            Get
                Return Me._document
            End Get
        End Property
        ''' <summary>
        ''' Flag, ob im Winformat gedruckt wird (wird von verschiedenen Stellen benötigt, um Punkt-Implementierungen zu verwirklichen)
        ''' </summary>
        Public ReadOnly Property PrintInLandscape() As Boolean
            Get
                Return paperSizeSelector.PrintInLandscape
            End Get
        End Property
        ''' <summary>
        ''' Flag, wie der Drucker mit Papierformaten umgeht.
        ''' Zu beachten:
        ''' Derzeit ist bekanntermaßen nur ein PrinterSpecificVirtualPaperSize möglich, in diesem Fall muss ein Seitenversatz unbedingt ausgeschalten werden!
        ''' </summary>
        Public ReadOnly Property PaperSizeVirtualization() As PaperSizeVirtualization
            Get
                Return paperSizeSelector.PaperSizeVirtualization
            End Get
        End Property

        Public Sub New(ByVal flags As FormularProject.FormularProjectFlags, ByVal format As USize, ByVal pageCount As Integer, ByVal isSerialPrint As Boolean, _
                       ByVal paperSizeProvider As IPaperSizeProvider, _
                       ByVal customPaperSizeManager As ICustomPaperSizeService)
            Me.paperSizeSelector = New PaperSizeSelector(format, flags, paperSizeProvider, customPaperSizeManager)
            Me.landscape = format.IsHorizontal
            Me.pageCount = pageCount
            Me.isSerialPrint = isSerialPrint
        End Sub

        ''' <summary>
        ''' Ließt ungültige Einstellungen aus Daten aus, setzt Standardeinstellungen und zeigt einen passenden Druckdialog an (das Druckdocument wird property-readonly zur Verfügung gestellt)
        ''' Diese Überladung ist für den normalen Druckdialog (nicht für die Serial-Print Schnellreduktion) gedacht
        ''' </summary>
        ''' <exception cref="AbortException">Automatische Abbruchexception, wenn der Druckdialog mit Abbruch verlassen wird.</exception>
        Public Function ConfigureDocumentWithPrintDialog(ByVal hasSelectedPage As Boolean) As PrintDocument
            ' Stored before configuring because the dialog reads it to allow printing the current
            ' page.
            Me.hasSelectedPage = hasSelectedPage
            Me.ConfigureInternal(True)
            Return Me.Document
        End Function

        ''' <summary>
        ''' Ließt ungültige Einstellungen aus Daten aus, setzt Standardeinstellungen ohne zusätzlichen Druckdialog (das Druckdocument wird property-readonly zur Verfügung gestellt)
        ''' </summary>
        Public Function ConfigureDocumentWithoutPrintDialog() As PrintDocument
            Me.ConfigureInternal(False)
            Return Me.Document
        End Function

        Private ReadOnly Property PrinterIsValid() As Boolean
            Get
                Return Me.Document.PrinterSettings.IsValid
            End Get
        End Property

        Public Shared ReadOnly Property PreferedPrinterName() As String
            Get
                ' Static locals live across all calls and instances. The name is re-resolved only
                ' when the configured preferred printer changes.
                Static prefPrinter As New PrinterSettings()
                Static lastPrefPrinterName As String = Nothing
                If lastPrefPrinterName <> Context.Config.PreferedPrinterName Then
                    'Drucker aufgrund Änderung im Einstellungsdialog neu setzen wenn notig
                    lastPrefPrinterName = Context.Config.PreferedPrinterName
                    ' This literal stands for the system default printer. A Nothing printer name
                    ' makes PrinterSettings use the default.
                    If lastPrefPrinterName <> "(Standarddrucker verwenden)" Then
                        prefPrinter.PrinterName = lastPrefPrinterName
                        If Not prefPrinter.IsValid Then
                            'Sicherheitsfeature: Wenn Drucker "Unsichtbar" sind, soll vorzugsstandarddrucker nicht auf einen für das Programm unerreichbaren Drucker gestellt sein.
                            prefPrinter.PrinterName = Nothing
                        End If
                    Else
                        prefPrinter.PrinterName = Nothing
                    End If
                End If

                Return prefPrinter.PrinterName
            End Get
        End Property

#Region "Internal sets"
        Private Sub ConfigureInternal(ByVal showPrintDialog As Boolean)
            ' Every configuration starts from a fresh document, and Document refers to the latest
            ' one.
            Me._document = New PrintDocument()

            Me.SetPrinter()
            Me.SetPaperSize()

            ' Unresolved paper sizes force the dialog so the user can pick another printer. A
            ' quick print without a valid printer tells the user why the dialog appears.
            If Not paperSizeSelector.PaperSizesAreValid Then
                'nach dem Vorbereiten muss die Validität in jedem Fall geprüft werden.
                If Not Me.PrinterIsValid Then
                    If Not showPrintDialog Then
                        'Schnelldruck!
                        Context.Interactions.InformUser("Der Schnelldruck kann nicht ausgeführt werden, da kein Standarddrucker gefunden wurde." & vbNewLine & _
                                                       "Bitte wählen Sie den Drucker, mit welchem gedruckt werden soll.", NotificationLevel.Warning)
                    End If
                Else
                    ErrorReport.ReportError(ErrorReport.ErrorIDs.FormularPrintError, New Exception("Warnung: PaperSizes konnten nicht ausgewählt werden, obwohl Printer Valid ist"), System.Environment.StackTrace)
                End If
                showPrintDialog = True
                'PaperSizes müssen nach Setzen eines anderen Druckers neu geprüft werden.
            End If

            ' Runs after SetPaperSize and sets Landscape from the form format, overriding the
            ' selector's value. It also runs before the dialog, so the dialog shows the page range
            ' and zero margins.
            Me.SetDefaultConfiguration()
            Me.SetPrintResolution()
            If showPrintDialog Then Me.ShowPrintDialogAndUpdateConfiguration()
            ' Asked after the dialog because it depends on the finally chosen printer.
            Me.AskAdditionalPrinterInformationsIfNeeded()
        End Sub
        Private Sub SetPrinter()
            Me._document.PrinterSettings.PrinterName = PrintConfigurator.PreferedPrinterName
        End Sub

        Private Sub SetPaperSize()
            Me.paperSizeSelector.PreparePrint(Me.Document.PrinterSettings)
            Me.Document.DefaultPageSettings.PaperSize = Me.paperSizeSelector.SelectedPaperSize
            Me.Document.DefaultPageSettings.Landscape = Me.paperSizeSelector.PrintInLandscape
        End Sub

        Private Sub SetDefaultConfiguration()
            Me.Document.PrinterSettings.MinimumPage = 1
            Me.Document.PrinterSettings.MaximumPage = Me.pageCount
            Me.Document.PrinterSettings.FromPage = 1
            Me.Document.PrinterSettings.ToPage = Me.pageCount
            Me.Document.DefaultPageSettings.Landscape = Me.landscape
            ' With zero margins, drawing coordinates are measured from the paper edge rather than
            ' from the printable area.
            Me.Document.OriginAtMargins = True
            Me.Document.DefaultPageSettings.Margins = New Margins(0, 0, 0, 0)
        End Sub

        Private Sub SetPrintResolution()
            ' 0 means no resolution is configured. The stored value is compared as an integer
            ' against PrinterResolutionKind. If the printer offers no match, the driver default
            ' stays.
            If Context.Config.PrintingResolution <> 0 Then
                'Eingestellte Auflösung verwenden
                Dim printerResolution = DirectCast(Me.Document.PrinterSettings.PrinterResolutions, _
                        System.Collections.IEnumerable).Cast(Of System.Drawing.Printing.PrinterResolution).FirstOrDefault(Function(v) CInt(v.Kind) = Context.Config.PrintingResolution)
                If printerResolution IsNot Nothing Then Me.Document.DefaultPageSettings.PrinterResolution = printerResolution
            End If
        End Sub

        Private Sub ShowPrintDialogAndUpdateConfiguration()
            ' Paper sizes depend on the printer, so they are reselected only when the dialog
            ' switched to another printer.
            Dim printerName = Me.Document.PrinterSettings.PrinterName
            ' Würde bei shared Printer auch bei den selben Kalibrierungsdaten funktionieren
            Me.ShowPrintDialog()
            ' Papierformate neu herauslesen, wenn Drucker anderen Kalibrierungsdaten aufweist
            If printerName <> Me.Document.PrinterSettings.PrinterName Then Me.SetPaperSize()
        End Sub

        Private Sub ShowPrintDialog()
            Dim dlg = New DefaultPrintDialogGui
            ' The notice about reset changes is shown only when valid paper sizes exist to reset
            ' to.
            dlg.InformUserAfterResetInvalidModifications = Me.paperSizeSelector.PaperSizesAreValid
            dlg.Document = Me.Document
            ' Serial prints always run over all pages. Paper size and orientation are locked
            ' because the selector decides them.
            dlg.AllowSomePages = Not Me.isSerialPrint
            dlg.AllowCurrentPage = Not isSerialPrint And Me.hasSelectedPage
            dlg.AllowModifyPaperSize = False
            dlg.AllowModifyLandscape = False

            If Not dlg.ShowDialog Then
                'Der Überprüfungscode des Aufrufenden ruft ohnehin festgelegte Einstellungen ab.
                Throw New AbortException()
            End If
        End Sub

        Private Sub AskAdditionalPrinterInformationsIfNeeded()
            ' Only a printer that refuses custom paper sizes and has an unknown paper alignment
            ' triggers the alignment question.
            If Me.paperSizeSelector.PaperSizeVirtualization = Printing.PaperSizeVirtualization.PrinterSpecificVirtualPaperSize AndAlso _
                    Context.Config.PrinterPaperAlign(Me.Document.PrinterSettings.PrinterName) = Settings.PaperAligns.Unknown Then
                Context.Interactions.InformUser("Der Drucker, mit dem das Formular gedruckt werden soll, verweigert das Hinzufügen eines benutzerdefinierten Papierformats." & vbNewLine & _
                    "Um das Formular dennoch korrekt drucken zu können, wird noch eine Information zu Ihrem Drucker benötigt.", NotificationLevel.Normal)
                ' Read before the dialog so a changed continuous-paper setting can be detected.
                ' Paper handling was already decided from the old value, so the print must
                ' restart.
                Dim wasContPaper = Context.Config.IsContinuousPaper(Me.Document.PrinterSettings.PrinterName)
                If Gui.FPWindows.Printer_align.ShowDialog(Me.Document.PrinterSettings.PrinterName, Nothing) <> DialogResult.OK Then
                    Context.Interactions.InformUser("Druckvorgang wurde durch Benutzer abgebrochen.", NotificationLevel.Critical)
                    Throw New AbortException()
                Else
                    If wasContPaper <> Context.Config.IsContinuousPaper(Me.Document.PrinterSettings.PrinterName) Then
                        Context.Interactions.InformUser("Der Druckvorgang muss neu gestarte werden, um die geänderten Einstellungen zum Endlospapier zu übernehmen." & vbNewLine & _
                                                       "Der Druckvorgang wird daher abgebrochen.", NotificationLevel.Warning)
                        Throw New AbortException()
                    End If
                End If
            End If
        End Sub
#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Me.Document IsNot Nothing Then
                        Me.Document.Dispose()
                    End If
                End If
            End If
            ' Set unconditionally, so calls after the first do nothing.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing) above.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
