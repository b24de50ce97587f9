' Holds the program settings and loads them from config.xml, which by default sits beside the
' executable. The constructor creates the empty collections and calls SetDefaults; it does not
' load. LoadInternal then overwrites the defaults from the file. Each value is read in its own
' step through Read, so a missing or malformed part leaves only that part at its default. After
' the first load that finds the file's folder, InitConfigWatcher is called once.
' SaveAdditionalProperties and LoadAdditionalProperties write and read the same "Additional"
' element, so their element and attribute names must stay in step.
Imports System.ComponentModel
Imports System.IO
Imports AppWorkspace
Imports FormPrinter.App.Core.Advertising

Namespace App.Core.Configuration
    ''' <summary>
    ''' Second part of Settings: construction, loading of the file Save writes (config.xml in the
    ''' program folder), change notification and the settings added after the first part.
    ''' </summary>
    Partial Public Class Settings
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Combined with the application's base directory by the parameterless constructor to form
        ''' the default file path.
        ''' </summary>
        Public Const ConfigFileName As String = "config.xml"

        ''' <summary>
        ''' Flags in FlagsInternal that the user cannot change in the options.
        ''' </summary>
        Public Enum FlagPropertiesInternal
            ''' <summary>
            ''' Takes the same value as the FlagProperties member, so it addresses the same bit in
            ''' FlagsInternal.
            ''' </summary>
            ShowIntroductionToolTip = FlagProperties.ShowIntroductionToolTip
        End Enum

        ''' <summary> State of the running program that is not stored. </summary>
        Public Class SystemProperties
            ''' <summary>
            ''' One shared instance for the whole process; none of its values are written to or read
            ''' from the file.
            ''' </summary>
            Public Shared ReadOnly Property Properties As New SystemProperties

            ''' <summary> Set at the start of the shutdown, before the main window is closed. </summary>
            Public Property HackShutdownInProcess As Boolean
        End Class

        ''' <summary>
        ''' Bits switched on by SetDefaults. A loaded "Flags" element replaces the whole vector, so
        ''' a flag that is off in the file stays off even if it is listed here.
        ''' </summary>
        Private Shared ReadOnly DefaultFlags As FlagProperties() = {
            FlagProperties.MsgBildÖffnenBereich, FlagProperties.ShowScanneinweisung, FlagProperties.ShowPrintInstructions,
            FlagProperties.ShowStartupWindow, FlagProperties.ShowIntroductionToolTip, FlagProperties.MsgWrongPrintFormat,
            FlagProperties.ShowPDFAfterExport, FlagProperties.ShowFolderAfterImageExport}

        ''' <summary>
        ''' Used until LoadInternal finds a "Design" element, which is then assigned through the
        ''' SkinKey property.
        ''' </summary>
        Private _SkinKey As String = Gui_FP.Gui.Theme.[Global].SkinKeyDefault
        ''' <summary>
        ''' Keeps InitConfigWatcher to a single call when LoadInternal runs more than once.
        ''' </summary>
        Private _watcherInitialized As Boolean

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' The path is BaseDirectory joined with ConfigFileName.
        ''' </summary>
        Public Sub New()
            Me.New(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigFileName))
        End Sub

        ''' <summary>
        ''' The collections are created before SetDefaults so the load steps can Clear and refill
        ''' them. Calling LoadInternal afterwards is a separate step.
        ''' </summary>
        Public Sub New(configPath As String)
            Me.ConfigPath = configPath
            LocalIOLock = New Object
            ConfigWatcher = New FileSystemWatcher()
            _LastOpenForms = New List(Of FilePreview)
            printerPaperAligns = New Dictionary(Of String, PaperAligns)
            _Calibrations = New List(Of App.Core.Calibration.CalibrationCorrection)
            _CustomPaperSizes = New HashSet(Of App.Common.Print.CustomPaperSizeMeta)
            _UpdateSettings = New UpdatePropertys()
            _ShownCampaign = New List(Of Integer)
            SetDefaults()
        End Sub

        Private Sub SetDefaults()
            ' Starts with all 32 bits clear, so only DefaultFlags end up set. Each flag value
            ' serves as the bit mask for BitVector32's indexer.
            FlagsInternal = New Specialized.BitVector32(0)
            For Each defaultFlag In DefaultFlags
                FlagsInternal(defaultFlag) = True
            Next
            _FormSize = New Size(1024, 768)
            _WindowState = FormWindowState.Normal
            _PreferedPrinterName = DefaultPrinterMarker
            _PrintingResolution = 0 ' Index der Druckqualität in den Optionen: 0 = Qualität des Druckers
            _UseDefaultProxy = True
            _LastExportImageFileType = ".png"
            _DateOfLastCampaign = Date.MinValue
            ' Stays today's date unless LoadAdditionalProperties finds a readable FirstLaunch
            ' attribute, so the day of the first run is kept once it has been saved.
            FirstLaunch = Date.Today
        End Sub

#Region "Weitere Einstellungen"
        ''' <summary> Actions the user has performed at least once (for the advertising). </summary>
        Public Property PerformedActions As PerformedActions

        ''' <summary>
        ''' Returns without saving only when every bit of action is already set. Example: with
        ''' stored bits 0101, action 0100 gives 0101 And 0100 = 0100, so nothing happens. Action
        ''' 0010 becomes 0111 and save_async is called. A combined action with one bit still missing
        ''' is saved.
        ''' </summary>
        Public Sub SetPerformedAction(action As PerformedActions)
            If (PerformedActions And action) = action Then Return
            PerformedActions = PerformedActions Or action
            save_async()
        End Sub

        ''' <summary> Day of the first start of the program. </summary>
        Public Property FirstLaunch As Date

        ''' <summary> Campaigns shown to the user. </summary>
        Public ReadOnly Property DisplayedAdvertisings As New List(Of DisplayedAdvertising)

        ''' <summary> Font colour of new elements. </summary>
        Public Property DefaultFontColor As Color = Color.Black

        ''' <summary> Folder of the last PDF export. </summary>
        Public Property PdfExportLastFolderPath As String = ""

        ''' <summary> Key of the company whose special features apply (empty: none). </summary>
        Public Property EnableFeaturesForCompanyKey As String = ""

        ''' <summary> Calibrations of printers that apply to every form. </summary>
        Public ReadOnly Property DefaultCalibrations As New List(Of App.Core.Calibration.CalibrationMatrix)

        ''' <summary>
        ''' Hands out the live list itself, so callers see later loads and changes.
        ''' </summary>
        Public Function GetDefaultCalibrations() As IEnumerable(Of App.Core.Calibration.CalibrationMatrix)
            Return DefaultCalibrations
        End Function

        ''' <summary> The stored calibration of the device, read as the older structure the print filters use. </summary>
        Public ReadOnly Property LegacyCalibration(deviceName As String, deviceType As App.Core.Calibration.CalibrationDevice) As App.Core.Calibration.LegacyCalibrationCorrection
            Get
                ' Looks up the same device name and type through the Calibration property.
                Return Calibration(deviceName, deviceType)
            End Get
        End Property
#End Region

#Region "Laden"
        ''' <summary>
        ''' The same name is used by SaveAdditionalProperties to write the element and by
        ''' LoadInternal to find it.
        ''' </summary>
        Private Const Tag_Additional As String = "Additional"

        ''' <summary> Writes the settings of this part into the document Save builds. </summary>
        Private Sub SaveAdditionalProperties(xml As XElement)
            ' Each value is written in a form its reader parses back. PerformedActions is written
            ' as a Long for Long.Parse. FirstLaunch uses "dd.MM.yyyy" for ParseExact. The colour
            ' is an ARGB Integer, so black gives -16777216 and FromArgb restores it with its
            ' alpha. A Nothing string is written as "" because XAttribute does not accept a null
            ' value.
            Dim additional = New XElement(Tag_Additional,
                New XAttribute("PerformedActions", CLng(PerformedActions)),
                New XAttribute("FirstLaunch", FirstLaunch.ToString("dd.MM.yyyy")),
                New XAttribute("DefaultFontColor", DefaultFontColor.ToArgb()),
                New XAttribute("PdfExportLastFolderPath", If(PdfExportLastFolderPath, "")),
                New XAttribute("CompanyKey", If(EnableFeaturesForCompanyKey, "")))
            Dim advertisings = New XElement("DisplayedAdvertisings")
            For Each shown In DisplayedAdvertisings
                Dim item = New XElement("Advertising")
                ' Each advertising writes itself into its own element through the SerXMLFileFormat
                ' wrapper. DisplayedAdvertising.LoadFromXml reads it back the same way.
                shown.WriteToXml(SerXMLFileFormat.CreateFromXElement(item))
                advertisings.Add(item)
            Next
            additional.Add(advertisings)
            Dim calibrations = New XElement("DefaultCalibrations")
            For Each matrix In DefaultCalibrations
                Dim item = New XElement("Calibration")
                matrix.WriteToXml(SerXMLFileFormat.CreateFromXElement(item))
                calibrations.Add(item)
            Next
            additional.Add(calibrations)
            ' A Nothing connection string is written as "", so after a reload that entry holds ""
            ' rather than Nothing.
            Dim connections = New XElement("DbConnectionStrings")
            For Each item In DbConnectionStrings
                connections.Add(New XElement("Connection", New XAttribute("Name", item.Key), New XAttribute("ConnectionString", If(item.Value, ""))))
            Next
            additional.Add(connections)
            ' Added as a direct child of the root, where LoadInternal looks it up with
            ' xml.Element(Tag_Additional).
            xml.Add(additional)
        End Sub

        ''' <summary>
        ''' Reads the file Save writes. A missing file leaves the defaults; a part that cannot be
        ''' read keeps its default, the rest is read.
        ''' </summary>
        Private Sub LoadInternal()
            ' If the file is absent or is not well-formed XML, xml stays Nothing. Then only the
            ' scan-interface fallback and the watcher setup run, on top of the defaults.
            Dim xml As XElement = Nothing
            If File.Exists(SourcePath) Then
                Try
                    xml = XElement.Load(SourcePath)
                Catch ex As Exception
                    xml = Nothing
                End Try
            End If

            If xml IsNot Nothing Then
                ' A missing "Flags" element makes .Value throw a NullReferenceException, which
                ' Read catches, so the default flags remain.
                Read(Sub() FlagsInternal = New Specialized.BitVector32(Integer.Parse(xml.Element("Flags").Value)))
                ' If Layout or one of its attributes is missing, the attribute value is Nothing
                ' and Integer.Parse throws. _FormSize is assigned only after both parses succeed,
                ' so it stays 1024×768.
                Read(Sub() _FormSize = New Size(Integer.Parse(xml.<Layout>.@Width), Integer.Parse(xml.<Layout>.@Height)))
                Read(Sub() _WindowState = CType(Integer.Parse(xml.<Layout>.@WindowState), FormWindowState))
                ' The list is cleared before the entries are read, so a failure partway leaves
                ' only the files read so far. Stored paths are made absolute via [Global], and a
                ' path that is already in the list is skipped.
                Read(Sub()
                         _LastOpenForms.Clear()
                         For Each item In xml.Element("LastOpened").Elements("File")
                             Dim path = [Global].MakePathAbsoluteToApplication(item.@Pfad)
                             If Not _LastOpenForms.Any(Function(f) f.Path = path) Then _LastOpenForms.Add(New FilePreview(path))
                         Next
                     End Sub)
                Read(Sub()
                         With xml.Element("UpdateProperties")
                             ' A fresh object is assigned before parsing, so values from an
                             ' earlier load do not carry over. A missing required attribute leaves
                             ' this new object only partly filled. LastUpdate,
                             ' LastSearchForUpdates and SkipVersion are set only when present, and
                             ' CheckFMPX is False when absent.
                             _UpdateSettings = New UpdatePropertys()
                             _UpdateSettings.AktVersion = .@AktVersion
                             _UpdateSettings.AutoCheckUpdate = Boolean.Parse(.@AutoCheckUpdate)
                             _UpdateSettings.IsUpdated = Boolean.Parse(.@IsUpdated)
                             _UpdateSettings.DownloadSource = CType(Integer.Parse(.@download_source), UpdatePropertys.DownloadSources)
                             If .@LastUpdate IsNot Nothing Then _UpdateSettings.LastUpdate = Date.Parse(.@LastUpdate)
                             If .@LastSearchForUpdates IsNot Nothing Then _UpdateSettings.LastSearchForUpdates = Date.Parse(.@LastSearchForUpdates)
                             _UpdateSettings.CheckFMPX = .@CheckFMPX IsNot Nothing AndAlso Boolean.Parse(.@CheckFMPX)
                             If .@SkipVersion IsNot Nothing Then _UpdateSettings.SkipVersion = New Version(.@SkipVersion)
                         End With
                     End Sub)
                Read(Sub()
                         With xml.Element("ShownCampaign")
                             ' The date is parsed first and invariantly. If it fails, the earlier
                             ' campaign list is kept, because Clear has not run yet.
                             _DateOfLastCampaign = Date.ParseExact(.@date_of_last_campaign, "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture)
                             _ShownCampaign.Clear()
                             _ShownCampaign.AddRange(.Elements("campaign").Select(Function(c) Integer.Parse(c.@Id)))
                         End With
                     End Sub)
                Read(Sub()
                         With xml.Element("Proxy")
                             _UseDefaultProxy = Boolean.Parse(.@UseDefault)
                             Dim custom = .Element("CustomProxySettings")
                             ' Reset first, so a file without CustomProxySettings means no custom
                             ' proxy. Credentials are set only when a user attribute exists, and
                             ' both user and pw pass through DecryptAES.
                             _CustomProxy = Nothing
                             If custom IsNot Nothing Then
                                 _CustomProxy = New Net.WebProxy(custom.@address)
                                 If custom.@user IsNot Nothing Then
                                     _CustomProxy.Credentials = New Net.NetworkCredential(App.Common.Filesystem.Cryptography.DecryptAES(custom.@user),
                                                                                          App.Common.Filesystem.Cryptography.DecryptAES(custom.@pw))
                                 End If
                             End If
                         End With
                     End Sub)
                Read(Sub()
                         _Calibrations.Clear()
                         ' Each "Element" child is turned into a correction by
                         ' CalibrationCorrection.LoadFromXml. An exception there ends this step
                         ' with the corrections added so far.
                         For Each item In xml.Element("Kalibrierung").Elements("Element")
                             _Calibrations.Add(App.Core.Calibration.CalibrationCorrection.LoadFromXml(item))
                         Next
                     End Sub)
                Read(Sub()
                         _CustomPaperSizes.Clear()
                         For Each item In xml.Element("CustomPaperSizes").Elements("Element")
                             _CustomPaperSizes.Add(New App.Common.Print.CustomPaperSizeMeta(item.@Papername, item.@Printername))
                         Next
                     End Sub)
                ' These two values are set through their properties rather than their fields, so
                ' any logic in the setters runs during loading.
                Read(Sub() SkinKey = xml.Element("Design").Value)
                Read(Sub() PreferedPrinterName = xml.Element("PrinterName").Value)
                Read(Sub() _PrintingResolution = Integer.Parse(xml.Element("PrintingResolution").Value))
                Read(Sub()
                         printerPaperAligns.Clear()
                         For Each item In xml.Element("PrinterPageAligns").Elements("PrinterPageAlign")
                             ' Assigning through the indexer means a printer listed twice keeps
                             ' its last value.
                             printerPaperAligns(item.@Printer) = CType(Integer.Parse(item.Value), PaperAligns)
                         Next
                     End Sub)
                Read(Sub() _LastExportImageFileType = xml.Element("Export").@LastExportImageFileType)
                Read(Sub() _UsedScanInterface = App.Common.Scan.ScanFacade.FromInterfaceCode(Integer.Parse(xml.Element("ScanInterface").Value)))
                Read(Sub() _ScannerTyp = App.Common.Scan.ScannerType.GetById(Integer.Parse(xml.Element("ScannerType").Value)))
                Read(Sub() _LastMergeDruckeinweisung = CType(Integer.Parse(xml.Element("DataConnect").@LastMergeDruckeinweisung), App.Core.DataModel.FormularProject.Druckeinweisungsmodie))
                Read(Sub()
                         Dim id = Integer.Parse(xml.Element("DataConnect").@UsedDataConnectSpreadsheet)
                         ' The id 0 stands for no spreadsheet provider; any other id is resolved
                         ' by ProviderFactory.
                         _UsedDataConnectSpreadsheet = If(id = 0, Nothing, App.Core.DataConnect.Provider.ProviderFactory.GetProviderById(id))
                     End Sub)
                Read(Sub() LoadAdditionalProperties(xml.Element(Tag_Additional)))
            End If

            ' Save needs it; a fresh or unreadable file gets the first available
            Read(Sub() If _UsedScanInterface Is Nothing Then _UsedScanInterface = App.Common.Scan.ScanFacade.AvailableScanInterfaces.First())

            ' Set even when no file was read, once the defaults and the fallback are in place.
            configLoaded = True
            ' GetFullPath resolves a relative SourcePath first. If the folder does not exist, the
            ' watcher is not set up and a later load tries again.
            If Not _watcherInitialized AndAlso Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(SourcePath))) Then
                _watcherInitialized = True
                InitConfigWatcher()
            End If
        End Sub

        Private Sub LoadAdditionalProperties(additional As XElement)
            ' A file written without this element keeps every default of this part.
            If additional Is Nothing Then Return
            ' Parsed as a Long to match the CLng that SaveAdditionalProperties writes.
            Read(Sub() PerformedActions = CType(Long.Parse(additional.@PerformedActions), PerformedActions))
            Read(Sub() FirstLaunch = Date.ParseExact(additional.@FirstLaunch, "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture))
            Read(Sub() DefaultFontColor = Color.FromArgb(Integer.Parse(additional.@DefaultFontColor)))
            Read(Sub() PdfExportLastFolderPath = If(additional.@PdfExportLastFolderPath, ""))
            Read(Sub() EnableFeaturesForCompanyKey = If(additional.@CompanyKey, ""))
            Read(Sub()
                     DisplayedAdvertisings.Clear()
                     For Each item In additional.Element("DisplayedAdvertisings").Elements("Advertising")
                         DisplayedAdvertisings.Add(DisplayedAdvertising.LoadFromXml(SerXMLFileFormat.CreateFromXElement(item)))
                     Next
                 End Sub)
            Read(Sub()
                     DefaultCalibrations.Clear()
                     For Each item In additional.Element("DefaultCalibrations").Elements("Calibration")
                         DefaultCalibrations.Add(App.Core.Calibration.CalibrationMatrix.LoadFromXml(SerXMLFileFormat.CreateFromXElement(item)))
                     Next
                 End Sub)
            Read(Sub()
                     DbConnectionStrings.Clear()
                     For Each item In additional.Element("DbConnectionStrings").Elements("Connection")
                         ' A name listed twice keeps the last connection string.
                         DbConnectionStrings(item.@Name) = item.@ConnectionString
                     Next
                 End Sub)
        End Sub

        ''' <summary> Runs one reading step; a step that fails keeps the value it would set. </summary>
        Private Shared Sub Read(readStep As Action)
            ' Catches every exception type, including those thrown inside LoadFromXml calls. A bad
            ' entry therefore ends only its own step, and the following steps still run.
            Try
                readStep()
            Catch ex As Exception
            End Try
        End Sub
#End Region
    End Class
End Namespace
