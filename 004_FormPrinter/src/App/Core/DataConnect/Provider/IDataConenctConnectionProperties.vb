Namespace App.Core.DataConnect.Provider
  ''' <summary>
  ''' Inherits IDisposable, so connection objects must be disposed when no longer needed.
  ''' </summary>
  Public Interface IDataConenctConnectionProperties
    Inherits IDisposable

    ReadOnly Property Id As Integer
    ReadOnly Property IsReadOnly As Boolean
    ReadOnly Property IsConnected As Boolean

    ''' <summary>
    ''' Pfad der Arbeitsmappe, "" für eine neue, noch nicht gespeicherte Arbeitsmappe
    ''' </summary>
    ReadOnly Property WorkbookPath As String
    Property WorkbookVisible As Boolean

    Function GetWorksheets() As IEnumerable(Of String)

    Sub BringToFront()

  End Interface
End Namespace
