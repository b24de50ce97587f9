' Stand-in for the web server FormPrinter downloads forms from (OpenFormularServiceImpl: a link
' "url=..." of a campaign page), which can't be had here: one HttpListener on 127.0.0.1 that serves
' the files of a folder under http://127.0.0.1:<port>/forms/<file name> (e.g. a .zip holding a .fmpx).
Imports System.IO
Imports System.Net
Imports System.Threading

Namespace Servers
   Public Class FormServerStandIn
      Implements IDisposable

      Private ReadOnly listener As New HttpListener()
      Private ReadOnly folder As String

      ''' <summary>Base URL of the forms, with a trailing slash, e.g. http://127.0.0.1:8766/forms/</summary>
      Public ReadOnly Property FormsUrl As String

      Public Sub New(port As Integer, folder As String)
         Me.folder = folder
         FormsUrl = $"http://127.0.0.1:{port}/forms/"
         listener.Prefixes.Add(FormsUrl)
         listener.Start()
         Dim t As New Thread(AddressOf Listen) With {.IsBackground = True, .Name = "FormServerStandIn"}
         t.Start()
      End Sub

      Private Sub Listen()
         While listener.IsListening
            Dim context As HttpListenerContext
            Try
               context = listener.GetContext()
            Catch ex As Exception
               Return ' listener stopped
            End Try
            Dim file = Path.Combine(folder, Path.GetFileName(Uri.UnescapeDataString(context.Request.Url.AbsolutePath)))
            Using response = context.Response
               If IO.File.Exists(file) Then
                  Dim data = IO.File.ReadAllBytes(file)
                  response.ContentType = "application/octet-stream"
                  response.ContentLength64 = data.Length
                  response.OutputStream.Write(data, 0, data.Length)
               Else
                  response.StatusCode = 404
               End If
            End Using
         End While
      End Sub

      Public Sub Dispose() Implements IDisposable.Dispose
         listener.Close()
      End Sub
   End Class
End Namespace
