' Starts the stand-in web services (StubServer) until Enter is pressed or the process is ended.
'   FPStubServers.exe [port] [update-version] [report-folder] [forms-folder]
' The forms folder is served under /forms/ (FormServerStandIn), the campaign page links to Formular.fmpx there.
Namespace Servers
   Module Program
      Sub Main(args As String())
         Dim port = If(args.Length > 0, Integer.Parse(args(0)), 8765)
         Dim updateVersion = If(args.Length > 1, New Version(args(1)), New Version(99, 0, 0))
         Dim reportFolder = If(args.Length > 2, args(2), IO.Path.Combine(IO.Path.GetTempPath(), "FPStubServers", "reports"))
         Dim formsFolder = If(args.Length > 3, args(3), IO.Path.Combine(IO.Path.GetTempPath(), "FPStubServers", "forms"))
         IO.Directory.CreateDirectory(formsFolder)
         Using server As New StubServer(port, updateVersion, reportFolder), forms As New FormServerStandIn(port, formsFolder)
            server.Start()
            Console.WriteLine($"Stand-in-Dienste unter {server.BaseUrl} (Update-Version {updateVersion}, Fehlerberichte in {reportFolder}, Formulare aus {formsFolder})")
            If Console.IsInputRedirected Then
               Threading.Thread.Sleep(Threading.Timeout.Infinite)
            Else
               Console.ReadLine()
            End If
         End Using
      End Sub
   End Module
End Namespace
