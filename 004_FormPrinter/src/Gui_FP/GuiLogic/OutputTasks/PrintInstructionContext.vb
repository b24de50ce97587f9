' Holds what the print-instruction window shows and lets the user change: the chosen printer, the
' page count per record, and the pages and record of the job about to print. The base class
' derives paper orientation, continuous-paper use and background printing from the printer's
' configured paper alignment and the form's flags. Two subclasses decide whether instructions can
' be switched off or shown per page. SetPrintDocument must run before PrinterName is read, and
' SetCurrentPrintJob before CurrentPage reads the page indexes. The simple variant writes its
' choices to the global config and the form's flags, while the serial variant fixes them to False.
Imports System.Drawing.Printing
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.Config

Namespace Gui_FP.GuiLogic.OutputTasks
    Public MustInherit Class PrintInstructionContextBase
        Implements IModifyablePrintInstructionContext

        Protected ReadOnly formular As FormularProject
        Private _printerName As String
        ''' <summary>
        ''' Set by SetPrintDocument; the subclasses compare it with 1 to decide whether per-page
        ''' instructions make sense.
        ''' </summary>
        Protected _totalPageCountPerRecord As Integer
        ''' <summary>
        ''' CurrentPage adds 1 to the first entry, so entries are zero-based positions.
        ''' </summary>
        Protected _CurrentPageIndexs As IEnumerable(Of Integer)
        Protected _CurrentRecord As String

        Public Sub New(ByVal formular As FormularProject)
            Me.formular = formular
        End Sub

        Public Sub SetPrintDocument(ByVal doc As PrintDocument, ByVal totalPageCountPerRecord As Integer) Implements IModifyablePrintInstructionContext.SetPrintDocument
            ' Only the printer name is kept; the document itself is not stored.
            Me._printerName = doc.PrinterSettings.PrinterName
            Me._totalPageCountPerRecord = totalPageCountPerRecord
        End Sub
        Public Sub SetCurrentPrintJob(ByVal pageIndexes As IEnumerable(Of Integer), ByVal recordName As String) Implements IModifyablePrintInstructionContext.SetCurrentPrintJob
            Me._CurrentPageIndexs = pageIndexes
            Me._CurrentRecord = recordName
        End Sub

        Public MustOverride ReadOnly Property CanDisableShowPrintInstructions() As Boolean Implements IPrintInstructionContext.CanDisableShowPrintInstructions
        Public MustOverride Property DisableShowPrintInstructions() As Boolean Implements IPrintInstructionContext.DisableShowPrintInstructions
        Public MustOverride ReadOnly Property CanModifyShowPrintInstructionsForEveryPage() As Boolean Implements IPrintInstructionContext.CanModifyShowPrintInstructionsForEveryPage
        Public MustOverride Property ShowPrintInstructionsForEveryPage() As Boolean Implements IPrintInstructionContext.ShowPrintInstructionsForEveryPage
        Public MustOverride ReadOnly Property CurrentPage() As Integer? Implements IPrintInstructionContext.CurrentPage
        Public MustOverride ReadOnly Property CurrentRecord() As String Implements IPrintInstructionContext.CurrentRecord

        Public ReadOnly Property PaperAlignIsHorizontal() As Boolean Implements IPrintInstructionContext.PaperAlignIsHorizontal
            Get
                ' On continuous paper the orientation comes from the printer's configured
                ' alignment, and only ContinuousPaperHorizontal counts as horizontal; otherwise
                ' the form's own format decides.
                If Me.PrintOnContinuousPaper Then
                    Return Context.Config.PrinterPaperAlign(Me.PrinterName) = Settings.PaperAligns.ContinuousPaperHorizontal
                Else
                    Return Me.formular.Format.IsHorizontal
                End If
            End Get
        End Property
        Public ReadOnly Property PrintOnContinuousPaper() As Boolean Implements IPrintInstructionContext.PrintOnContinuousPaper
            Get
                Return Settings.IsContinuousPaper(Context.Config.PrinterPaperAlign(Me.PrinterName))
            End Get
        End Property
        Public ReadOnly Property PrintWithBackground() As Boolean Implements IPrintInstructionContext.PrintWithBackground
            Get
                Return Me.formular.Flags(FormularProject.FormularProjectFlags.PrintWithSchablone)
            End Get
        End Property
        Public ReadOnly Property PrinterName() As String Implements IPrintInstructionContext.PrinterName
            Get
                Return Me._printerName
            End Get
        End Property
    End Class

    Public Class SimplePrintInstructionContextImpl
        Inherits PrintInstructionContextBase

        Public Sub New(ByVal formular As FormularProject)
            MyBase.New(formular)
        End Sub

        Public Overrides ReadOnly Property CanDisableShowPrintInstructions() As Boolean
            Get
                ' With one page per record this is always True; with 3 pages and per-page
                ' instructions on, it is False. Or evaluates both sides.
                Return Me._totalPageCountPerRecord = 1 Or Me.ShowPrintInstructionsForEveryPage = False
            End Get
        End Property
        Public Overrides Property DisableShowPrintInstructions() As Boolean
            Get
                ' Reads as disabled only when the global flag is off and per-page mode is off.
                ' Setting True while per-page mode is on still reads back False.
                Return Not Context.Config(Settings.FlagProperties.ShowPrintInstructions) And Not Me.ShowPrintInstructionsForEveryPage
            End Get
            Set(ByVal value As Boolean)
                ' The config stores the inverse, "show instructions", so the value is negated.
                Context.Config(Settings.FlagProperties.ShowPrintInstructions) = Not value
            End Set
        End Property
        Public Overrides ReadOnly Property CanModifyShowPrintInstructionsForEveryPage() As Boolean
            Get
                Return Me._totalPageCountPerRecord > 1
            End Get
        End Property
        Public Overrides Property ShowPrintInstructionsForEveryPage() As Boolean
            Get
                ' Kept on the form project, not in the global config.
                Return Me.formular.Flags(FormularProject.FormularProjectFlags.PrintPagesIndividually)
            End Get
            Set(ByVal value As Boolean)
                Me.formular.Flags(FormularProject.FormularProjectFlags.PrintPagesIndividually) = value
            End Set
        End Property
        Public Overrides ReadOnly Property CurrentPage() As Integer?
            Get
                'MSDN: Nullable types improve the precedence rules
                'MSDN: * if condition1 is True, the result of expression1 is returned 
                'MSDN: * Otherwise, if condition2 is True, the result of expression2 is returned. 
                'MSDN: * Otherwise, the result of expression_N is returned.
                If Me.CanModifyShowPrintInstructionsForEveryPage And Me.ShowPrintInstructionsForEveryPage Then
                    ' Only the first index is used, turned into a 1-based page number: indexes {2}
                    ' give page 3.
                    Return Me._CurrentPageIndexs.First + 1
                Else
                    Return Nothing
                End If

            End Get
        End Property
        Public Overrides ReadOnly Property CurrentRecord() As String
            Get
                ' Simple printing never names a record, so the window shows none.
                Return Nothing
            End Get
        End Property
    End Class

    Public Class SerialPrintInstructionContextImpl
        Inherits PrintInstructionContextBase

        Public Sub New(ByVal formular As FormularProject)
            MyBase.New(formular)
        End Sub

        ''' <summary>
        ''' Serial printing always shows the instructions and never switches to per-page mode; both
        ''' setters ignore their value.
        ''' </summary>
        Public Overrides ReadOnly Property CanDisableShowPrintInstructions() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides Property DisableShowPrintInstructions() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
                'ignored 
            End Set
        End Property
        Public Overrides ReadOnly Property CanModifyShowPrintInstructionsForEveryPage() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides Property ShowPrintInstructionsForEveryPage() As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
                'ignored
            End Set
        End Property
        Public Overrides ReadOnly Property CurrentPage() As Integer?
            Get
                'MSDN: Nullable types improve the precedence rules
                'MSDN: * if condition1 is True, the result of expression1 is returned 
                'MSDN: * Otherwise, if condition2 is True, the result of expression2 is returned. 
                'MSDN: * Otherwise, the result of expression_N is returned.
                If Me._totalPageCountPerRecord > 1 And Me._CurrentPageIndexs.Count = 1 Then
                    Return Me._CurrentPageIndexs.First + 1
                Else
                    Return Nothing
                End If
            End Get
        End Property
        Public Overrides ReadOnly Property CurrentRecord() As String
            Get
                ' Both an empty string and Nothing compare equal to "" in Visual Basic, so either
                ' gives Nothing.
                If Me._CurrentRecord <> "" Then
                    Return Me._CurrentRecord
                Else
                    Return Nothing
                End If
            End Get
        End Property
    End Class
End Namespace
