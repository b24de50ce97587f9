' Builds XML error reports and hands them to a replaceable report target. ReportError starts
' ReportErrorSynchron on a new thread. Both paths end in SendErrorInternal, which filters by error
' ID, calls GenerateErrorXML and passes the text to the shared ReportTarget. GenerateErrorXML
' fills a skeleton with version, license, CPU, the exception chain, the loaded assemblies, the
' DLLs on disk and additional infos. It passes exception texts, stack traces, assembly names and
' additional infos through FilterPath, which replaces the application folder, the user profile and
' the user name with length tags. ReportTarget starts as NoReportTarget, so nothing leaves the
' process until another target is assigned.
Imports System.Xml.Linq
Imports FormPrinter.App.Common.Bridge32
Imports FormPrinter.App.Common.Network


Namespace App.Core.Diag
Public Class ErrorReport

  ''' <summary>
  ''' FilterPath replaces this fixed path with the tag [Projektpfad] first, before it looks at the
  ''' folders found at run time.
  ''' </summary>
  Private Const projectPath As String = "C:\Users\Jane Doe\FormPrinter\Programieren\FormPrinter"

  ''' <summary>
  ''' Shared by all callers. SendErrorInternal reads it for each report, so a newly assigned target
  ''' is used from the next report on. Implementations return True for success.
  ''' </summary>
  Public Shared Property ReportTarget As IReportTarget

  ' Can be set to true if the Software hase some critical bugs and we need more so sneek special bug reports.
  ' Normaly false because a explicite User report has some more usefull data like a description about the problems etc.
  Private Shared ReadOnly Property SendImplizitError As Boolean
    Get
      ' Because this returns True, SendErrorInternal forwards every error ID and not just
      ' Critical.
      Return True
    End Get
  End Property


  ''' <summary>
  ''' Sets ReportTarget before any shared member runs. NoReportTarget reports success without
  ''' sending anything.
  ''' </summary>
  Shared Sub New()
    ReportTarget = New NoReportTarget()
  End Sub

