' Drives the setup wizard that connects the form to a DataConnect data source: a source page, a
' range page, and then a separate mapping tab. The constructor opens one undo container and
' remembers the undo count, so going back from the range page or aborting can undo every change
' made during setup. ConnectionProperties holds the provider's connection for the opened workbook;
' it is disposed whenever it is replaced and again in FinalizeSetup. CompleteSetup runs twice: the
' first call shows the mapping tab, the second applies the title column and finalizes. The
' Relations subclass has no pages and goes straight to the mapping tab.
Imports FormPrinter.Gui_FP.Controls.DataConnectWorkbookFunly
Imports FormPrinter.Gui_FP.GuiLogic.OutputTasks
Imports FormPrinter.Gui_FP.GuiLogic.SetupWizardFramework
Imports FormPrinter.Gui_FP.GuiLogic.SetupWizardFramework.Pages
Imports FormPrinter.App.DbConnector
Imports FormPrinter.Gui_FP.GuiLogic.SetupWizardFramework.PrinterFlags
Imports FormPrinter.App.Core.DataConnect.Provider
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.SetupWindow
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core
Imports FormPrinter.App.Common.Interactions
Imports UndoRedo

Namespace Gui_FP.Gui.FPWindows

''' <summary>
''' Setup-Schale für die einzurichtene Dokumentvorlagen-Datei "FP_DataConnect"
''' </summary>
Public Class SetupWindowFile_DataConnect
    Inherits SetupWindowFile
    Implements ISetupFileForMappingTab


#Region "Constructor"
    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Erzeugt eine neue Instanz
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Sub New(mappingPage As IDataConnectMappingTab)
        MyBase.New("DataConnect einrichten")
        If mappingPage Is Nothing Then Throw New ArgumentNullException("mappingPage")
        ' The undo manager is captured once and used for the whole setup, including the final
        ' CloseUndoContainer.
        _urManager = Context.Formular.UndoRedoManager
        Me.mappingPage = mappingPage

        ' startende Undo-Titel speichern
        undoCountAtSetupInitializion = Manager.UndoTitles.Count

        ' beim Start des DataConnect-Wizard wird immer ein neuer Undo-Satz angelegt
        Manager.OpenUndoContainer(Nothing)
        ' Loads the provider properties and title column from any DataConnect the form already
        ' has.
        SynchronizePropertiesWithDataConnectInstance()
    End Sub

    Private ReadOnly mappingPage As IDataConnectMappingTab


#End Region

    ''' <summary>
    ''' Change only through MappingPageVisible, whose setter shows or hides the tab.
    ''' </summary>
    Private _MappingPageVisible As Boolean = False
    ''' <summary>
    ''' Number of undo titles before the setup container was opened; rollback undoes everything
    ''' recorded above this.
    ''' </summary>
    Private ReadOnly undoCountAtSetupInitializion As Integer

