' A view model for the print-in-stages dialog, which shows the printer, the current page range and
' record, and lets the user toggle PrintInStages. Interface consumers get read-only views of the
' public auto-properties, while the code that owns the model can set them. Of all the properties,
' only PrintInStages raises PropertyChanged. Showing the dialog is delegated to a stored function.
' CreateWithDefaultView or SetShowDialogFunc must set that function before ShowDialog is called.
Imports System.ComponentModel
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.GuiLogic.OutputTasks
    Public Class PrintInStageModel
        Implements IPrintInStageModel, INotifyPropertyChanged

        ''' <summary>
        ''' Keeping the display step as a function lets the model stay independent of the concrete
        ''' view; it is Nothing until one of the two setters runs.
        ''' </summary>
        Private showDialogFunc As System.Func(Of System.Windows.Forms.DialogResult)

        ''' <summary>
        ''' The lambda captures result, so each call to ShowDialog builds a fresh view bound to this
        ''' same model instance and disposes it once the modal dialog returns.
        ''' </summary>
        Public Shared Function CreateWithDefaultView(ownerWindow As IWin32Window) As PrintInStageModel
            Dim result = New PrintInStageModel
            result.SetShowDialogFunc(
                Function()
                    Using view = New Gui.FPWindows.PrintInStageView(result)
                        Return view.ShowDialog(ownerWindow)
                    End Using
                End Function)
            Return result
        End Function

        Public Sub SetShowDialogFunc(showDialogFunc As System.Func(Of DialogResult))
            Me.showDialogFunc = showDialogFunc
        End Sub

        ''' <summary>
        ''' The interface members are implemented privately and simply forward to the public
        ''' properties, so callers holding only IPrintInStageModel cannot change these values.
        ''' </summary>
        Private ReadOnly Property IPrintInStageModel_CanModifyPrintInStages As Boolean Implements IPrintInStageModel.CanModifyPrintInStages
            Get
                Return CanModifyPrintInStages
            End Get
        End Property

        Private ReadOnly Property IPrintInStageModel_PrinterName As String Implements IPrintInStageModel.PrinterName
            Get
                Return PrinterName
            End Get
        End Property

        Private ReadOnly Property IPrintInStageModel_DisplayCurrentPageNumber As Boolean Implements IPrintInStageModel.DisplayCurrentPageNumber
            Get
                Return DisplayCurrentPageNumber
            End Get
        End Property

        Private ReadOnly Property IPrintInStageModel_CurrentPageNumberFrom As Integer? Implements IPrintInStageModel.CurrentPageNumberFrom
            Get
                Return CurrentPageNumberFrom
            End Get
        End Property

        Private ReadOnly Property IPrintInStageModel_CurrentPageNumberTo As Integer? Implements IPrintInStageModel.CurrentPageNumberTo
            Get
                Return CurrentPageNumberTo
            End Get
        End Property

        Private ReadOnly Property IPrintInStageModel_CurrentRecord As String Implements IPrintInStageModel.CurrentRecord
            Get
                Return CurrentRecord
            End Get
        End Property

        ''' <summary>
        ''' These auto-properties raise no PropertyChanged, so a bound view only sees their values
        ''' as they were when it read them.
        ''' </summary>
        Public Overridable Property CanModifyPrintInStages As Boolean

        Public Overridable Property PrinterName As String

        Public Overridable Property DisplayCurrentPageNumber As Boolean

        Public Overridable Property CurrentPageNumberFrom As Integer?

        Public Overridable Property CurrentPageNumberTo As Integer?

        Public Overridable Property CurrentRecord As String

        Private _printInStages As Boolean

        Public Overridable Property PrintInStages As Boolean Implements IPrintInStageModel.PrintInStages
            Get
                Return _printInStages
            End Get
            Set(value As Boolean)
                ' The equality guard means assigning the current value again raises no event, so
                ' listeners only hear real changes.
                If value = PrintInStages Then
                    Return
                End If
                _printInStages = value
                OnPropertyChanged("PrintInStages")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' Throws if no show function was set, because showDialogFunc is still Nothing.
        ''' </summary>
        Public Function ShowDialog() As DialogResult
            Return showDialogFunc.Invoke()
        End Function

    End Class
End Namespace