#Region "Send Error (Asynchronously)"

  ''' <summary>
  ''' Each string becomes one AdditionalInfo element, and then the XML overload does the work.
  ''' </summary>
  Public Shared Sub ReportError(ErrorID As ErrorIDs, ex As Exception, StackTrace As String, ParamArray additionalInfos As String())
    ReportError(ErrorID, ex, StackTrace, ConvertAdditionalInfosToXml(additionalInfos))
  End Sub

  ''' <summary>
  ''' The send result is discarded. If ThreadLauncher.StartThread reports that the thread did not
  ''' start, the report is sent on the calling thread instead so that it is not lost.
  ''' </summary>
  Public Shared Sub ReportError(ErrorID As ErrorIDs, ex As Exception, StackTrace As String, additionalInfos As IEnumerable(Of XElement))
    Dim t = New Threading.Thread(Sub() ReportErrorSynchron(ErrorID, ex, StackTrace, additionalInfos))
    Dim started = App.Common.Utils.ThreadLauncher.StartThread(t)
    If Not started Then ReportErrorSynchron(ErrorID, ex, StackTrace, additionalInfos)
  End Sub

  Public Shared Sub ReportErrorSynchron(ErrorID As ErrorIDs, ex As Exception, StackTrace As String,
      ParamArray additionalInfos As String())
    ReportErrorSynchron(ErrorID, ex, StackTrace, ConvertAdditionalInfosToXml(additionalInfos))
  End Sub

  Public Shared Sub ReportErrorSynchron(ErrorID As ErrorIDs, ex As Exception, StackTrace As String,
      additionalInfosXml As IEnumerable(Of XElement))
    Try
      ' Every exception is swallowed, so reporting an error cannot raise a new one in the caller.
      ' The success flag from SendErrorInternal is dropped.
      SendErrorInternal(ErrorID, ex, StackTrace, additionalInfosXml)
    Catch ex2 As Exception
    End Try
  End Sub

#End Region


  ''' <summary>
  ''' An empty ParamArray gives an empty list, which GenerateErrorXML treats like no additional
  ''' infos.
  ''' </summary>
  Private Shared Function ConvertAdditionalInfosToXml(stringInfos As String()) As IEnumerable(Of XElement)
    Dim ListOfAdditionalInfos = New List(Of XElement)
    For Each item In stringInfos
      ListOfAdditionalInfos.Add(New XElement("AdditionalInfo", item))
    Next
    Return ListOfAdditionalInfos
  End Function

  ''' <summary>
  ''' Send ErrorReport
  ''' </summary>
  ''' <returns>Return if sending was successful</returns>
  Public Shared Function SendCriticalError(ex As Exception, StackTrace As String,
      Optional additionalInfos As IEnumerable(Of XElement) = Nothing) As Boolean
    ' Runs synchronously. Critical always passes the filter whatever SendImplizitError says, and
    ' the return value is the target's own success flag.
    Return SendErrorInternal(ErrorIDs.Critical, ex, StackTrace, additionalInfos)
  End Function

  Public Shared Function GetCriticalErrorContent(ex As Exception, StackTrace As String,
      Optional additionalInfos As IEnumerable(Of XElement) = Nothing) As String
    ' Returns the same XML that would be sent, without contacting ReportTarget.
    Return GenerateErrorXML(ErrorIDs.Critical, ex, StackTrace, additionalInfos)
  End Function


  ''' <summary>
  ''' Senden eines ErrorReports (wenn SendImplizitError = True)
  ''' </summary>
  ''' <returns>Return if sending was successful</returns>
  Private Shared Function SendErrorInternal(ErrorID As ErrorIDs, ex As Exception, StackTrace As String,
      Optional AdditionalInfos As IEnumerable(Of XElement) = Nothing) As Boolean
    Try
      ' Critical reports always pass, and other IDs pass only when SendImplizitError is True. A
      ' filtered-out report returns False, and so does any exception from building or sending.
      If (ErrorID = ErrorIDs.Critical OrElse SendImplizitError) Then
        Dim ErrorXML = GenerateErrorXML(ErrorID, ex, StackTrace, AdditionalInfos)
        Return ReportTarget.ReportError(ErrorXML)
      End If
      Return False
    Catch ex2 As Exception
      Return False
    End Try
  End Function

  Private Shared Function GenerateErrorXML(ErrorID As ErrorIDs, ex As Exception, StackTrace As String,
      Optional AdditionalInfos As IEnumerable(Of XElement) = Nothing) As String
    ' A failing statement is skipped and the element it would fill keeps its empty placeholder.
    ' For example, a Nothing StackTrace makes FilterPath throw and leaves StackTrace empty instead
    ' of stopping the report.
    On Error Resume Next

    If AdditionalInfos Is Nothing Then
      AdditionalInfos = New XElement() {}
    End If

    Dim xmlns = XNamespace.Get("")

    ' The skeleton declares every attribute and child with an empty value, so the With blocks
    ' below only assign Value and never have to create nodes.
    Dim xdoc = New XDocument(New XDeclaration("1.0", "utf-8", Nothing), Nothing)
    xdoc.Add(
        New XElement(xmlns.GetName("ErrorReport"), New XAttribute(xmlns.GetName("Application"), "FormPrinter"),
          New XAttribute(xmlns.GetName("Version"), ""), New XAttribute(xmlns.GetName("Edition"), ""),
          New XAttribute(xmlns.GetName("Demo"), ""), New XAttribute(xmlns.GetName("CPU"), ""),
        New XElement(xmlns.GetName("Error"), New XAttribute(xmlns.GetName("ErrorID"), ""),
          New XElement(xmlns.GetName("StackTrace"), ""), New XElement(xmlns.GetName("Assemblies"), ""),
          New XElement(xmlns.GetName("FoundAssemblies"), ""), New XElement(xmlns.GetName("AdditionalInfos"), ""))))


    ' Reparsing the serialized document gives a detached root element, and its ToString at the end
    ' is the text that gets sent.
    Dim reportElement = XElement.Parse(xdoc.ToString())

    With reportElement
      .Attribute(xmlns.GetName("Version")).Value = My.Application.Info.Version.ToString(4)
      .Attribute(xmlns.GetName("Edition")).Value = CStr(Context.LicenseManager.License.EditionKey)

      .Attribute(xmlns.GetName("Demo")).Value = CStr(Context.LicenseManager.License.IsDemo)
      ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which gives "32 Bit" or "64
      ' Bit".
      .Attribute(xmlns.GetName("CPU")).Value = $"{(If(IntPtr.Size = 4, 32, 64))} Bit"
    End With

    With reportElement.Element(xmlns.GetName("Error"))
      ' Stored as the enum's number, so FormularPrintError becomes "13".
      .Attribute(xmlns.GetName("ErrorID")).Value = CInt(ErrorID)

      If ex IsNot Nothing Then
        ' AddFirst places the exception elements ahead of StackTrace inside Error.
        Call .AddFirst(ExceptionToXml(ex))
      End If
      .Element(xmlns.GetName("StackTrace")).Value = FilterPath(StackTrace)

      ' Assemblies
      Dim AssembliesData = .Element(xmlns.GetName("Assemblies"))
      For Each Assemblie In AppDomain.CurrentDomain.GetAssemblies
        ' Lists what the running AppDomain has loaded. FoundAssemblies below lists the DLL files
        ' on disk, which may differ from this list.
        AssembliesData.Add(New XElement("Assemblie", FilterPath(Assemblie.FullName)))
      Next

      ' ToArray enumerates the lazy query from GetDllsInFolder here, and that is when each file's
      ' version is read.
      .Element(xmlns.GetName("FoundAssemblies")).Add(GetDllsInFolder().ToArray)

      ' 32-Bit Bridge
      Dim Bridge32File = Bridge32Service.Bridge32Path
      ' The helper executable is listed under Assemblies, with its file version, only when its
      ' file exists.
      If IO.File.Exists(Bridge32File) Then
        Dim Bridge32Version As String = Diagnostics.FileVersionInfo.GetVersionInfo(Bridge32File).FileVersion
        AssembliesData.Add(New XElement("Helper", FilterPath($"{Bridge32File}, Version={Bridge32Version}")))
      End If

      ' AdditionalInfos
      For Each additionalInfo In AdditionalInfos.Concat(GetAdditionalDataFromExData(ex))
        ' Copying the element stops FilterPathXml from rewriting the caller's own XElement
        ' instances.
        Dim info = New XElement(additionalInfo)
        FilterPathXml(info)
        .Element(xmlns.GetName("AdditionalInfos")).Add(info)
      Next

    End With

    Return reportElement.ToString()
  End Function

  Private Shared Function ExceptionToXml(ex As Exception) As XElement()
    Dim result = New List(Of XElement)
    If ex.Message IsNot Nothing Then result.Add(New XElement("ExceptionMessage", FilterPath(ex.Message)))
    result.Add(New XElement("ExceptionType", FilterPath(ex.[GetType]().ToString())))
    If ex.StackTrace IsNot Nothing Then result.Add(New XElement("ExceptionStackTrace", FilterPath(ex.StackTrace)))

    ' Erweiterung für Brücke 32
    Dim be = TryCast(ex, Bridge32Exception)
    ' When a Bridge32Exception carries external inner info, that info is written instead of its
    ' InnerException. Only one of the two branches ever runs.
    If be IsNot Nothing AndAlso be.ExternalInnerException IsNot Nothing Then
      Call result.Add(New XElement("InnerExceptionInfo", ExceptionInfoToXml(be.ExternalInnerException)))

    ElseIf ex.InnerException IsNot Nothing Then
      ' The recursion nests each inner exception one level deeper, so a chain of three exceptions
      ' gives an InnerException inside an InnerException.
      result.Add(New XElement("InnerException", ExceptionToXml(ex.InnerException)))
    End If

    Return result.ToArray()
  End Function

  Private Shared Function GetAdditionalDataFromExData(ex As Exception) As IEnumerable(Of XElement)
    If ex Is Nothing Then Return New List(Of XElement)()

    ' Each Data entry becomes "key: value", so key File with value a.fmp gives "File: a.fmp".
    Dim additionalInfos = ex.Data.Keys.Cast(Of Object)().
      Select(Function(key) _
        New XElement("AdditionalInfo", $"{key}: {ex.Data(key)}")
    ).ToList()

    If ex.InnerException IsNot Nothing Then
      ' Entries from the outer exception come before those from its inner exceptions.
      additionalInfos.AddRange(GetAdditionalDataFromExData(ex.InnerException))
    End If

    Return additionalInfos
  End Function

  Private Shared Function ExceptionInfoToXml(info As Bridge32ExceptionInfo) As XElement()
    Dim result = New List(Of XElement)
    ' Does the same as ExceptionToXml for info objects from the 32-bit bridge. Any missing field
    ' is simply left out.
    If info.Message IsNot Nothing Then result.Add(New XElement("ExceptionInfoMessage", FilterPath(info.Message)))
    If info.ExceptionType IsNot Nothing Then result.Add(New XElement("ExceptionInfoType", FilterPath(info.ExceptionType)))
    If info.StackTrace IsNot Nothing _
      Then result.Add(New XElement("ExceptionInfoStackTrace", FilterPath(info.StackTrace)))
    If info.InnerException IsNot Nothing Then result.Add(New XElement("InnerExceptionInfo", ExceptionInfoToXml(info.InnerException)))

    Return result.ToArray()
  End Function


  ''' <summary>
  ''' Für jedes Element und Attribut den Pfad filtern
  ''' </summary>
  Private Shared Sub FilterPathXml(ByVal elem As XElement)
    FilterPathXmlAttr(elem)

    ' Attributes are filtered at every level, but only leaf elements get their text rewritten,
    ' because setting Value on a parent would replace its child elements.
    If elem.Elements().Any() Then
      For Each subelem As XElement In elem.Elements()
        Call FilterPathXml(subelem)
      Next
    Else
      elem.Value = FilterPath(elem.Value)
    End If
  End Sub

  Private Shared Sub FilterPathXmlAttr(ByVal elem As XElement)
    For Each attr As XAttribute In elem.Attributes()
      attr.Value = FilterPath(attr.Value)
    Next
  End Sub

  ''' <summary>
  ''' Filtert den Anwendungsordner und Benutzernamen aus String heraus
  ''' </summary>
  Private Shared Function FilterPath(Text As String) As String
    Dim ApplicationDir = My.Application.Info.DirectoryPath
    Dim UserProfilDir = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
    Dim UserName = Environment.UserName

    ' Order matters. The application folder can lie inside the user profile, and the user name is
    ' part of the profile path, so replacing the user name first would stop the longer paths from
    ' matching.
    Text = Text.Replace(projectPath, "[Projektpfad]")

    Text = Text.Replace(ApplicationDir, $"[Application Path Länge={ApplicationDir.Length}]")
    ' With profile C:\Users\abc (12 characters), "C:\Users\abc\x.fmp" becomes "[UserProfile
    ' Länge=12]\x.fmp". The length is kept, so problems tied to path length stay visible.
    Text = Text.Replace(UserProfilDir, $"[UserProfile Länge={UserProfilDir.Length}]")
    Text = Text.Replace(UserName, $"[Username Länge={UserName.Length}]")

    Return Text
  End Function

  ''' <summary>
  ''' Maskiert den Pfad sodass kein Rückschluss zum realen Namen getroffen werden kann.
  ''' Dabei bleiben aber Umrechnungsfehler der Pfade erhalten
  ''' </summary>
  Public Shared Function MaskPath(path As String) As String
    If path Is Nothing Then Return Nothing
    ' Letters become A and digits become 0, while separators and other characters stay. For
    ' example, "C:\Data7\x.fmp" becomes "A:\AAAA0\A.AAA".
    path = Text.RegularExpressions.Regex.Replace(path, "[A-Za-z]", "A")
    path = Text.RegularExpressions.Regex.Replace(path, "[0-9]", "0")
    Return path
  End Function

  Private Shared Function GetDllsInFolder() As IEnumerable(Of XElement)
    Try
      Dim di As New IO.DirectoryInfo(My.Application.Info.DirectoryPath)
      ' The Select is lazy, so GetDllInfo runs only when the result is enumerated. If listing the
      ' folder throws, a single element carries the exception message instead.
      Return From xdll In di.GetFiles("*.dll") Select New XElement("FoundAssemblie", GetDllInfo(xdll))
    Catch ex As Exception
      Return {New XElement("FoundAssemblie", $"(Exception while Collect Assymblies: {ex.Message})")} '' Keine Dlls auffinden aufgrund einer Exception
    End Try

  End Function

  Private Shared Function GetDllInfo(ByVal dll As IO.FileInfo) As String
    Dim info = Diagnostics.FileVersionInfo.GetVersionInfo(dll.FullName)
    ' Combines the file name with the FileVersion from the file's version resource.
    Return $"{dll.Name}, Version={info.FileVersion}"
  End Function

  ' ReSharper disable once ClassNeverInstantiated.Global
  ' ExceptionNr passen mit FormPrinterWebsiteServer enumError ( _modelfields.inc ) ausprägung abgleichen

  ' ReSharper disable once InconsistentNaming
  Public Enum ErrorIDs
    ''' <summary>
    ''' GenerateErrorXML writes these numbers into ErrorID, so existing values must stay unchanged.
    ''' Critical (0) is the one ID that SendErrorInternal sends whatever SendImplizitError says.
    ''' </summary>
    [Unknown] = -1
    [Critical] = 0
    UserReportetError = 1
    RenderThumbnailFormularschablone = 2        ' Nicht mehr in Verwendung. Evtl für andere Proj verwenden
    UpdateVorschauT4 = 3                       ' Nicht mehr in Verwendung. Evtl für andere Proj verwenden
    DataConnect_GetWorksheets = 4
    FormularFMPLoadError = 5
    FormularFMPXLoadError = 6
    FormularFMPSaveError = 7
    FormularFMPXSaveError = 8
    NewFormular = 9
    FormularFMPXKonvertierung = 10
    FormularBildExport = 11
    FormularPDFExport = 12
    FormularPrintError = 13
    CutError = 14
    CopyError = 15
    PasteError = 16
    GenerateContentError = 17
    RenderWorkspaceError = 18
    DataConnect_LoadError = 19
    InvalidLizenzExceptionMultipage = 20
    UpdateError = 21
    LoadFormPrinterError = 22
    DataConnect_SaveError = 23
    DataConnect_OperateFuncError = 24
    DataConnect_LostConnectionError = 25
    TranslateForm_InvalidPointF = 26
    WndProcGUIError = 27
    ScanError = 28
    AutoRecognitionError = 29
    NotImplemented = 30
    Bridge32Error = 31
    ImageManipulationError = 32
    FileSystemWatcherProblem = 33
    ExportFormularError = 34
    TaskBuilderError = 35
    ShowBuildinDialogError = 36
    DataConnectSetupError = 37
    SetupWindowError = 38
    UnexpectedCalibartionError = 39

  End Enum
End Class
End Namespace