#Region "ISetupFileClient-Members"
    Public Overrides ReadOnly Property SetupWindowClass As Type
        Get
            Return GetType(SetupWindowDataConnect)
        End Get
    End Property

    Public Overloads Property SetupWindow As SetupWindowDataConnect
        Get
            Return DirectCast(MyBase.SetupWindow, SetupWindowDataConnect)
        End Get
        Set
            MyBase.SetupWindow = Value
        End Set
    End Property

    Protected Overrides Function GetSetupPages() As IEnumerable(Of SetupPage)
        With SetupWindow
            Return {.SP_DC_Datenquelle, .SP_DC_Datenbreich}
        End With
    End Function

    Public Overrides ReadOnly Property CanGoOnButtonVisible As Boolean
        Get
            ' The Next button is hidden on the source page whatever the base class says.
            If Me.CurrentSetupPage Is SetupWindow.SP_DC_Datenquelle Then Return False
            Return MyBase.CanGoOnButtonVisible
        End Get
    End Property

    Public Overrides ReadOnly Property GoOnButtonTitle As String
        Get
            Return "Weiter"
        End Get
    End Property

    Public Overrides ReadOnly Property CanGoOn As Boolean
        Get
            ' On the range page, Next also requires a valid start cell.
            Return MyBase.CanGoOn AndAlso
                (Me.CurrentSetupPage IsNot SetupWindow.SP_DC_Datenbreich OrElse ValidStartZelle)
        End Get
    End Property

    Protected Property MappingPageVisible As Boolean
        Get
            Return _MappingPageVisible
        End Get
        Set
            ' The equality check avoids calling ShowTab or HideTab twice for the same state.
            If value = Me.MappingPageVisible Then Return
            _MappingPageVisible = value
            If value Then mappingPage.ShowTab(Me) Else mappingPage.HideTab()
        End Set
    End Property

    Public Overrides Sub MovePrevious()
        ' Going back from the mapping tab hides it and reopens the setup window dialog instead of
        ' changing pages.
        If MappingPageVisible Then
            MappingPageVisible = False
            Dialogs.Dialogs.ShowDialog_SetupWindow(Me, Nothing)
        Else
            If Me.CurrentSetupPage Is SetupWindow.SP_DC_Datenbreich Then
                ' Undo-Kette bis einschliesslich der DataConnectSetupInitialisierung wiederholen
                Try
                    ' Returning from the range page to the source page discards all changes since
                    ' setup started.
                    RollbackToDataConnectSetupInitializion()
                Catch ex As InvalidOperationException
                    ' On failure the window is closed and the base abort is called directly, not
                    ' Me.AbortSetup, which would try the same rollback again.
                    MsgBox("Unbekannter Fehler bei der DataConnect-Verbindung. Das Setup muss beendet werden.",
                           vbCritical, Context.MsgBoxÜberschrift)
                    Me.SetupWindow.Close()
                    FinalizeSetup()
                    MyBase.AbortSetup()
                    Return
                End Try
            End If
            MyBase.MovePrevious()
        End If
    End Sub

    Public Function GetAvailableColumns() As IEnumerable(Of String) Implements ISetupFileForMappingTab.GetAvailableColumns
        ' Columns come from the current DataConnect's cache.
        Return DataConnect.ColumnCache
    End Function

    Public Property DatensatzTitleColumnIndex As Integer Implements ISetupFileForMappingTab.DatensatzTitleColumnIndex

    ''' <summary>
    ''' First call (tab hidden) only shows the mapping tab; a later call with the tab visible
    ''' applies the mapping and ends setup.
    ''' </summary>
    Public Overrides Sub CompleteSetup() Implements ISetupFileForMappingTab.CompleteSetup
        If userRemovedDataConnectConnection Then
            ' Beim Verlassen des Dialoges wurde die DataConnectConnection gelöscht
            FinalizeSetup()

        ElseIf MappingPageVisible Then

            Context.Formular.SetDataConnectUsedColumnRange()

            ' ggf. DO-Manager neu intitialisieren
            If DataConnect.DatensatzTitleColumn <> DatensatzTitleColumnIndex Then
                ' A changed title column gets its own undo container. The form's DataConnect is
                ' replaced by a new manager built from the current one and the chosen index. It is
                ' assigned to the form directly, bypassing the DataConnect setter and its
                ' rollback, and the old instance is hibernated only after the replacement.
                Manager.OpenUndoContainer("Titelspalte DataConnect")
                Dim alteDCVerb As DataConnectManager = Context.Formular.DataConnect
                Context.Formular.DataConnect = New DataConnectManager(DataConnect, DatensatzTitleColumnIndex)
                If alteDCVerb IsNot Nothing Then alteDCVerb.HibernateConnection()
                Manager.CloseUndoContainer()
            End If

            ' aktuellen Datensatz korrigieren
            Context.Formular.RefreshCurrentRecord()

            ' Ends setup, including closing the container opened in the constructor.
            FinalizeSetup()
        Else
            MappingPageVisible = True
        End If
    End Sub

    Public Overrides Sub AbortSetup() Implements ISetupFileForMappingTab.AbortSetup
        'Die Undo-Kette bis einschließlich der Ressetup-Initialisierung rückgängig machen
        RollbackToDataConnectSetupInitializion()
        FinalizeSetup()
        MyBase.AbortSetup()
    End Sub

    ''' <summary>
    ''' Errors while hiding the workbook or disposing are swallowed, so CloseUndoContainer is always
    ''' reached.
    ''' </summary>
    Private Sub FinalizeSetup()
        Try
            MappingPageVisible = False
            If ConnectionProperties IsNot Nothing AndAlso ConnectionProperties.IsConnected Then
                ConnectionProperties.WorkbookVisible = False
            End If
        Catch
        End Try

        If ConnectionProperties IsNot Nothing Then
            Try
                ConnectionProperties.Dispose()
            Catch
            End Try
        End If

        Manager.CloseUndoContainer()
    End Sub
#End Region

    Private userRemovedDataConnectConnection As Boolean = False

    Private Sub RollbackToDataConnectSetupInitializion()
        ' Undo-Kette bis einschliesslich der DataConnectSetupInitialisierung wiederholen

        Dim undoCount As Integer = Manager.UndoTitles.Count - undoCountAtSetupInitializion
        If undoCount > 0 Then
            ' The open container is closed before undoing. Afterwards the redo entries are dropped
            ' and a fresh container is opened, so later setup changes are grouped again.
            Manager.CloseUndoContainer()
            Manager.Undo(undoCount)
            Manager.DeleteAllRedoElements()
            ' beim erneuten Start des DataConntect-Wizard wird wieder ein neuer Undo-Satz angelegt
            Manager.OpenUndoContainer(Nothing)
        End If

        ' Undo can restore a different DataConnect, so the properties are reloaded from the form.
        SynchronizePropertiesWithDataConnectInstance()
    End Sub

    Private Sub SynchronizePropertiesWithDataConnectInstance()
        If DataConnect Is Nothing Then
            Me.ConnectionProperties = Nothing
            ' With no connection, the title column falls back to index 0.
            DatensatzTitleColumnIndex = 0
        Else
            Me.ConnectionProperties = ProviderFactory.Instance.ResolveConnectionProperties(DataConnect.ProviderId)
            DatensatzTitleColumnIndex = DataConnect.DatensatzTitleColumn
        End If
    End Sub

