' Stand-in for COM activation (no COM under Mono/Linux).
' CreateObject and GetTypeFromProgID are found by name resolution before Microsoft.VisualBasic's
' CreateObject and System.Type's lookup: they create a class of the loaded program whose
' <ProgId(...)> attribute or full name fits the requested ProgID, so a stand-in class (see
' CalcStandIn.vb, ExcelStandIn.vb) plugs in unchanged.
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Module OfficeAutomation
   Private ReadOnly found As New Concurrent.ConcurrentDictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)

   Public Function GetTypeFromProgID(progId As String, Optional throwOnError As Boolean = False) As Type
      Dim known As Type = Nothing
      If found.TryGetValue(progId, known) Then Return known
      For Each asm In AppDomain.CurrentDomain.GetAssemblies()
         Dim types As Type()
         Try
            types = asm.GetTypes()
         Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
         Catch ex As Exception
            Continue For
         End Try
         For Each t In types
            If Not t.IsClass OrElse t.IsAbstract Then Continue For
            Dim attr = t.GetCustomAttribute(Of ProgIdAttribute)(False)
            If (attr IsNot Nothing AndAlso String.Equals(attr.Value, progId, StringComparison.OrdinalIgnoreCase)) OrElse
               String.Equals(t.FullName, progId, StringComparison.OrdinalIgnoreCase) Then
               found(progId) = t
               Return t
            End If
         Next
      Next
      If throwOnError Then Throw New COMException("Die Klasse " & progId & " ist nicht registriert.")
      Return Nothing
   End Function

   Public Function CreateObject(progId As String, Optional serverName As String = "") As Object
      Dim t = GetTypeFromProgID(progId, False)
      If t Is Nothing Then Throw New Exception("Cannot create ActiveX component.")
      Return Activator.CreateInstance(t)
   End Function

End Module
