' Stand-in for the licence activation server (Weblinks.UrlApi & "/activation/activate"), which
' can't be had here. It always refuses: the answer carries a Status other than "OK" and no licence.
Namespace Servers
   Public Class LicenseServerStandIn
      Public Const RefusalText As String = "Der Lizenzschlüssel wurde abgelehnt: Dieser Lizenzserver ist ein Platzhalter und stellt keine Lizenzen aus."

      Public Function Activate(form As Specialized.NameValueCollection) As String
         Return New XElement("response", New XElement("Status", RefusalText)).ToString()
      End Function
   End Class
End Namespace
