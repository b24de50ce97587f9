' Groups the application's named trace sources into one object. The constructor creates each
' TraceSource once under a fixed name and exposes it read-only, so callers log IO, startup and
' data-connection events through a shared instance.
Namespace App.Core.Diag

Public Class Logging
    Public Enum DataConenctProviderEvent
        OpenCloseConnection
        ConnectionCache
        Hibernate
    End Enum

    Public Enum IOEvent
        ThubnailUpdated
        DeleteTmpFileFailed
        AddTmpFile
        DeleteTmpFile
        DeleteUnusedTmpFiles
    End Enum

    Private ReadOnly _IO As Diagnostics.TraceSource
    Private ReadOnly _StartupService As Diagnostics.TraceSource
    Private ReadOnly _DataConnectProvider As Diagnostics.TraceSource

  Public ReadOnly Property IO As Diagnostics.TraceSource
    Get
      Return _IO
    End Get
  End Property

  Public ReadOnly Property StartupService As Diagnostics.TraceSource
    Get
      Return _StartupService
    End Get
  End Property


  Public ReadOnly Property DataConnectProvider As Diagnostics.TraceSource
    Get
      Return _DataConnectProvider
    End Get
  End Property

  ''' <summary>
  ''' These names are the keys under which the application configuration can attach listeners and
  ''' set switch levels for each source.
  ''' </summary>
  Public Sub New()
    _IO = New Diagnostics.TraceSource("IO")
      _StartupService = New Diagnostics.TraceSource("StartupService")
      _DataConnectProvider = New Diagnostics.TraceSource("DataConnectProvider")
    End Sub
End Class

End Namespace
