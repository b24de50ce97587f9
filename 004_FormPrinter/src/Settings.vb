Imports System.IO
Imports System.Globalization
Imports System.Threading

Namespace App.Core.Configuration
Partial Public Class Settings
    Implements IDisposable

    ''' <summary>
    ''' Sheet-feed values run in blocks of eight per position: Left 9 to 16, Center 17 to 24,
    ''' Right 25 to 32. Inside a block, plain and Flip alternate for 0°, 90°, 180° and 270°, so
    ''' Center180 = 17 + 4 = 21.
    ''' </summary>
    Public Enum ScannerTypes
        ''' <summary>
        ''' Scannertype unknown or undefined
        ''' </summary>
        Unknown = 0

        ''' <summary>
        ''' Old/new Flat-bed scanner with paper feed from below (Bottom). Documents starts in the left side
        ''' </summary>
        BottomLeft = 1
        ''' <summary>
        ''' Old/new Flat-bed scanner with paper feed from below (Bottom). Documents starts in the right side
        ''' </summary>
        BottomRight = 2

        ''' <summary>
        ''' Old/new Flat-bed scanner with paper feed from below (Bottom) on a vertikal position. Document start on the top side.
        ''' </summary>
        BottomLeftVertikal = 3
        ''' <summary>
        ''' Old/new Flat-bed scanner with paper feed from below (Bottom) on a vertikal position. Document start on the bottom side.
        ''' </summary>
        BottomRightVertikal = 4

        ''' <summary>
        ''' Old/new Flat-bed scanner with paper feed from above (Top). Documents starts in the left side
        ''' </summary>
        TopLeft = 5
        ''' <summary>
        ''' Old/new Flat-bed scanner with paper feed from above (Top). Documents starts in the right side
        ''' </summary>
        TopRight = 6

        ''' <summary>
        ''' Old/new Flat-bed scanner with paper feed from above (Top) on a vertikal position. Document start on the top side.
        ''' </summary>
        TopLeftVertikal = 7
        ''' <summary>
        ''' Old/new Flat-bed scanner with paper feed from above (Top) on a vertikal position. Document start on the bottom side.
        ''' </summary>
        TopRightVertikal = 8

        ''' <summary>
        ''' Document store or wait at the left scanner side. Backside readed from top left corner after transletaion 0°
        ''' </summary>
        SheetFeedScannerLeft0 = 9
        ''' <summary>
        ''' Document store or wait at the left scanner side. Frontside readed from top left corner after transletaion 0°
        ''' </summary>
        SheetFeedScannerLeftFlip0 = 10
        ''' <summary>
        ''' Document store or wait at the left scanner side. Backside readed from top left corner after transletaion 90°
        ''' </summary>
        SheetFeedScannerLeft90 = 11
        ''' <summary>
        ''' Document store or wait at the left scanner side. Frontside readed from top left corner after transletaion 90°
        ''' </summary>
        SheetFeedScannerLeftFlip90 = 12

        ''' <summary>
        ''' Document store or wait at the left scanner side. Backside readed from top left corner after transletaion 180°
        ''' </summary>
        SheetFeedScannerLeft180 = 13
        ''' <summary>
        ''' Document store or wait at the left scanner side. Frontside readed from top left corner after transletaion 180°
        ''' </summary>
        SheetFeedScannerLeftFlip180 = 14
        ''' <summary>
        ''' Document store or wait at the left scanner side. Backside readed from top left corner after transletaion 270°
        ''' </summary>
        SheetFeedScannerLeft270 = 15
        ''' <summary>
        ''' Document store or wait at the left scanner side. Frontside readed from top left corner after transletaion 270°
        ''' </summary>
        SheetFeedScannerLeftFlip270 = 16

        ''' <summary>
        ''' Document store or wait in the center of the scanner. Backside readed from top left corner after transletaion 0°
        ''' </summary>
        SheetFeedScannerCenter0 = 17
        ''' <summary>
        ''' Document store or wait in the center of the scanner. Frontside readed from top left corner after transletaion 0°
        ''' </summary>
        SheetFeedScannerCenterFlip0 = 18
        ''' <summary>
        ''' Document store or wait in the center of the scanner. Backside readed from top left corner after transletaion 90°
        ''' </summary>
        SheetFeedScannerCenter90 = 19
        ''' <summary>
        ''' Document store or wait in the center of the scanner. Frontside readed from top left corner after transletaion 90°
        ''' </summary>
        SheetFeedScannerCenterFlip90 = 20

        ''' <summary>
        ''' Document store or wait in the center of the scanner. Backside readed from top left corner after transletaion 180°
        ''' </summary>
        SheetFeedScannerCenter180 = 21
        ''' <summary>
        ''' Document store or wait in the center of the scanner. Frontside readed from top left corner after transletaion 180°
        ''' </summary>
        SheetFeedScannerCenterFlip180 = 22
        ''' <summary>
        ''' Document store or wait in the center of the scanner. Backside readed from top left corner after transletaion 270°
        ''' </summary>
        SheetFeedScannerCenter270 = 23
        ''' <summary>
        ''' Document store or wait in the center of the scanner. Frontside readed from top left corner after transletaion 270°
        ''' </summary>
        SheetFeedScannerCenterFlip270 = 24

        ''' <summary>
        ''' Document store or wait at the right scanner side. Backside readed from top left corner after transletaion 0°
        ''' </summary>
        SheetFeedScannerRight0 = 25
        ''' <summary>
        ''' Document store or wait at the right scanner side. Frontside readed from top left corner after transletaion 0°
        ''' </summary>
        SheetFeedScannerRightFlip0 = 26
        ''' <summary>
        ''' Document store or wait at the right scanner side. Backside readed from top left corner after transletaion 90°
        ''' </summary>
        SheetFeedScannerRight90 = 27
        ''' <summary>
        ''' Document store or wait at the right scanner side. Frontside readed from top left corner after transletaion 90°
        ''' </summary>
        SheetFeedScannerRightFlip90 = 28

        ''' <summary>
        ''' Document store or wait at the right scanner side. Backside readed from top left corner after transletaion 180°
        ''' </summary>
        SheetFeedScannerRight180 = 29
        ''' <summary>
        ''' Document store or wait at the right scanner side. Frontside readed from top left corner after transletaion 180°
        ''' </summary>
        SheetFeedScannerRightFlip180 = 30
        ''' <summary>
        ''' Document store or wait at the right scanner side. Backside readed from top left corner after transletaion 270°
        ''' </summary>
        SheetFeedScannerRight270 = 31
        ''' <summary>
        ''' Document store or wait at the right scanner side. Frontside readed from top left corner after transletaion 270°
        ''' </summary>
        SheetFeedScannerRightFlip270 = 32
    End Enum

    Public Enum ScanInterface
        WIA = 0
        TWAIN = 1
        ''' <summary>
        ''' Codes of the two WIA implementations behind WIA (in-process WIA 2.0 / helper WIA_XP).
        ''' </summary>
        WIA_Vista = 2
        WIA_XP = 3
    End Enum

    ''' <summary>
    ''' Save writes these as integers under PrinterPageAligns, so renumbering a member changes
    ''' what stored files mean.
    ''' </summary>
    Public Enum PaperAligns
        Unknown = 0

        Left = 1

        Center = 2

        Right = 3

        ContinuousPaperHorizontal = 4

        ContinuousPaperVertical = 5

    End Enum

    ''' <summary>
    ''' This Value is stored in the config file. Modifiing is not recommended!
    ''' </summary>
    Public Enum FlagProperties
        ''' <summary>Usser wants to know the max Bereich for a Formatelement</summary>
        MsgBildÖffnenBereich = 1
        ShowScanneinweisung = 2
        ShowPrintInstructions = 4
        ShowStartupWindow = 8
        PrinterPaperFeedOnTheBack = 16
        ShowIntroductionToolTip = 32
        ''' <summary>
        ''' Beim Schließen auch bei Änderungen ohne Inhalt (z.B. nur Druckeinstellungen) nachfragen.
        ''' A new flag needs a single bit that no member uses yet.
        ''' </summary>
        WarnByAllUnsavedFormularChanges = 64
        MsgWrongPrintFormat = 128
        SendImplizitErrorReport = 256
        ''' <summary>Nach einem Export soll der Export in einem Viewer geöffnet werden</summary>
        ShowPDFAfterExport = 512
        ''' <summary>Nach einem Export soll der Export-Ordner im Explorer geöffnet werden</summary>
        ShowFolderAfterImageExport = 1024
        ScannerCalibrationSuggested = 2048
        CalibrationLocationMessageDisplayed = 4096
        ''' <summary>Beim PDF-Export alle Datensätze in eine Datei schreiben (sonst eine Datei je Datensatz)</summary>
        ExportAllRecordsInOneFile = 8192
    End Enum

    Public Const DefaultScannerName As String = "DefaultScanner"

    Private ReadOnly ConfigPath As String
    Private _SourcePath As String

    Private _ShownCampaign As List(Of Integer)
    Private _LastOpenForms As List(Of FilePreview)
    ''' <summary>
    ''' This dictionary contains the paper align for lastly selected printers.
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly printerPaperAligns As Dictionary(Of String, PaperAligns)

    ''' <summary>
    ''' Public accessible flags
    ''' </summary>
    ''' <remarks></remarks>
    Public FlagsInternal As Specialized.BitVector32

    ''' <summary>
    ''' Contains the Papername and the appropriate printername for stored Custum-PaperSizes
    ''' </summary>
    ''' <remarks></remarks>
    Private _CustomPaperSizes As HashSet(Of App.Common.Print.CustomPaperSizeMeta)
    Private _FormSize As Size
    ''' <summary>
    ''' Dateityp, an merkt bei dem Grafik Export verwendet wurde
    ''' </summary>
    ''' <remarks></remarks>
    Private _LastExportImageFileType As String
    Private _LastMergeDruckeinweisung As App.Core.DataModel.FormularProject.Druckeinweisungsmodie
    Private _Calibrations As List(Of App.Core.Calibration.CalibrationCorrection)
    Public Const DefaultPrinterMarker As String = "(Standarddrucker verwenden)"
    Private _PreferedPrinterName As String
    Private _PrintingResolution As Integer
    Private _DateOfLastCampaign As Date

    Private _UpdateSettings As UpdatePropertys
    Private _UseDefaultProxy As Boolean
    Private _CustomProxy As Net.WebProxy
    Private _UsedScanInterface As App.Common.Scan.IScanInterface
    Private _ScannerTyp As App.Common.Scan.ScannerType
    Private _UsedDataConnectSpreadsheet As App.Core.DataConnect.Provider.ProviderType

    Private _WindowState As FormWindowState

    ''' <summary>
    ''' Current number of clients requesting a read lock.
    ''' </summary>
    Private READLOCKCOUNT As Integer
    ''' <summary>
    ''' Load, Save, PushLastOpenForm and RemoveLastOpenForm all lock on this object. Monitor
    ''' locks are re-entrant, so PushLastOpenForm can call RemoveLastOpenForm while holding it.
    ''' </summary>
    Private LocalIOLock As Object

    Private configLoaded As Boolean
    Private ConfigWatcher As FileSystemWatcher
    Private disposedValue As Boolean

    ''' <summary>
    ''' A fixed culture makes saved numbers independent of the user's locale. This culture uses
    ''' a comma as decimal separator, so 1.5 is written "1,5".
    ''' </summary>
    Private Shared ReadOnly parseCulture As IFormatProvider = CultureInfo.CreateSpecificCulture("de-DE")

    Private _configChangedThread As Thread
    Private ReadOnly _saveRequestLock As New Object
    Private _saveRequested As Boolean
    Private _saveWorkerActive As Boolean

#Region "Properties"
#Region "Readonly"
    Public ReadOnly Property SourcePath As String
        Get
            Return ConfigPath
        End Get
    End Property
#End Region

#Region "Flags"
    ''' <summary>
    ''' Public indexer for all userchangeable flaps.
    ''' </summary>
    ''' <param name="Item">Flag to use</param>
    Default Public Property Flag(ByVal Item As FlagProperties) As Boolean
        Get
            ' Each FlagProperties value is a single-bit mask into this vector, and Save writes
            ' the whole vector as one integer. Reusing or changing a bit value alters flags
            ' already stored in users' files.
            Return FlagsInternal(Item)
        End Get
        Set(ByVal value As Boolean)
            FlagsInternal(Item) = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Aktuell im benutzen Druckformat
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CustomPaperSizes As HashSet(Of App.Common.Print.CustomPaperSizeMeta)
        Get
            Return _CustomPaperSizes
        End Get
        Set(ByVal value As HashSet(Of App.Common.Print.CustomPaperSizeMeta))
            _CustomPaperSizes = value
        End Set
    End Property

    Public Property SkinKey As String
        Get
            Return _SkinKey
        End Get
        Set(ByVal value As String)
            ' An unknown key throws before the stored key changes. A known key switches the
            ' style at once (StartupTasks follows PropertyChanged), not only on the next Save.
            If Not Gui_FP.Gui.Theme.[Global].Style.Styles.Any(Function(skin) String.Equals(skin.SkinKey, value, StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("Dieser Skinkey ist unbekannt")
            If value <> _SkinKey Then
                _SkinKey = value
                OnPropertyChanged(NameOf(SkinKey))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Normaler Zustand der Form (also, wenn sie nicht maximiert ist)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FormSize As Size
        Get
            Return _FormSize
        End Get
        Set(ByVal value As Size)
            _FormSize = value
        End Set
    End Property

    ''' <summary>
    ''' Dateityp, an merkt bei dem Grafik Export verwendet wurde
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LastExportImageFileType As String
        Get
            Return _LastExportImageFileType
        End Get
        Set(ByVal value As String)
            _LastExportImageFileType = value
        End Set
    End Property

    Public Property LastMergeDruckeinweisung As App.Core.DataModel.FormularProject.Druckeinweisungsmodie
        Get
            Return _LastMergeDruckeinweisung
        End Get
        Set(ByVal value As App.Core.DataModel.FormularProject.Druckeinweisungsmodie)
            _LastMergeDruckeinweisung = value
        End Set
    End Property

    Public ReadOnly Property LastOpenForms As IEnumerable(Of FilePreview)
        Get
            Return _LastOpenForms
        End Get
    End Property

    ''' <summary>
    ''' Contains lastly executed calibrations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Calibrations As List(Of App.Core.Calibration.CalibrationCorrection)
        Get
            Return _Calibrations
        End Get
        Set(ByVal value As List(Of App.Core.Calibration.CalibrationCorrection))
            _Calibrations = value
        End Set
    End Property

    ''' <summary>
    ''' Name of the preferred printer
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PreferedPrinterName As String
        Get
            Return _PreferedPrinterName
        End Get
        Set(ByVal value As String)
            ' Save writes this as an element value, so Nothing is rejected here.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            _PreferedPrinterName = value
        End Set
    End Property

    ''' <summary>
    ''' Contains a list of all printers, which are stored in the config.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SavedPaperAligns As IEnumerable(Of String)
        Get
            Return printerPaperAligns.Keys
        End Get
    End Property

    ''' <summary>
    ''' Contains the default align of a page for the given printer.
    ''' Could also be an continuous paper printer.
    ''' If the printer is not known, the output is "Unknown".
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PrinterPaperAlign(ByVal printerName As String) As PaperAligns
        Get
            ' An unknown printer yields Unknown without being added, so reading never grows
            ' SavedPaperAligns. A Nothing name throws from the dictionary.
            If printerPaperAligns.ContainsKey(printerName) Then
                Return printerPaperAligns(printerName)
            Else
                Return Settings.PaperAligns.Unknown
            End If
        End Get
        Set(value As PaperAligns)
            If printerPaperAligns.ContainsKey(printerName) Then
                printerPaperAligns(printerName) = value
            Else
                printerPaperAligns.Add(printerName, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gibt an, ob der Printer der hier gedruckt, ein Endlosdrucker oder ein Einzelblattsystem ist.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsContinuousPaper(ByVal printerName As Object) As Boolean
        Get
            ' The name goes through CStr to the shared overload. A printer with no stored
            ' align gives Unknown and so returns False.
            Return IsContinuousPaper(Context.Config.PrinterPaperAlign(CStr(printerName)))
        End Get
    End Property

    Public Property PrintingResolution As Integer
        Get
            Return _PrintingResolution
        End Get
        Set(ByVal value As Integer)
            _PrintingResolution = value
        End Set
    End Property

    Public Property DateOfLastCampaign As Date
        Get
            Return _DateOfLastCampaign
        End Get
        Set(ByVal value As Date)
            _DateOfLastCampaign = value
        End Set
    End Property

    Public ReadOnly Property ShownCampaign As List(Of Integer)
        Get
            Return _ShownCampaign
        End Get
    End Property

    Public Property UpdateSettings As UpdatePropertys
        Get
            Return _UpdateSettings
        End Get
        Set(ByVal value As UpdatePropertys)
            _UpdateSettings = value
        End Set
    End Property

    Public Property UseDefaultProxy As Boolean
        Get
            Return _UseDefaultProxy
        End Get
        Set(ByVal value As Boolean)
            _UseDefaultProxy = value
        End Set
    End Property

    Public Property CustomProxy As Net.WebProxy
        Get
            Return _CustomProxy
        End Get
        Set(ByVal value As Net.WebProxy)
            _CustomProxy = value
        End Set
    End Property

    Public Property UsedScanInterface As App.Common.Scan.IScanInterface
        Get
            Return _UsedScanInterface
        End Get
        Set(ByVal value As App.Common.Scan.IScanInterface)
            _UsedScanInterface = value
        End Set
    End Property

    Public Property ScannerTyp As App.Common.Scan.ScannerType
        Get
            Return _ScannerTyp
        End Get
        Set(ByVal value As App.Common.Scan.ScannerType)
            _ScannerTyp = value
        End Set
    End Property

    Public Property UsedDataConnectSpreadsheet As App.Core.DataConnect.Provider.ProviderType
        Get
            Return _UsedDataConnectSpreadsheet
        End Get
        Set(ByVal value As App.Core.DataConnect.Provider.ProviderType)
            _UsedDataConnectSpreadsheet = value
        End Set
    End Property

    ''' <summary>
    ''' Benannte Verbindungszeichenfolgen der Datenbank-Anbindung (Name -> ODBC-ConnectionString)
    ''' </summary>
    Public ReadOnly Property DbConnectionStrings As IDictionary(Of String, String) = New Dictionary(Of String, String)

    Public Property WindowState As FormWindowState
        Get
            Return _WindowState
        End Get
        Set(ByVal value As FormWindowState)
            _WindowState = value
        End Set
    End Property
