Imports System.Net.Http

Namespace App.Common.IOTools
   ''' <summary>
   ''' Creates the HttpClients of the program, configured from the settings (proxy, timeout).
   ''' </summary>
   Public Interface IHttpClientFactory
      Function CreateHttpClient() As HttpClient
   End Interface
End Namespace
