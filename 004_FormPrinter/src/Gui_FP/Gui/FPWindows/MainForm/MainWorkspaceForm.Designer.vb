Namespace Gui_FP.Gui.FPWindows.MainForm
Partial Public NotInheritable Class MainWorkspaceForm 'Do not modify the accessibility modifier of this class declaration
    Inherits System.Windows.Forms.Form
    Implements IDataConnectMappingTab

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Loggers"

    Private Shared ReadOnly initializationLogger As log4net.ILog = _
  log4net.LogManager.GetLogger(GetType(Context).Assembly, "Initialization")
    Private Shared ReadOnly eventLogger As log4net.ILog = _
      log4net.LogManager.GetLogger(GetType(Context).Assembly, "Event")
    Private Shared ReadOnly formularLogger As log4net.ILog = _
       log4net.LogManager.GetLogger(GetType(Context).Assembly, "Formular")
    Private Shared ReadOnly guiLogger As log4net.ILog = _
      log4net.LogManager.GetLogger(GetType(Context).Assembly, "Gui")
    Private Shared ReadOnly clipboardLogger As log4net.ILog = _
      log4net.LogManager.GetLogger(GetType(Context).Assembly, "Clipboard")
    Private Shared ReadOnly autoRecogningLogger As log4net.ILog = _
      log4net.LogManager.GetLogger(GetType(Context).Assembly, "AutoRecogning")

#End Region

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then

                If Not (components Is Nothing) Then
                    components.Dispose()
                    DisposeInternal()
                End If

            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
