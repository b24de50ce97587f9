' Presents a print dialog's options as bindable properties over live objects: the PrintDocument's
' printer and page settings, the formular held by the print data bag, the in-stage print provider
' and the global configuration. Most setters write straight through to these objects and raise
' PropertyChanged only when the value differs, so listeners see every real change once. ShowDialog
' only runs a delegate, which SetShowDialogFunc must supply first; CreateWithDefaultView wires it
' to a PrintDialogView bound to the same model.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration.Settings
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.DataModel.FormularProject
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.GuiLogic.OutputTasks

Namespace Gui_FP.GuiLogic.Printing
    Public Class CustomPrintDialogModel
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Shared source of the formular whose page alignment, flags and copy count several
        ''' properties read and write, so changes here reach every other user of the bag.
        ''' </summary>
        Private ReadOnly _printDataBag As IPrintDataBag
        Private ReadOnly _printDocument As PrintDocument
        Private ReadOnly _printInStageDataProvider As PrintInStagesDataProvider
        ''' <summary>
        ''' Stays Nothing until SetShowDialogFunc runs; calling ShowDialog before that makes Invoke
        ''' on Nothing throw a NullReferenceException.
        ''' </summary>
        Private _showDialogFunc As Func(Of DialogResult)


        ''' <summary>
        ''' Stores the three references without checks; no setting is copied, so each property reads
        ''' its current value from these objects.
        ''' </summary>
        Public Sub New(printDataBag As IPrintDataBag, printInStageDataProvider As PrintInStagesDataProvider, printDocument As PrintDocument)
            _printDataBag = printDataBag
            _printInStageDataProvider = printInStageDataProvider
            _printDocument = printDocument
        End Sub

        Public Shared Function _
            CreateWithDefaultView(printDataBag As IPrintDataBag, printInStageDataProvider As PrintInStagesDataProvider,
                                  printDocument As PrintDocument) As CustomPrintDialogModel
            Dim printModel =
                    New CustomPrintDialogModel(printDataBag, printInStageDataProvider, printDocument)
            ' The lambda captures printModel, so the view edits the same instance the caller holds
            ' and changes made in the dialog are already applied when it closes.
            printModel.SetShowDialogFunc(
                Function()
                    ' The Using block disposes the form once ShowDialog returns, so a new view is
                    ' built on every call.
                    Using printDialog = New PrintDialogView(printModel)
                        ' The bag's OwnerWindow becomes the modal owner of the dialog.
                        Return printDialog.ShowDialog(printDataBag.OwnerWindow)
                    End Using
                End Function)
            Return printModel
        End Function

        ''' <summary>
        '''     Set the function that will be called when <see cref="ShowDialog" /> is called
        ''' </summary>
        Public Sub SetShowDialogFunc(showDialogFunc As Func(Of DialogResult))
            ' Replacing the delegate lets a different view or a scripted DialogResult be swapped
            ' in without changing the model.
            _showDialogFunc = showDialogFunc
        End Sub

        ''' <summary>
        '''     Call to show the dialog
        ''' </summary>
        ''' <returns>The result of the dialog</returns>
        Public Function ShowDialog() As DialogResult
            Return _showDialogFunc.Invoke()
        End Function

        Public ReadOnly Property PrintDocument As PrintDocument
            Get
                Return _printDocument
            End Get
        End Property

        ''' <summary>
        '''     Select a specific printer or NULL for default printer
        ''' </summary>
        Public Property PrinterName As String
            Get
                Return PrintDocument.PrinterSettings.PrinterName
            End Get
            Set(value As String)
                ' VB string equality treats Nothing and an empty string as equal, so switching
                ' between them writes nothing and raises no event.
                If Not PrintDocument.PrinterSettings.PrinterName = value Then
                    PrintDocument.PrinterSettings.PrinterName = value
                    OnPropertyChanged("PrinterName")
                End If
            End Set
        End Property

        ''' <summary>
        '''     True: print in landscape, False: print in portrait
        ''' </summary>
        Public Property Landscape As Boolean
            Get
                Return PrintDocument.DefaultPageSettings.Landscape
            End Get
            Set(value As Boolean)
                ' Writes the document's own DefaultPageSettings;
                ' PaperSizeSelector.SetBestPaperSizeForSelectedPrinter also sets this value, and
                ' whichever runs last decides the orientation.
                If Not PrintDocument.DefaultPageSettings.Landscape = value Then
                    PrintDocument.DefaultPageSettings.Landscape = value
                    OnPropertyChanged("Landscape")
                End If
            End Set
        End Property

        Public Property PageAlign As PageAlign
            Get
                Return _printDataBag.Formular.PageAlign
            End Get
            Set(value As PageAlign)
                ' Compares against the getter, so the check always uses the formular's current
                ' value rather than a cached copy.
                If Not value = PageAlign Then
                    _printDataBag.Formular.PageAlign = value
                    OnPropertyChanged("PageAlign")
                End If
            End Set
        End Property

        Public Property PrintFromHardMargin As Boolean
            Get
                Return _printDataBag.Formular.Flags(FormularProjectFlags.PrintFromHardMargin)

            End Get
            Set(value As Boolean)
                ' Unlike the other setters, this one writes and raises PropertyChanged even when
                ' the flag already holds the value.
                _printDataBag.Formular.Flags(FormularProjectFlags.PrintFromHardMargin) = value
                OnPropertyChanged("PrintFromHardMargin")

            End Set
        End Property

        Public Property PrintModus As PrintModus
            Get
                ' A set PrintWithSchablone flag reads as TextAndBackground and a cleared one as
                ' TextOnly.
                Return If(_printDataBag.Formular.Flags(FormularProjectFlags.PrintWithSchablone),
                          PrintModus.TextAndBackground, PrintModus.TextOnly)
            End Get
            Set(value As PrintModus)
                If Not PrintModus = value Then
                    ' The enum is stored as CBool of its value, so a zero member clears the flag
                    ' and any non-zero member sets it.
                    _printDataBag.Formular.Flags(FormularProjectFlags.PrintWithSchablone) = CBool(value)
                    OnPropertyChanged("PrintModus")
                End If
            End Set
        End Property

        Public ReadOnly Property MinimumPage As Integer
            Get
                ' MinimumPage, MaximumPage and Format have no setter and raise no event of their
                ' own; a change made directly on the document reaches listeners only through
                ' PrintDocumentDataChanged.
                Return PrintDocument.PrinterSettings.MinimumPage
            End Get
        End Property

        Public ReadOnly Property MaximumPage As Integer
            Get
                Return PrintDocument.PrinterSettings.MaximumPage
            End Get
        End Property

        Public Property PageCopies As Integer
            Get
                Return _printDataBag.Formular.PrintCopyCount
            End Get
            Set(value As Integer)
                ' Writes the copy count into the formular, so the chosen count stays on the
                ' formular object after the dialog closes.
                If Not value = PageCopies Then
                    _printDataBag.Formular.PrintCopyCount = value
                    OnPropertyChanged("PageCopies")
                End If
            End Set
        End Property

        Public Property ShowWarningNoSuccessfullPrint As Boolean
            Get
                Return _ShowWarningNoSuccessfullPrint
            End Get
            Set(value As Boolean)
                If Not value = ShowWarningNoSuccessfullPrint Then
                    _ShowWarningNoSuccessfullPrint = value
                    OnPropertyChanged("ShowWarningNoSuccessfullPrint")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The auto properties ShowWarningPrintDemo, ShowPrintRange, CurrentPageDefined and
        ''' PrintButtonText raise no PropertyChanged, so values must be set before a view binds to
        ''' them.
        ''' </summary>
        Public Property ShowWarningPrintDemo As Boolean

        Public Property PaperFeedOnTheBack As Boolean
            Get
                ' Reads and writes the application-wide Context.Config flag, so this choice
                ' affects later prints, not only this document.
                Return Context.Config.Flag(FlagProperties.PrinterPaperFeedOnTheBack)
            End Get
            Set(value As Boolean)
                If Not value = PaperFeedOnTheBack Then
                    Context.Config.Flag(FlagProperties.PrinterPaperFeedOnTheBack) = value
                    OnPropertyChanged("PaperFeedOnTheBack")
                End If
            End Set
        End Property

        Public Property ShowPrintRange As Boolean

        Public Property CurrentPageDefined As Boolean

        Public Property PrintPagesIndividuallyVisible As Boolean
            Get
                Return _PrintPagesIndividuallyVisible
            End Get
            Set(value As Boolean)
                If Not PrintPagesIndividuallyVisible = value Then
                    _PrintPagesIndividuallyVisible = value
                    OnPropertyChanged("PrintPagesIndividuallyVisible")
                End If
            End Set
        End Property

        Public Property PrintPagesInStageConfiguration As PrintPagesInStageMode
            Get
                ' The in-stage provider owns this value; the model keeps no copy of it.
                Return _printInStageDataProvider.PrintPagesInStageConfiguration
            End Get
            Set(value As PrintPagesInStageMode)
                If Not PrintPagesInStageConfiguration = value Then
                    _printInStageDataProvider.PrintPagesInStageConfiguration = value
                    OnPropertyChanged("PrintPagesInStageConfiguration")
                End If
            End Set
        End Property

        Public ReadOnly Property Format As USize
            Get
                Return _printDataBag.Formular.Format
            End Get
        End Property

        Public Property PrintPagesIndividuallyEnabled As Boolean
            Get
                Return _PrintPagesIndividuallyEnabled
            End Get
            Set(value As Boolean)
                If Not PrintPagesIndividuallyEnabled = value Then
                    _PrintPagesIndividuallyEnabled = value
                    OnPropertyChanged("PrintPagesIndividuallyEnabled")
                End If
            End Set
        End Property

        Public Property PrintRecordsIndividuallyVisible As Boolean
            Get
                Return _PrintRecordsIndividuallyVisible
            End Get
            Set(value As Boolean)
                If Not PrintRecordsIndividuallyVisible = value Then
                    _PrintRecordsIndividuallyVisible = value
                    OnPropertyChanged("PrintRecordsIndividuallyVisible")
                End If
            End Set
        End Property

        Public Property PrintRecordsIndividually As Boolean
            Get
                ' Only ConfirmEveryRecord reads as True. Setting False writes NeverConfirm (all
                ' records confirmed at once, the grouping then leaves them together), but
                ' when the getter already reads False nothing is written, so any other stored mode
                ' stays.
                Return _printInStageDataProvider.PrintRecordsInStageConfiguration =
                       PrintRecordsInStageMode.ConfirmEveryRecord
            End Get
            Set(value As Boolean)
                If Not PrintRecordsIndividually = value Then
                    ' True stores ConfirmEveryRecord and False stores NeverConfirm.
                    _printInStageDataProvider.PrintRecordsInStageConfiguration = If(
                        value, PrintRecordsInStageMode.ConfirmEveryRecord, PrintRecordsInStageMode.NeverConfirm)
                    OnPropertyChanged("PrintRecordsIndividually")
                End If
            End Set
        End Property

        Public Property Title As String
            Get
                Return _Title
            End Get
            Set(value As String)
                If Not Title = value Then
                    _Title = value
                    OnPropertyChanged("Title")
                End If
            End Set
        End Property

        Public Property PrintButtonText As String

        Private _ShowWarningNoSuccessfullPrint As Boolean = False
        Private _PrintPagesIndividuallyVisible As Boolean
        Private _PrintPagesIndividuallyEnabled As Boolean
        Private _PrintRecordsIndividuallyVisible As Boolean
        Private _Title As String

        ''' <remarks> Watch for getters to update depending fields </remarks>
        Public Sub PrintDocumentDataChanged()
            ' Raises the name "PrintDocument", so only bindings whose path starts at PrintDocument
            ' re-read; call it after changing the document directly.
            OnPropertyChanged("PrintDocument")
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private Sub OnPropertyChanged(propName As String)
            ' Property names are passed as string literals, so renaming a property also requires
            ' changing its string here.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
    End Class
End Namespace
