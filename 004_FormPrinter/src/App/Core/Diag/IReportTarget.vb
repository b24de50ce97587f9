Imports FormPrinter.App.Common

Namespace App.Core.Diag

''' <summary>
''' Posts the XML as the form field "ErrorXML". Only a 2xx answer counts as success. Any exception
''' gives False.
''' </summary>
Public Class NetworkReportTarget : Implements IReportTarget

  Public Function ReportError(errorData As [String]) As Boolean Implements IReportTarget.ReportError

    Try
      ' Variante Internet
      ' The address comes from the settings (Weblinks). A status other than 2xx throws.
      Using client As New Net.WebClient()
        client.UploadValues(Configuration.Weblinks.PHP_ReportError,
            New Collections.Specialized.NameValueCollection From {{"ErrorXML", errorData}})
      End Using
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

End Class

Public Class DebugReportTarget : Implements IReportTarget

  Public Function ReportError(errorData As [String]) As Boolean Implements IReportTarget.ReportError
    ' Stops in the debugger so errorData can be inspected. Always reports success.
    Debugger.Break()
    Return True
  End Function

End Class

Public Class NoReportTarget : Implements IReportTarget

  Function ReportError(errorData As String) As Boolean Implements IReportTarget.ReportError
    ' Reports success without sending anything, so callers cannot tell that nothing was delivered.
    Return True
  End Function
End Class

End Namespace