#End Region

#Region "Subs"
    Public Shared ReadOnly Property IsContinuousPaper(ByVal align As PaperAligns) As Boolean
        Get
            Select Case align
                Case Settings.PaperAligns.ContinuousPaperHorizontal, Settings.PaperAligns.ContinuousPaperVertical
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

#End Region

#Region "Systemsteuerung"

    Public Shared ReadOnly Property Instance() As Settings
        Get
            ' Created on the first access and returned on every later access.
            Static _instance As New Settings()
            Return _instance
        End Get
    End Property

    Private Sub AquireReadLock()
    End Sub

    Private Sub ReleaseReadLock()
    End Sub

    Private Sub AquireWriteLock()
    End Sub

    Private Sub ReleaseWriteLock()
    End Sub


    Public Sub Load()
        SyncLock LocalIOLock
            LoadInternal()
        End SyncLock
    End Sub

    Public Sub save_async()
        ' Starts a new thread only when no save thread is active. Calls made while one is
        ' active are recorded, and that thread saves again before it ends.
        Dim runNow As Boolean = False
        SyncLock _saveRequestLock
            _saveRequested = True
            If Not _saveWorkerActive Then
                _configChangedThread = New Threading.Thread(AddressOf DoWork)
                _configChangedThread.Priority = ThreadPriority.Lowest

                ' If the thread cannot be started, the save runs at once on the calling thread.
                _saveWorkerActive = True
                If Not App.Common.Utils.ThreadLauncher.StartThread(_configChangedThread) Then
                    _saveWorkerActive = False
                    _saveRequested = False
                    runNow = True
                End If
            End If
        End SyncLock
        If runNow Then
            Save(SyncSaveOnly:=True)
        End If
    End Sub

    Private Sub DoWork()
        ' The delay merges bursts of changes into one write. For example, PushLastOpenForm
        ' trimming several entries calls save_async once per removal.
        Do
            Thread.Sleep(200)
            SyncLock _saveRequestLock
                If Not _saveRequested Then
                    _saveWorkerActive = False
                    Exit Do
                End If
                _saveRequested = False
            End SyncLock
            ' True keeps this background save away from the main form and stores the size last
            ' collected on the UI side.
            Save(SyncSaveOnly:=True)
        Loop
    End Sub

    ''' <summary>
    ''' Saves Settings in the specified file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Save(Optional ByVal SyncSaveOnly As Boolean = False)
        Const Tag_LastOpened As String = "LastOpened"
        Const Tag_UpdateProperties As String = "UpdateProperties"
        Const Tag_ShownCampaign As String = "ShownCampaign"
        Const Tag_Proxy As String = "Proxy"
        Const Tag_Kalibrierung As String = "Kalibrierung"
        Const Tag_CustomPaperSizes As String = "CustomPaperSizes"
        Const Tag_Flags As String = "Flags"
        Const Tag_Design As String = "Design"
        Const Tag_Printername As String = "PrinterName"
        Const Tag_PrintingResolution As String = "PrintingResolution"
        Const Tag_ScanInterface As String = "ScanInterface"
        Const Tag_ScannerType As String = "ScannerType"
        Const Tag_Export As String = "Export"
        Const Tag_DataConnect As String = "DataConnect"

        ' Auf Festplatte speichern
        SyncLock LocalIOLock
            Try
                ' Template with every section in a fixed order. Attributes not listed here,
                ' such as LastUpdate and SkipVersion, are created when they are first assigned
                ' below.
                Dim myDocument As XDocument = <?xml version="1.0" encoding="utf-8"?>
                                                  <FormPrinter>
                                                      <Layout Width="" Height="" WindowState=""/>
                                                      <LastOpened></LastOpened>
                                                      <UpdateProperties AutoCheckUpdate="" IsUpdated="" AktVersion="" download_source=""/>
                                                      <ShownCampaign date_of_last_campaign=""/>
                                                      <Proxy UseDefault=""/>
                                                      <Kalibrierung></Kalibrierung>
                                                      <CustomPaperSizes></CustomPaperSizes>
                                                      <Flags></Flags>
                                                      <Design></Design>
                                                      <PrinterName></PrinterName>
                                                      <PrintingResolution></PrintingResolution>
                                                      <PrinterPageAligns></PrinterPageAligns>
                                                      <ScanInterface></ScanInterface>
                                                      <ScannerType></ScannerType>
                                                      <Export LastExportImageFileType=""/>
                                                      <DataConnect LastMergeDruckeinweisung="" UsedDataConnectSpreadsheet=""/>
                                                  </FormPrinter>
                ' Reparsing yields the root element, so the Element and axis calls below
                ' address direct children of FormPrinter.
                Dim xml As XElement = XElement.Parse(myDocument.ToString)

                ' Only a call with SyncSaveOnly False reads the main form. When the form is
                ' maximized or minimized, RestoreBounds gives its normal size, so FormSize
                ' always stores the non-maximized size.
                If SyncSaveOnly = False Then
                    ' #Only collect informations if they aren't
                    ' asynchronously modified by a Format-Thread.

                    ' --- Collect informations ---
                    FormSize = If(Context.MainForm.WindowState <> FormWindowState.Normal, Context.MainForm.RestoreBounds.Size(), Context.MainForm.Size)
                    WindowState = Context.MainForm.WindowState
                End If
                xml.Element(Tag_Flags).Value = CStr(FlagsInternal.Data)
                xml.<Layout>.@Width = CStr(FormSize.Width)
                xml.<Layout>.@Height = CStr(FormSize.Height)
                For Each File As FilePreview In LastOpenForms
                    xml.Element(Tag_LastOpened).Add(
                        New XElement("File",
                                     New XAttribute("Pfad", [Global].MakePathRelativeToApplication(File.Path))))
                Next

                ' Datumsinfo
                With xml.Element(Tag_ShownCampaign)
                    ' Written in a fixed day.month.year pattern, independent of the current
                    ' culture.
                    .@date_of_last_campaign = DateOfLastCampaign.ToString("dd.MM.yyyy")
                    For Each action As Integer In ShownCampaign
                        .Add(New XElement("campaign", New XAttribute("Id", action)))
                    Next
                End With

                ' Designeinstellung
                xml.Element(Tag_Design).Value = SkinKey
                ' Druckerinformationen
                xml.Element(Tag_Printername).Value = PreferedPrinterName
                xml.Element(Tag_PrintingResolution).Value = CStr(PrintingResolution)

                ' PrinterPaperAligns
                For Each item As KeyValuePair(Of String, PaperAligns) In printerPaperAligns
                    ' One element per printer, with the enum as its integer value, e.g. Center
                    ' is stored as 2.
                    xml.<PrinterPageAligns>(0).Add(New XElement("PrinterPageAlign", New XAttribute("Printer", item.Key), CInt(item.Value)))
                Next

                xml.Element(Tag_Export).@LastExportImageFileType = LastExportImageFileType

                ' Scan Interface
                xml.Element(Tag_ScanInterface).Value = CStr(UsedScanInterface.InterfaceCode)
                ' UsedScanInterface and ScannerTyp must be set before saving; a Nothing value
                ' throws and ends the save in the outer Catch.
                xml.Element(Tag_ScannerType).Value = CStr(ScannerTyp.Id)

                ' UpdateSettings
                With xml.Element(Tag_UpdateProperties)
                    .@AktVersion = UpdateSettings.AktVersion
                    .@AutoCheckUpdate = CStr(UpdateSettings.AutoCheckUpdate)
                    .@IsUpdated = CStr(UpdateSettings.IsUpdated)
                    .@download_source = CStr(UpdateSettings.DownloadSource)
                    ' These two dates use the current culture's short date format, unlike
                    ' date_of_last_campaign. A fresh UpdatePropertys writes Date.MinValue
                    ' here.
                    .@LastUpdate = UpdateSettings.LastUpdate.ToShortDateString()
                    .@LastSearchForUpdates = UpdateSettings.LastSearchForUpdates.ToShortDateString
                    ' The attribute is written only when True, so a missing attribute stands
                    ' for False.
                    If UpdateSettings.CheckFMPX Then .Add(New XAttribute("CheckFMPX", UpdateSettings.CheckFMPX))
                    ' The constructor sets SkipVersion to 0.0.0, so a fresh instance never
                    ' reaches this line with Nothing.
                    .@SkipVersion = UpdateSettings.SkipVersion.ToString
                End With

                ' Proxy Settings
                With xml.Element(Tag_Proxy)
                    .@UseDefault = CStr(UseDefaultProxy)
                    If CustomProxy IsNot Nothing Then
                        .Add(New XElement("CustomProxySettings"))
                        With .Element("CustomProxySettings")
                            .Add(New XAttribute("address", CustomProxy.Address.AbsoluteUri))
                            ' The credentials must be a NetworkCredential. Any other
                            ' credential type throws on the cast and the file is not written.
                            If CustomProxy.Credentials IsNot Nothing Then
                                .Add(New XAttribute("user", App.Common.Filesystem.Cryptography.EncryptAES(CType(CustomProxy.Credentials, Net.NetworkCredential).UserName)))
                                .Add(New XAttribute("pw", App.Common.Filesystem.Cryptography.EncryptAES(CType(CustomProxy.Credentials, Net.NetworkCredential).Password)))
                            End If
                        End With
                    End If
                End With

                ' A minimized state keeps the empty template value, so minimized is never
                ' stored.
                If WindowState <> FormWindowState.Minimized Then
                    xml.<Layout>.@WindowState = CStr(Convert.ToInt16(WindowState))
                End If
                ' Kalibrierungsdokumente
                For Each correction As App.Core.Calibration.CalibrationCorrection In Calibrations
                    Dim item = New XElement("Element")
                    correction.WriteToXml(item)
                    xml.Element(Tag_Kalibrierung).Add(item)
                Next

                ' benutzerdefinierte Formate
                For Each Item As App.Common.Print.CustomPaperSizeMeta In CustomPaperSizes
                    xml.Element(Tag_CustomPaperSizes).Add(New XElement("Element", New XAttribute("Papername", Item.PaperName), New XAttribute("Printername", Item.PrinterName)))
                Next

                SaveAdditionalProperties(xml)

                xml.Element(Tag_DataConnect).@LastMergeDruckeinweisung = CStr(LastMergeDruckeinweisung)
                ' Nothing is stored as 0.
                xml.Element(Tag_DataConnect).@UsedDataConnectSpreadsheet = CStr(If(UsedDataConnectSpreadsheet Is Nothing, 0, UsedDataConnectSpreadsheet.Id))

                Try
                    ' Raising is switched off so this write does not fire Changed and reload
                    ' the file just saved. The Finally switches it back on even when the write
                    ' fails.
                    ConfigWatcher.EnableRaisingEvents = False
                    ' The file watcher may troubles this because the file will be locked we save
                    'changes
                    AquireWriteLock()
                    xml.Save(SourcePath)
                Finally
                    ReleaseWriteLock()
                    ConfigWatcher.EnableRaisingEvents = True
                End Try

            Catch ex As Exception

            Finally
                ' Runs after every save attempt, including one that ended in the empty Catch
                ' above. Errors while building or writing the file are not raised to the
                ' caller.
                Context.Thumbnails.Save()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' G9 gives enough significant digits for a Single to parse back to the same value.
    ''' </summary>
    Public Shared Function SaveSingle(value As Single) As String
        Return value.ToString("G9", parseCulture)
    End Function

    Public Shared Function LoadSingle(str As String) As Single
        ' Turns dot decimals into commas for the de-DE parse, e.g. "1.5" becomes "1,5".
        str = str.Replace(".", ",")

        ' fallback
        Try
            Return Single.Parse(str, parseCulture)
        Catch ex1 As Exception
            Try
                ' Second attempt with the current culture.
                Return Convert.ToSingle(str)
            Catch ex2 As Exception
                ' Fallback: try to convert it the old way
                Try
                    ' Last attempt: join the digits on both sides of the first comma and
                    ' scale. "12,34" gives 1234 / 10^2 = 12.34. Anything after a second comma
                    ' is ignored.
                    Dim tmp As String() = str.Split(","c)
                    ' Without a comma there is nothing to split; the FormatException below
                    ' then carries the failing string.
                    If tmp.Count < 2 Then Throw New FormatException()
                    Dim ret As Int32 = Int32.Parse(tmp(0).Trim() + tmp(1).Trim())
                    Return ret / Math.Pow(10, tmp(1).Length)
                Catch fatal As Exception
                    Throw New FormatException(String.Format("Fehler beim Parsen in Single. Wert: {0}", str), fatal)
                End Try
            End Try
        End Try
    End Function
#End Region


#Region "Für VB-Reports"

    Public Sub PushLastOpenForm(ByVal path As String)
        SyncLock LocalIOLock
            ' Paths are compared with =. A known path keeps its existing FilePreview and moves
            ' to the front, so the list holds no duplicates.
            Dim File As FilePreview = LastOpenForms.FirstOrDefault(Function(elem) elem.Path = path)
            If File Is Nothing Then
                File = New FilePreview(path)
            End If
            _LastOpenForms.Remove(File)
            _LastOpenForms.Insert(0, File)
            ' At most 12 entries are kept. Each removed entry also drops its thumbnail and
            ' schedules a save.
            While LastOpenForms.Count > 12
                RemoveLastOpenForm(LastOpenForms.Last.Path)
            End While
            save_async()
        End SyncLock
    End Sub

    Public Sub RemoveLastOpenForm(ByVal path As String)
        SyncLock LocalIOLock
            Try
                ' A path not in the list makes the index throw. The Catch then leaves the list
                ' and thumbnails unchanged, but a save is still scheduled. Only the first
                ' match is removed.
                _LastOpenForms.Remove(LastOpenForms.Where(Function(MyFormularFile As FilePreview) MyFormularFile.Path = path)(0))
                Context.Thumbnails.RemoveItem(path)
            Catch
            End Try
            save_async()
        End SyncLock
    End Sub
#End Region


#Region "Kalibrierungscode"
    ''' <summary>
    ''' Watches only the config file's name in its directory.
    ''' </summary>
    Private Sub InitConfigWatcher()
        Dim fileInfo As New FileInfo(SourcePath)
        ConfigWatcher.Path = fileInfo.DirectoryName
        ConfigWatcher.Filter = fileInfo.Name
        ' Changes before the first completed load are ignored. Load waits on LocalIOLock, so a
        ' reload triggered during a Save runs after that Save finishes.
        AddHandler ConfigWatcher.Changed, Sub()
                                              If configLoaded Then
                                                  Load()
                                              End If
                                          End Sub
        ConfigWatcher.EnableRaisingEvents = True
    End Sub

    Public Property Calibration(deviceName As String, deviceType As App.Core.Calibration.CalibrationDevice) As App.Core.Calibration.CalibrationCorrection
        Get
            ' Matches on both name and device type.
            Dim ret = Calibrations.FirstOrDefault(Function(elem) elem.Name = deviceName And elem.DeviceTyp = deviceType)
            If ret Is Nothing Then
                ' A missing entry yields an identity dummy that carries the requested name. It
                ' is not added to Calibrations, so reading never stores anything.
                ret = App.Core.Calibration.CalibrationCorrection.IdentityDummy(deviceType)
                ret.Name = deviceName
            End If
            Return ret
        End Get
        Set(value As App.Core.Calibration.CalibrationCorrection)
            ' Every entry for this name and device type is removed before value is appended,
            ' leaving one entry per key.
            SyncLock LocalIOLock
                Dim CalibrationArray = Calibrations.Where(Function(elem) elem.Name = deviceName And elem.DeviceTyp = deviceType).ToArray()
                For Each itm In CalibrationArray
                    Calibrations.Remove(itm)
                Next
                Calibrations.Add(value)
            End SyncLock
        End Set
    End Property

    Public ReadOnly Property IsCalibrated(ByVal deviceName As String, ByVal deviceType As App.Core.Calibration.CalibrationDevice) As Boolean
        Get
            ' False when no calibration is stored for this key, because the getter then
            ' returns the dummy.
            Return Not Calibration(deviceName, deviceType).IsDummy
        End Get
    End Property

    Public Function GetScannerDeviceAsCalibrationDevice() As App.Core.Calibration.CalibrationDevice
        ' Only Left, Center and Right orientations map to a scanner device; any other
        ' orientation gives Unknown.
        Select Case ScannerTyp.ScanOrientation
            Case App.Common.Scan.ScanDocumentOrientation.Left
                Return App.Core.Calibration.CalibrationDevice.ScannerLeft
            Case App.Common.Scan.ScanDocumentOrientation.Center
                Return App.Core.Calibration.CalibrationDevice.ScannerCenter
            Case App.Common.Scan.ScanDocumentOrientation.Right
                Return App.Core.Calibration.CalibrationDevice.ScannerRight
            Case Else
                Return App.Core.Calibration.CalibrationDevice.Unknown
        End Select
    End Function

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The watcher is disposed only once and only on an explicit Dispose. Later calls do
        ' nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.ConfigWatcher.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Public Class UpdatePropertys
        Private _AutoCheckUpdate As Boolean
        Private _AktVersion As String
        Private _CheckFMPX As Boolean
        Private _IsUpdated As Boolean
        Private _SkipVersion As Version
        Public Enum DownloadSources
            DownloadByWebsite = 0
            DownloadByExternalSource = 1
        End Enum
        Private _DownloadSource As DownloadSources
        Private _LastUpdate As Date
        Private _LastSearchForUpdates As Date

        ''' <summary>
        ''' New settings check for updates automatically and download from the website by
        ''' default.
        ''' </summary>
        Public Sub New()
            _AutoCheckUpdate = True
            CheckFMPX = False
            IsUpdated = False
            SkipVersion = New Version("0.0.0")
            DownloadSource = DownloadSources.DownloadByWebsite
        End Sub

        Public Property AktVersion As String
            Get
                Return _AktVersion
            End Get
            Set(ByVal value As String)
                _AktVersion = value
            End Set
        End Property

        Public Property AutoCheckUpdate As Boolean
            Get
                Return _AutoCheckUpdate
            End Get
            Set(ByVal value As Boolean)
                _AutoCheckUpdate = value
            End Set
        End Property

        Public Property CheckFMPX As Boolean
            Get
                Return _CheckFMPX
            End Get
            Set(ByVal value As Boolean)
                _CheckFMPX = value
            End Set
        End Property

        Public Property IsUpdated As Boolean
            Get
                Return _IsUpdated
            End Get
            Set(ByVal value As Boolean)
                _IsUpdated = value
            End Set
        End Property

        Public Property SkipVersion As Version
            Get
                Return _SkipVersion
            End Get
            Set(ByVal value As Version)
                _SkipVersion = value
            End Set
        End Property

        Public Property DownloadSource As DownloadSources
            Get
                Return _DownloadSource
            End Get
            Set(ByVal value As DownloadSources)
                _DownloadSource = value
            End Set
        End Property

        Public Property LastUpdate As Date
            Get
                Return _LastUpdate
            End Get
            Set(ByVal value As Date)
                _LastUpdate = value
            End Set
        End Property

        Public Property LastSearchForUpdates As Date
            Get
                Return _LastSearchForUpdates
            End Get
            Set(ByVal value As Date)
                _LastSearchForUpdates = value
            End Set
        End Property

    End Class
    Public Enum FarboptionenEnum
        Standard = 0
        Graustufen = 1
        Farbe = 2
    End Enum

    Public Class KalibrierungsSettings
        Private _PrinterName As String
        Private _KalibrierungsFaktorMillimeterHochformat As PointF = New PointF(0, 0)
        Private _KalibrierungsFaktorMillimeterQuerformat As PointF = New PointF(0, 0)
        Public Property KalibrierungsFaktorMillimeterHochformat As PointF
            Get
                Return _KalibrierungsFaktorMillimeterHochformat
            End Get
            Set(ByVal value As PointF)
                _KalibrierungsFaktorMillimeterHochformat = value
            End Set
        End Property

        Public ReadOnly Property KabrilierungsFaktor_PrinterHochformat As PointF
            Get
                ' Scales millimetres by 3.93700787, which equals 100 / 25.4. A factor of (2,
                ' 1) gives about (7.874, 3.937).
                Return New PointF(KalibrierungsFaktorMillimeterHochformat.X * 3.93700787, KalibrierungsFaktorMillimeterHochformat.Y * 3.93700787)
            End Get
        End Property

        Public Property KalibrierungsFaktorMillimeterQuerformat As PointF
            Get
                Return _KalibrierungsFaktorMillimeterQuerformat
            End Get
            Set(ByVal value As PointF)
                _KalibrierungsFaktorMillimeterQuerformat = value
            End Set
        End Property


        Public ReadOnly Property KabrilierungsFaktor_PrinterQuerformat As PointF
            Get
                Return New PointF(KalibrierungsFaktorMillimeterQuerformat.X * 3.93700787, KalibrierungsFaktorMillimeterQuerformat.Y * 3.93700787)
            End Get
        End Property

        Public ReadOnly Property PrinterName As String
            Get
                Return _PrinterName
            End Get
        End Property

        Public Sub New(ByVal Printername As String, ByVal KalibrierungsfaktorMillimeterHochformat As PointF, ByVal KalibrierungsfaktorMillimeterQuerformat As PointF)
            _PrinterName = Printername
            Me.KalibrierungsFaktorMillimeterHochformat = KalibrierungsfaktorMillimeterHochformat
            Me.KalibrierungsFaktorMillimeterQuerformat = KalibrierungsfaktorMillimeterQuerformat
        End Sub
    End Class
End Class
End Namespace