#Region "MappingPage Members"
    Private Sub cl_ISetupFileForMappingTab_MovePrevious() Implements ISetupFileForMappingTab.MovePrevious
        MovePrevious()
    End Sub
#End Region


    ''' <summary>
    ''' gibt den DataConnectInstance zurück, über die temporär geöffnete Arbeitsmappe
    ''' </summary>
    Public Property ConnectionProperties As IDataConenctConnectionProperties
        Get
            Return _ConnectionProperties
        End Get
        Set
            ' Assigning the same instance is ignored, so an in-use connection is not disposed; any
            ' other value disposes the previous one first.
            If Value Is Me.ConnectionProperties Then Return
            If ConnectionProperties IsNot Nothing Then ConnectionProperties.Dispose()
            _ConnectionProperties = Value
        End Set
    End Property

    Private _ConnectionProperties As IDataConenctConnectionProperties

    Public Property ValidStartZelle As Boolean
        Get
            Return _ValidStartZelle
        End Get
        Set
            If Value = Me.ValidStartZelle Then Return
            _ValidStartZelle = Value
            ' Refreshes the wizard buttons, since CanGoOn depends on this value on the range page.
            SetupWindow.UpdateSetupInterface()
        End Set
    End Property

    Public Property DataConnect As DataConnectManager
        Get
            ' Reads through to the form; nothing is cached here.
            Return Context.Formular.DataConnect
        End Get
        Set
            ' The setter rolls back all setup changes, hibernates the old connection, stores the
            ' new one on the form and reloads the properties.
            If Value Is [DataConnect] Then Return

            ' Undo-Kette bis einschließlich der Setup-Initialisierung rückgängig machen
            RollbackToDataConnectSetupInitializion()

            If Not [DataConnect] Is Nothing Then [DataConnect].HibernateConnection()

            Context.Formular.DataConnect = Value
            SynchronizePropertiesWithDataConnectInstance()
        End Set
    End Property

    Private _ValidStartZelle As Boolean = False

    Public ReadOnly Property Manager As UndoRedoManager
        Get
            Return _urManager
        End Get
    End Property

    Private ReadOnly _urManager As UndoRedoManager

    Public Sub CloseDataConnect()
        ' Goes through the DataConnect setter, so the rollback, hibernation and disposal of
        ' ConnectionProperties all happen. The flag makes CompleteSetup skip straight to
        ' FinalizeSetup.
        DataConnect = Nothing
        userRemovedDataConnectConnection = True
    End Sub

#Region "Excel-Arbeitsmappe"
    Public Sub ShowWorkbook() Implements ISetupFileForMappingTab.ShowWorkbook
        ' Without connection properties there is no workbook, and the call does nothing.
        If ConnectionProperties IsNot Nothing Then
            If Not ConnectionProperties.WorkbookVisible Then
                ConnectionProperties.WorkbookVisible = True
                BringWorkbookToFront()
                ' Showing the workbook while the mapping tab is open also steps back, hiding the
                ' tab and reopening the setup dialog.
                If MappingPageVisible Then MovePrevious()
            Else
                ' The user is informed only when bringing an already visible workbook to the front
                ' fails.
                If Not BringWorkbookToFront() Then
                    Context.Interactions.InformUser("Die Arbeitsmappe ist bereits sichtbar.", NotificationLevel.Information)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bringt die Excel-Arbeitsmappe vor alle anderen Fenster
    ''' </summary>
    Private Function BringWorkbookToFront() As Boolean
        ' Any exception from the provider yields False instead of propagating.
        Try
            ConnectionProperties.BringToFront()
            BringWorkbookToFront = True
        Catch ex As Exception
            BringWorkbookToFront = False
        End Try
    End Function

#End Region


End Class

''' <summary>
''' Variant with no wizard pages that opens straight on the mapping tab.
''' </summary>
Public Class SetupWindowFile_DataConnect_Relations
    Inherits SetupWindowFile_DataConnect

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Erzeugt eine Instanz
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Sub New(mappingPage As IDataConnectMappingTab)
        MyBase.New(mappingPage)
        ' With no pages, the index starts before the first page.
        Me.CurrentSetupPageIndex = -1
    End Sub

    ''' <summary>
    ''' Dokumentvorlagendatei, die mit der Setupschale eingerichtet wird
    ''' </summary>
    Public Overrides ReadOnly Property SetupWindowClass As Type
        Get
            Return GetType(SetupWindowDataConnect)
        End Get
    End Property

    Protected Overrides Function GetSetupPages() As System.Collections.Generic.IEnumerable(Of SetupPage)
        Return New SetupPage() {}
    End Function

    Public Overrides Sub MovePrevious()
        If MappingPageVisible Then
            ' Going back from the mapping tab sets the index to the last page, Count - 1, which is
            ' -1 here, before the base MovePrevious runs.
            Me.CurrentSetupPageIndex = Me.SetupPages.Count - 1
        End If
        MyBase.MovePrevious()
    End Sub


End Class
End Namespace
