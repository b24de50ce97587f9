' Stand-in for the web services of FormPrinter, which can't be had here: one HttpListener on
' 127.0.0.1 that answers the paths FormPrinter calls (its settings point Weblinks at this base URL).
'   api/activation/activate           licence server: always refuses (LicenseServerStandIn)
'   api/advertising/get_close_campaign ad service: a plain campaign (AdServiceStandIn)
'   campaigns/<id>.html               the campaign page the ad window shows
'   updates/log_*.xml                 update server: the update list (UpdateServerStandIn)
'   report/error                      error-report receiver: stores the posted ErrorXML
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Namespace Servers
   Public Class StubServer
      Implements IDisposable

      Private ReadOnly listener As New HttpListener()
      Private ReadOnly licenseServer As New LicenseServerStandIn()
      Private ReadOnly updateServer As UpdateServerStandIn
      Private ReadOnly adService As AdServiceStandIn
      Private ReadOnly reportReceiver As ErrorReportReceiverStandIn
      Private listenThread As Thread

      ''' <summary>Base URL with a trailing slash, e.g. http://127.0.0.1:8765/</summary>
      Public ReadOnly Property BaseUrl As String

      Public Sub New(port As Integer, updateVersion As Version, reportFolder As String)
         BaseUrl = $"http://127.0.0.1:{port}/"
         listener.Prefixes.Add(BaseUrl)
         updateServer = New UpdateServerStandIn(updateVersion)
         adService = New AdServiceStandIn(BaseUrl)
         reportReceiver = New ErrorReportReceiverStandIn(reportFolder)
      End Sub

      ''' <summary>The error reports received so far (paths of the stored files).</summary>
      Public ReadOnly Property ReceivedReports As IReadOnlyList(Of String)
         Get
            Return reportReceiver.ReceivedReports
         End Get
      End Property

      Public Sub Start()
         listener.Start()
         listenThread = New Thread(AddressOf Listen) With {.IsBackground = True, .Name = "StubServer"}
         listenThread.Start()
      End Sub

      Private Sub Listen()
         While listener.IsListening
            Dim context As HttpListenerContext
            Try
               context = listener.GetContext()
            Catch ex As Exception
               Return ' listener stopped
            End Try
            ThreadPool.QueueUserWorkItem(Sub() Answer(context))
         End While
      End Sub

      Private Sub Answer(context As HttpListenerContext)
         Dim path = context.Request.Url.AbsolutePath.TrimStart("/"c)
         Dim form = ReadForm(context.Request)
         Console.WriteLine($"{context.Request.HttpMethod} {context.Request.Url}")
         Try
            If path = "api/activation/activate" Then
               Reply(context, 200, "text/xml", licenseServer.Activate(form))
            ElseIf path = "api/advertising/get_close_campaign" Then
               Reply(context, 200, "application/json", adService.GetCampaign())
            ElseIf path.StartsWith("campaigns/") Then
               Reply(context, 200, "text/html", adService.GetCampaignPage(IO.Path.GetFileNameWithoutExtension(path)))
            ElseIf path.StartsWith("updates/") AndAlso updateServer.IsUpdateList(path.Substring("updates/".Length)) Then
               Reply(context, 200, "text/xml", updateServer.GetUpdateList())
            ElseIf path = "report/error" Then
               reportReceiver.Receive(form("ErrorXML"))
               Reply(context, 200, "text/plain", "OK")
            Else
               Reply(context, 404, "text/plain", "Nicht vorhanden")
            End If
         Catch ex As Exception
            Reply(context, 500, "text/plain", ex.Message)
         End Try
      End Sub

      Private Shared Function ReadForm(request As HttpListenerRequest) As Specialized.NameValueCollection
         If Not request.HasEntityBody Then Return New Specialized.NameValueCollection()
         Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
            Return Web.HttpUtility.ParseQueryString(reader.ReadToEnd())
         End Using
      End Function

      Private Shared Sub Reply(context As HttpListenerContext, status As Integer, contentType As String, text As String)
         Dim data = Encoding.UTF8.GetBytes(text)
         context.Response.StatusCode = status
         context.Response.ContentType = contentType & "; charset=utf-8"
         context.Response.ContentLength64 = data.Length
         context.Response.OutputStream.Write(data, 0, data.Length)
         context.Response.Close()
      End Sub

      Public Sub Dispose() Implements IDisposable.Dispose
         If listener.IsListening Then listener.Stop()
         listener.Close()
      End Sub
   End Class
End Namespace
