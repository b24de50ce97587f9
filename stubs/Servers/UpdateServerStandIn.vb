' Stand-in for the update server (Weblinks.UrlUpdates & "log_free.xml" / "log_pay.xml" /
' "log_business.xml"), which can't be had here. It serves an update list in the form the Updates
' dialog reads, with one update of the version it was started with; it offers no files to download.
Namespace Servers
   Public Class UpdateServerStandIn
      Private ReadOnly version As Version

      Public Sub New(version As Version)
         Me.version = version
      End Sub

      Public Function IsUpdateList(fileName As String) As Boolean
         Return {"log_free.xml", "log_pay.xml", "log_business.xml"}.Contains(fileName)
      End Function

      Public Function GetUpdateList() As String
         Dim v = version.ToString()
         Return New XElement("updates",
                  New XElement("last_release", v),
                  New XElement("updater_path_zip", "updater/FormPrinter_Updater.zip"),
                  New XElement("update",
                     New XAttribute("id", 1), New XAttribute("version", v), New XAttribute("dotNetVersion", "4.5"),
                     New XAttribute("updatestop", "false"), New XAttribute("newUpdater", "false"), New XAttribute("folder", v),
                     New XElement("description", $"FormPrinter {v}" & vbLf & "Update-Server-Platzhalter: Es werden keine Dateien angeboten."))).ToString()
      End Function
   End Class
End Namespace
