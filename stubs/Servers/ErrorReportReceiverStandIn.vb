' Stand-in for the error-report receiver (Weblinks.PHP_ReportError), which can't be had here: it
' stores each posted ErrorXML as a file in its folder.
Imports System.IO

Namespace Servers
   Public Class ErrorReportReceiverStandIn
      Private ReadOnly folder As String
      Private ReadOnly received As New List(Of String)

      Public Sub New(folder As String)
         Me.folder = folder
         Directory.CreateDirectory(folder)
      End Sub

      Public ReadOnly Property ReceivedReports As IReadOnlyList(Of String)
         Get
            SyncLock received
               Return received.ToArray()
            End SyncLock
         End Get
      End Property

      Public Sub Receive(errorXml As String)
         If errorXml Is Nothing Then Throw New ArgumentException("ErrorXML fehlt")
         SyncLock received
            Dim file = Path.Combine(folder, $"report_{received.Count + 1}.xml")
            IO.File.WriteAllText(file, errorXml)
            received.Add(file)
         End SyncLock
      End Sub
   End Class
End Namespace
