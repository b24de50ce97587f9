' Runs a setup wizard that links the form to a DataConnect source through a data-source tab, a
' data-range tab and then a separate mapping tab. The constructor records the current undo count
' and opens an undo container. Aborting the setup, or stepping back from the data-range tab,
' undoes every step recorded after that count. ConnectionProperties follows the form's DataConnect
' provider and is disposed when it is replaced or when the setup finishes. The derived Relations
' class runs the same flow with no setup tabs of its own.
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataConnect.Provider
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports UndoRedo

Namespace Gui_FP.Gui.FPWindows.SetupWindow
    Public Class SetupWindowFile_DataConnect
        Inherits SetupWindowFile

#Region " Variable Field Constants "
        ''' <summary>
        ''' The mapping step, shown and hidden only through MappingTabVisible and never part of the
        ''' setup tab list.
        ''' </summary>
        Private ReadOnly mappingTab As IDataConnectMappingTab
        Private _MappingTabVisible As Boolean = False
        Private ReadOnly undoCountAtSetupInitializion As Integer 'The count of undos when the setup gets initialized (Nothing added since).
        Private _ConnectionProperties As IConnectionProperties
        Private _ValidStartZelle As Boolean = False
        ''' <summary>
        ''' Set by CloseDataConnect so that CompleteSetup does not write the title column to a
        ''' DataConnect that has already been removed.
        ''' </summary>
        Private userRemovedDataConnectConnection As Boolean = False
        Private ReadOnly _URManager As UndoRedoManager
#End Region

#Region " Constructor "
        Public Sub New(mappingTab As IDataConnectMappingTab)
            MyBase.New("DataConnect einrichten")
            If mappingTab Is Nothing Then Throw New ArgumentNullException("mappingTab")
            _URManager = Context.Formular.UndoRedoManager
            Me.mappingTab = mappingTab
            ' The count is taken before the container is opened, so rollback later undoes exactly
            ' the entries added during this setup.
            Me.undoCountAtSetupInitializion = URManager.UndoTitles.Count
            URManager.OpenUndoContainer(Nothing)
            Me.SynchronizeConnectionPropertiesWithDataConnectInstance()
        End Sub
#End Region

#Region " Properties "
        Public Overrides ReadOnly Property SetupWindowClass As System.Type
            Get
                Return GetType(SetupWindowDataConenct)
            End Get
        End Property
        Public Shadows Property SetupWindow As SetupWindowDataConenct
            Get
                Return CType(MyBase.SetupWindow, SetupWindowDataConenct)
            End Get
            Set(value As SetupWindowDataConenct)
                MyBase.SetupWindow = value
            End Set
        End Property
        Protected Overrides Function GetSetupTabs() As IEnumerable(Of System.Windows.Forms.TabPage)
            Dim SW = Me.SetupWindow
            ' The tab order gives data source at index 0 and data range at index 1.
            Return {SW.TP_DC_Datenquelle, SW.TP_DC_Datenbreich}
        End Function
        Public Overrides ReadOnly Property CanGoOnButtonVisible As Boolean
            Get
                ' On the data-source tab the continue button is hidden.
                If Me.CurrentSetupTab Is Me.SetupWindow.TP_DC_Datenquelle Then Return False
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
                ' Only the data-range tab also needs a valid start cell; every other tab uses the
                ' base condition alone.
                Return MyBase.CanGoOn _
                    AndAlso (Not Me.CurrentSetupTab Is Me.SetupWindow.TP_DC_Datenbreich OrElse Me.ValidStartZelle)
            End Get
        End Property
        Protected Property MappingTabVisible As Boolean
            Get
                Return Me._MappingTabVisible
            End Get
            Set(value As Boolean)
                ' Unchanged values return early, so ShowTab or HideTab is never called twice in a
                ' row.
                If value = Me.MappingTabVisible Then Exit Property
                Me._MappingTabVisible = value
                If value Then
                    Me.mappingTab.ShowTab(Me)
                Else
                    Me.mappingTab.HideTab()
                End If
            End Set
        End Property
        ''' <summary>
        ''' From the mapping tab, going back hides it and reopens the setup dialog for this same
        ''' object. From the data-range tab, all setup undo steps are rolled back before returning
        ''' to the data-source tab. If the rollback throws InvalidOperationException, the window is
        ''' closed and the setup is finalized and aborted.
        ''' </summary>
        Public Overrides Sub MovePrevious()
            If Me.MappingTabVisible Then
                Me.MappingTabVisible = False
                Dialogs.Dialogs.ShowDialog_SetupWindow(Me, Nothing)
            Else
                If Me.CurrentSetupTab Is Me.SetupWindow.TP_DC_Datenbreich Then
                    Try
                        Me.RollbackToDataConnectSetupInitializion()
                    Catch ex As InvalidOperationException
                        MsgBox("Unbekannter Fehler bei der DataConnect-Verbindung. Das Setup muss beendet werden.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                        Me.SetupWindow.Close()
                        Me.FinalizeSetup()
                        MyBase.AbortSetup()
                        Exit Sub
                    End Try
                End If
                MyBase.MovePrevious()
            End If
        End Sub
        ''' <summary>
        ''' This method is called twice. The first call shows the mapping tab. The second call
        ''' stores the column chosen in the main form's title combo box as the record title column,
        ''' records it for undo, and finalizes.
        ''' </summary>
        Public Overrides Sub CompleteSetup()
            If Me.userRemovedDataConnectConnection Then
                ' complete the setup without fiddling with absent DataConntect information (already exhausted and removed by CloseDataConnect)
                Me.FinalizeSetup()
            ElseIf Me.MappingTabVisible Then
                Context.Formular.DataConnect.DatensatzTitleColumn = _
                    Context.MainForm.CB_DC_TitelColumn.SelectedIndex
                Context.Formular.AddUndoDataConnectTitleColumn(Context.Formular.DataConnect.DatensatzTitleColumn)
                Me.FinalizeSetup()
            Else : Me.MappingTabVisible = True
            End If
        End Sub
        Public Overrides Sub AbortSetup()
            Me.RollbackToDataConnectSetupInitializion()
            Me.FinalizeSetup()
            MyBase.AbortSetup()
        End Sub
        ''' <summary>
        ''' Workbook errors are swallowed so that the undo container opened in the constructor is
        ''' still closed.
        ''' </summary>
        Private Sub FinalizeSetup()
            Try
                Me.MappingTabVisible = False
                If Me.ConnectionProperties IsNot Nothing AndAlso Me.ConnectionProperties.IsConnected Then Me.ConnectionProperties.WorkbookVisible = False
            Catch ex As Exception
                ' workbook was closed by the user
            End Try
            Try : If Me.ConnectionProperties IsNot Nothing Then Me.ConnectionProperties.Dispose()
            Catch ex As Exception
                ' workbook was closed by the user
            End Try
            Me.URManager.CloseUndoContainer()
        End Sub
        Private Sub RollbackToDataConnectSetupInitializion()
            ' For example, with 5 undo titles at start and 8 now, urCount is 3, so three steps are
            ' undone.
            Dim urCount = Me.URManager.UndoTitles.Count - Me.undoCountAtSetupInitializion
            If urCount > 0 Then
                ' The container is closed around the undo and then reopened so that later setup
                ' changes are still grouped. Redo entries are cleared so the undone setup steps
                ' cannot come back.
                Me.URManager.CloseUndoContainer()
                Me.URManager.Undo(urCount)
                Me.URManager.DeleteAllRedoElements()
                Me.URManager.OpenUndoContainer(Nothing)
            End If
            ' The undo may have swapped or removed the form's DataConnect, so the connection
            ' properties are resolved again either way.
            Me.SynchronizeConnectionPropertiesWithDataConnectInstance()
        End Sub
        Private Sub SynchronizeConnectionPropertiesWithDataConnectInstance()
            If Me.DataConnect Is Nothing Then
                Me.ConnectionProperties = Nothing
            Else : Me.ConnectionProperties = ProviderFactory.Instance.ResolveConnectionProperties(Me.DataConnect.ProviderId)
            End If
        End Sub
        Public Property ConnectionProperties As IConnectionProperties
            Get
                Return Me._ConnectionProperties
            End Get
            Set(value As IConnectionProperties)
                ' Assigning the same instance returns early so it is not disposed while still in
                ' use.
                If value Is Me.ConnectionProperties Then Exit Property
                If Me.ConnectionProperties IsNot Nothing Then Me.ConnectionProperties.Dispose()
                Me._ConnectionProperties = value
            End Set
        End Property
        Public Property ValidStartZelle As Boolean
            Get
                Return Me._ValidStartZelle
            End Get
            Set(value As Boolean)
                If value = Me.ValidStartZelle Then Exit Property
                Me._ValidStartZelle = value
                ' Refreshes the interface so the continue state from CanGoOn follows the new
                ' value.
                Me.SetupWindow.UpdateSetupInterface()
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the form's DataConnect directly. The setter first rolls back this
        ''' setup's undo steps and hibernates the old connection, then assigns the new value and
        ''' resyncs ConnectionProperties.
        ''' </summary>
        Public Property DataConnect As DataConnectManager
            Get
                Return Context.Formular.DataConnect
            End Get
            Set(value As DataConnectManager)
                If value Is Me.DataConnect Then Exit Property
                Me.RollbackToDataConnectSetupInitializion()
                If Me.DataConnect IsNot Nothing Then Me.DataConnect.HibernateConnection()
                Context.Formular.DataConnect = value
                Me.SynchronizeConnectionPropertiesWithDataConnectInstance()
            End Set
        End Property
        Public ReadOnly Property URManager As UndoRedoManager
            Get
                Return Me._URManager
            End Get
        End Property
#End Region

#Region " Methods "
        Public Sub CloseDataConnect()
            ' Assigning Nothing rolls back setup changes, hibernates the connection and drops the
            ' connection properties through the DataConnect setter.
            Me.DataConnect = Nothing
            Me.userRemovedDataConnectConnection = True
        End Sub
        ''' <summary>
        ''' A hidden workbook is made visible and brought forward, and from the mapping tab this
        ''' also steps back into the setup tabs. An already visible workbook only produces a notice
        ''' when it cannot be brought to the front.
        ''' </summary>
        Public Sub ShowWorkbook()
            If Me.ConnectionProperties Is Nothing Then Exit Sub
            If Not Me.ConnectionProperties.WorkbookVisible Then
                Me.ConnectionProperties.WorkbookVisible = True
                Me.BringWorkbookToFront()
                If Me.MappingTabVisible Then Me.MovePrevious()
            ElseIf Not Me.BringWorkbookToFront() Then
                Context.Interactions.InformUser("Die Arbeitsmappe ist bereits sichtbar.", FormPrinter.App.Common.Interactions.NotificationLevel.Normal)
            End If
        End Sub
        Private Function BringWorkbookToFront() As Boolean
            Try
                Me.ConnectionProperties.BringToFront()
                ' Success is reported as Context.RemoteControl, and any exception yields False.
                Return Context.RemoteControl
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Uses the DataConnect setup flow with an empty tab list, so the tab index starts at -1.
    ''' </summary>
    Public Class SetupWindowFile_DataConnect_Relations
        Inherits SetupWindowFile_DataConnect

#Region " Constructor "
        Public Sub New(mappingTab As IDataConnectMappingTab)
            MyBase.New(mappingTab)
            Me.CurrentSetupTabIndex = -1
        End Sub
#End Region

#Region " MyBase Overrides "
        Public Overrides ReadOnly Property SetupWindowClass As System.Type
            Get
                Return GetType(SetupWindowDataConenct)
            End Get
        End Property
        Protected Overrides Function GetSetupTabs() As IEnumerable(Of System.Windows.Forms.TabPage)
            Return {} ' no tabs in this setup page
        End Function
        Public Overrides Sub MovePrevious()
            ' With no tabs, Count - 1 is -1, which resets the index before the base handles
            ' leaving the mapping tab.
            If Me.MappingTabVisible Then Me.CurrentSetupTabIndex = Me.SetupTabs.Count - 1
            MyBase.MovePrevious()
        End Sub
#End Region

    End Class
End Namespace
