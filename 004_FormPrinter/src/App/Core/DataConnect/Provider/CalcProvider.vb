Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace App.Core.DataConnect.Provider
    ''' <summary>
    ''' Implementation using OpenOffice/LibreOffice Calc
    ''' </summary>
    Friend Class CalcProvider
        Implements IDataProvider

        ''' <summary>
        ''' Shared by every instance through Static; the ProgID check is passed as a function, so it
        ''' is not run when the info object is built.
        ''' </summary>
        Private ReadOnly _Id As Integer
        Private oServiceManager As Object
        Private oDesktop As Object
        Private _Spreadsheet As Object

        Private LastKnownPath As String = ""

#Region " IDisposable Support "
        Private disposedValue As Boolean ' To detect redundant calls
#End Region

#Region " Provider Info "
        ''' <summary>
        ''' information about this provider type
        ''' </summary>
        Public Shared ReadOnly Property ProviderInfo As ProviderType
            Get
                Static info As New ProviderType(2, GetType(CalcProvider), "OpenOffice/LibreOffice Calc", Function() IsAccessible)
                Return info
            End Get
        End Property

        ''' <summary>
        ''' checks if OpenOffice/LibreOffice is registered on this machine
        ''' </summary>
        Private Shared ReadOnly Property IsAccessible As Boolean
            Get
                Try
                    ' Only looks up the registration, with throwOnError set to False; this does
                    ' not start the office process. Any other failure also counts as not
                    ' accessible.
                    Return GetTypeFromProgID("com.sun.star.ServiceManager", False) IsNot Nothing
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Private ReadOnly Property InstanceProviderInfo As ProviderType Implements IDataProvider.ProviderInfo
            Get
                Return ProviderInfo
            End Get
        End Property
#End Region

#Region " Constructor "
        ''' <summary>
        ''' initialized the provider
        ''' </summary>
        ''' <param name="id">DataConnent id</param>
        Public Sub New(id As Integer)
            Me.New(id, Nothing)
        End Sub

        ''' <summary>
        ''' initialized the provider
        ''' </summary>
        ''' <param name="id">DataConnent id</param>
        ''' <param name="path">path to the worksheet</param>
        Public Sub New(id As Integer, path As String)
            _Id = id
            InitializeProvider(path)
        End Sub


        ''' <summary>
        ''' initializes the provider
        ''' </summary>
        ''' <param name="filePath">path to the workbook, if it is empty a new worksheet will be created</param>
        Private Sub InitializeProvider(Optional ByVal filePath As String = Nothing)

            ' The service manager and desktop must exist before loading, because both loading and
            ' CreatePropertyValues go through them.
            Call OpenConnection()

            ' Stored before opening, so Reconnect retries the same path even when this open fails.
            ' Nothing means a new empty document, and a reconnect will then create another empty
            ' one.
            LastKnownPath = filePath

            Try
                If filePath Is Nothing Then
                    Call CreateEmptyWorksheet()
                Else
                    Call OpenWorkbook(filePath)
                End If
            Catch
                Call CloseConnection()
                Throw
            End Try

            ' A missing Workbook_Open macro is not an error; TryExecuteMacro returns False and
            ' loading continues.
            Call Me.TryExecuteMacro("Workbook_Open")

            ' Runs after the macro, because a macro that was found leaves the window visible.
            Me.WorkbookVisible = False

        End Sub


        Public Function TryExecuteMacro(macroName As String, ParamArray parameters As Object()) As Boolean Implements IDataProvider.TryExecuteMacro
            Dim oMSP As Object
            Dim sScriptName As String
            Dim oScript As Object

            Try
                oMSP = oServiceManager.createInstance("com.sun.star.script.provider.MasterScriptProviderFactory")

                Dim oOutParameters(1) As Object

                ' a script provider gives access to the scripts:
                Dim oScriptProv As Object = oMSP.createScriptProvider("")

                Try
                    ' The application library is searched first and the document library second. A
                    ' getScript failure in one falls through to the other; False comes back only
                    ' when both lookups fail.
                    sScriptName = "vnd.sun.star.script:Standard.Module1." & macroName & "?language=Basic&location=application"
                    oScript = oScriptProv.getScript(sScriptName)

                    If oScript IsNot Nothing Then

                        ' Made visible before invoking, since a Basic macro may open dialogs on
                        ' this window.
                        Me.WorkbookVisible = True

                        oScript.invoke(parameters, oOutParameters, oOutParameters)
                    End If

                    Return True
                Catch ex As Exception
                End Try
                Try
                    Dim sDocumentScriptName As String = "vnd.sun.star.script:Standard.Module1." & macroName & "?language=Basic&location=document"
                    Dim oDocumentScript As Object = oScriptProv.getScript(sDocumentScriptName)

                    If oDocumentScript IsNot Nothing Then

                        Me.WorkbookVisible = True

                        oDocumentScript.invoke(parameters, oOutParameters, oOutParameters)
                    End If

                    Return True
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' fehler
            End Try

            Return False
        End Function

        ''' <summary>
        ''' creates the connection to OpenOffice/LibreOffice
        ''' </summary>
        Private Sub OpenConnection()
            Try
                'creates the servicemanager
                oServiceManager = CreateObject("com.sun.star.ServiceManager")

                'creates the desktop
                oDesktop = oServiceManager.createInstance("com.sun.star.frame.Desktop") 'here the error may occur!
            Catch ex As Exception
                Throw New DataConnectException("Verbindung konnte nicht hergestellt werden", DataConnectErrorCode.ConnectionInitializionException)
            End Try
        End Sub

        ''' <summary>
        ''' creates a new empty work sheet
        ''' </summary>
        Private Sub CreateEmptyWorksheet()
            Try
                'creates a new hidden calc document
                _Spreadsheet = oDesktop.loadComponentFromURL("private:factory/scalc", "_blank", 0, CreatePropertyValues(New Object() {"Hidden", True}))
            Catch ex As Exception
                Throw New DataConnectException("Die Arbeitsmappe konnte nicht erzeugt werden", DataConnectErrorCode.ConnectionInitializionException)
            End Try
        End Sub

        ''' <summary>
        ''' open a workbook by file path
        ''' </summary>
        ''' <param name="filePath">the file path</param>
        Private Sub OpenWorkbook(filePath As String)
            If filePath Is Nothing Then
                Throw New ArgumentNullException("path")
            End If

            ' Backslashes become forward slashes, but nothing else is escaped. Loading with Hidden
            ' keeps the window from appearing before the provider hides it.
            Try
                'get the url of the document
                Dim fileLocation As String = "file:///" + Replace(filePath, "\", "/")

                'opens the document
                _Spreadsheet = oDesktop.loadComponentFromURL(fileLocation, "_blank", 0, CreatePropertyValues(New Object() {"Hidden", True}))
            Catch ex As Exception
                Throw New DataConnectException("Die Arbeitsmappe konnte nicht geöffnet werden", DataConnectErrorCode.DataSourceOpenException)
            End Try
        End Sub

        ''' <summary>
        ''' creates a com collection of property values of a given set of name and values pairs
        ''' </summary>
        ''' <param name="Name_Values">parameter array with a name plus value element
        ''' the array is not allowed to have odd number of elements because
        ''' these were treated as names but have no values, that will cause exceptions (and I prefer compile time errors 
        ''' to give me a chance to see bugs)
        ''' </param>
        ''' <returns>returns an array containing the created property values</returns>
        ''' <remarks>each name value sequences of two elements in the parameter array will create one property value result, so
        ''' do not mix names with values in the array</remarks>
        Private Function CreatePropertyValues(ParamArray Name_Values() As Object) As Object()
            'test if the number of elements is an even number (nums mod 2 = 1)
            If Name_Values.Length Mod 2 = 1 Then
                ' An odd count would leave the last name without a value. An empty array is
                ' allowed and gives an empty result.
                Throw New ArgumentException(
                    "Die Anzahl der Elemente muss gerade sein")
            End If

            ' reserve space for the array of property values
            Dim result((Name_Values.Length / 2 - 1)) As Object

            ' Each name/value pair becomes one PropertyValue, for example {"Hidden", True} gives a
            ' one-element array. The division is exact because the count is even.
            Dim index As Integer
            For index = 0 To result.Length - 1

                result(index) = oServiceManager.Bridge_GetStruct("com.sun.star.beans.PropertyValue")

                ' copy the name plus value (two array elements) into a single property value (one array element)
                result(index).Name = Name_Values(index * 2)
                result(index).Value = Name_Values(index * 2 + 1)
            Next

            ' return the array of property values
            Return result
        End Function

        Private Sub CloseConnection()
            ' catch all exceptions
            On Error Resume Next

            ' With On Error Resume Next, every release step still runs when an earlier one fails,
            ' for example when the document is already closed.
            Spreadsheet.Close(False)
            'close and release the COM-References
            Marshal.ReleaseComObject(_Spreadsheet)
            Marshal.ReleaseComObject(oDesktop)
            Marshal.ReleaseComObject(oServiceManager)

            _Spreadsheet = Nothing
            oDesktop = Nothing
            oServiceManager = Nothing
        End Sub


#End Region


#Region " IDataProvider "

        ReadOnly Property Id As Integer Implements IDataProvider.Id
            Get
                Return _Id
            End Get
        End Property

        Public ReadOnly Property WorkbookPath As String Implements IDataProvider.WorkbookPath
            Get
                ' Getting this path also updates LastKnownPath, so a later Reconnect reopens the
                ' file at its current location.
                Dim path As String = Me.Spreadsheet.getLocation()

                ' Remove the "file:///" and fix the percent encoding
                If path.Length >= 8 Then
                    path = path.Substring(8).Replace("%20", " ")
                End If

                LastKnownPath = path

                Return path
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements IDataProvider.IsReadOnly
            Get
                Return Me.Spreadsheet.IsReadonly()
            End Get
        End Property

        Public Property WorkbookVisible As Boolean Implements IDataProvider.WorkbookVisible
            Get
                Return Spreadsheet.CurrentController.Frame.getContainerWindow.IsVisible()
            End Get
            Set(value As Boolean)
                Spreadsheet.CurrentController.Frame.getContainerWindow.setVisible(value)
            End Set
        End Property

        Public Function GetWorksheets() As IEnumerable(Of String) Implements IDataProvider.GetWorksheets
            Dim result As New List(Of String)()

            Dim spreadsheets As Object = Spreadsheet.getSheets()

            For index As Integer = 0 To spreadsheets.Count - 1
                result.Add(spreadsheets.getByIndex(index).Name)
            Next

            Return result
        End Function

        Sub Save() Implements IDataProvider.Save
            Try
                Spreadsheet.store()
            Catch ex As Exception
                ' The xlsx-specific message is used only when the IO error text matches and the
                ' path ends in ".xlsx", ignoring case. Every other failure is wrapped as
                ' OperationFailed.
                If ex.Message.ToLower().Contains("com.sun.star.task.errorcodeioexception") AndAlso
                        WorkbookPath.ToLower().LastIndexOf(".xlsx", StringComparison.Ordinal) = WorkbookPath.Length - 5 Then
                    Throw (New DataConnectException(
                        "OpenOffice scheint nicht die Speicherung von *.xlsx Dateien zu unterstützen. " &
                        "Nutzen Sie in ein anderes Dateiformat für die DataConnect-Verbindung, mit welches die Tabellenkalkulation umgehen kann.",
                        DataConnectErrorCode.OpenOfficeXlsxSaveException, ex))
                End If
                Throw (New DataConnectException(ex.Message, DataConnectErrorCode.OperationFailed, ex))
            End Try
        End Sub

        Public ReadOnly Property IsConnected As Boolean Implements IDataProvider.IsConnected
            Get
                ' Any failure while reading A1 of the first sheet, including a released document,
                ' reports False instead of throwing.
                Try
                    ' This method can be called also for a closed Base connection session so we must be sure that is opened.
                    Me.GetValue(New TableCell(GetWorksheets().ElementAtOrDefault(0), "A", "1"))
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Public Sub Reconnect() Implements IDataProvider.Reconnect
            Try
                'Close The Connection Before Connecting To It!
                Call CloseConnection()
            Catch ex As Exception
                ' nothing todo, just reopen
            End Try
            ' Close errors are ignored, so a dead connection can still be rebuilt. The macro and
            ' hidden-window steps run again, as on first open.
            InitializeProvider(LastKnownPath)
        End Sub

        Public Sub BringToFront() Implements IDataProvider.BringToFront
            ' its only necessary to bring the window to the foreground, when it is visible
            If Me.WorkbookVisible Then
                ' Bring window to front:
                ' http://stackoverflow.com/questions/16350806/close-a-console-in-c-sharp-aplication-when-it-loses-focus

                Dim hwnd As Integer = GetHwnd()
                ' The order of these two calls matters: the second one leaves the window shown and
                ' in front. A failed handle lookup passes -1.
                NativeMethods.ShowWindow(hwnd, 2)
                NativeMethods.ShowWindow(hwnd, 1)
            End If
        End Sub

        Private Function GetHwnd() As Integer
            Dim windowsService As Object = Spreadsheet.getCurrentController().getFrame().getContainerWindow()

            Try
                Return windowsService.getWindowHandle(New Object() {}, 1)
            Catch e As Exception
                Return -1
            End Try
        End Function

        Public Function GetValue(range As TableCellRange, Optional abortByEmty As Boolean = False) As IEnumerable(Of String) Implements IDataProvider.GetValue
            ' Changing query algorithm from cell by cell, to range by range
            ' combined with IEnumerable<> will avoid the stuck issue on huge ranges.

            Dim result As New Queue(Of String)

            ' Is possible to exist ranges on different sheets, but at the moment
            ' due to limitation that you cannot add/remove unmapped shapes on
            ' different sheets, in a range mapping query, it is not supported!
            Dim values As Object() = Me.GetSpreadsheetCellRange(range).getDataArray()

            ' Values is an array containing another array which hold the values
            For Each row As Object() In values
                For Each cell As Object In row
                    ' Stops at the first empty cell in row-major order and returns only the values
                    ' before it.
                    If (abortByEmty AndAlso Convert.ToString(cell) = "") Then
                        Return result
                    End If

                    result.Enqueue(cell)
                Next
            Next

            Return result
        End Function

        Public Function GetText(range As TableCellRange, Optional abortByEmtyNotMergedCell As Boolean = False) As IEnumerable(Of String) Implements IDataProvider.GetText
            Dim result As New Queue(Of String)

            ' Is possible to exist ranges on different sheets, but at the moment
            ' due to limitation that you cannot add/remove unmapped shapes on
            ' different sheets, in a range mapping query, it is not supported!

            ' Text Information: {https://api.libreoffice.org/examples/examples.html#Spreadsheet_documents/TextInfo.java}
            Dim lastCellWithText As TableCell = range.Cell1
            ' The scan starts with the first cell as the reference, so an empty cell right after
            ' it can still count as part of its merge.
            For Each cell As TableCell In range

                Dim spreadsheetcell As Object = Me.GetSpreadsheetCell(cell)

                ' Return formatted text
                Dim text As String = spreadsheetcell.[string].ToString()

                ' An empty cell ends the scan only when it is not covered by a merge that starts
                ' at the last non-empty cell. A merged empty cell is kept as "".
                If abortByEmtyNotMergedCell AndAlso text = "" Then

                    ' Do not abort by empty, in case the current cell is an empty
                    ' but merged cell, where the main and the first part of them
                    ' has the same column index.
                    If Not IsNotFirstHorizontalMergedCell(cell, lastCellWithText) Then
                        Exit For
                    End If

                End If

                result.Enqueue(text)

                If text <> "" Then
                    lastCellWithText = cell
                End If

            Next

            Return result
        End Function

        ''' <summary>
        ''' Verify if the specified <see cref="TableCell"/>, can be a horizontal
        ''' not main merged cell, checking if there is a previous cell with the
        ''' same column reference using the last non empty cell.
        ''' </summary>
        ''' <param name="cell">The current <see cref="TableCell"/> that should be checked.</param>
        ''' <param name="lastCellWithText">The last non empty <see cref="TableCell"/> of the current scan.</param>
        ''' <returns><see cref="True"/> if it is a horizontal not main merged cell, otherwise <see cref="False"/>.</returns>
        Private Function IsNotFirstHorizontalMergedCell(cell As TableCell, lastCellWithText As TableCell) As Boolean
            ' We must consider the merged cells is prop of the first
            ' non empty cell index, because the other part can have also the
            ' same cell column reference and it's value empty '""'.

            Dim latestCells As New TableCellRange(lastCellWithText, cell)

            ' A range of one column cannot be a horizontal merge, so the sheet is not asked in
            ' that case.
            If latestCells.ColumnCount >= 2 Then
                Dim spreadsheetcell As Object = Me.GetSpreadsheetCellRange(latestCells)
                Return spreadsheetcell.getIsMerged()
            Else

                Return False
            End If
        End Function

        Public Function HasFormula(cell As TableCell) As Boolean Implements IDataProvider.HasFormula
            ' An empty formula gives no first character and therefore counts as no formula.
            Return Me.GetSpreadsheetCell(cell).Formula.ToString().FirstOrDefault() = "="
        End Function

        Public Sub SetValue(cell As TableCell, value As String) Implements IDataProvider.SetValue
            Dim spreadsheetcell As Object = Me.GetSpreadsheetCell(cell)

            ' Nothing is written as an empty text cell, because "" fails every parse below.
            If value Is Nothing Then
                value = ""
            End If

            Dim doubleValue As Double
            ' Must start as Nothing; TransformValue sets it only when the value stays text, and
            ' Nothing here means numeric.
            Dim stringValue As String = Nothing
            Call TransformValue(value, doubleValue, stringValue)

            If stringValue Is Nothing Then
                spreadsheetcell.setValue(doubleValue)
            Else
                spreadsheetcell.[string] = stringValue
            End If
        End Sub

        Private Shared Sub TransformValue(value As String, ByRef doubleValue As Double, ByRef stringValue As String)

            ' Date parsing runs first, so any input the current culture accepts as a date is
            ' stored as a day number, even if it would also read as a plain number.
            Dim dateValue As DateTime

            'try parse as date
            If DateTime.TryParse(value, dateValue) Then

                'to further calculate, the docx expects a day value where 1 is equal to 1 day
                Dim days As Integer = CInt((dateValue.Date - New DateTime(1899, 12, 30)).TotalDays)

                'additionally a day fraction is 1 of 86400*1000 ms (24*60*60*1000)
                Dim millidays As Double = (CDbl(dateValue.TimeOfDay.TotalMilliseconds) / CDbl(86400 * 1000))

                ' One day after the base date gives days = 1. A time of 12:00 adds 43,200,000 /
                ' 86,400,000 = 0.5, and 06:00 adds 0.25.
                doubleValue = CDbl(days + millidays)

            ElseIf Regex.Match(value, "^(\d+|\d+[.|,]\d+)%$").Value = value And value.Length > 1 Then
                'try to parse a percent number e.g. 15% = 0.15
                Dim shortValue As Double
                ' The pattern test uses a plain And, so the length check always runs. An empty
                ' string has an empty match value and would otherwise pass. Example: "15%" is
                ' parsed as 15 and stored as 0.15.
                If Double.TryParse(value.Substring(0, value.Length - 1), shortValue) Then
                    doubleValue = shortValue / 100.0
                Else
                    stringValue = value
                End If

            Else
                ' Uses the current culture with any number style, so separators and currency
                ' follow the user's settings. Anything unparsed is written as text.
                If Double.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, doubleValue) Then
                    'input was only a double simply return it
                Else
                    stringValue = value
                End If
            End If

        End Sub

        Public Sub InsertRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.InsertRow
            Dim sheet As Object = Me.Spreadsheet.getSheets().getByName(workSheet)
            ' rowIndex is 1-based while the sheet API is 0-based; rowIndex 1 inserts above the
            ' current first row and shifts it down.
            sheet.GetRows.InsertByIndex(rowIndex - 1, 1)
        End Sub

        Public Sub DeleteRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.DeleteRow
            Dim sheet As Object = Me.Spreadsheet.getSheets().getByName(workSheet)
            sheet.GetRows.RemoveByIndex(rowIndex - 1, 1)
        End Sub

        Sub SetTextAlign(range As TableCellRange, hAlign As Windows.Forms.HorizontalAlignment) Implements IDataProvider.SetTextAlign
            Dim align As Integer

            Select Case hAlign
                Case Windows.Forms.HorizontalAlignment.Left
                    align = 1
                Case Windows.Forms.HorizontalAlignment.Center
                    align = 2
                Case Windows.Forms.HorizontalAlignment.Right
                    align = 3
            End Select

            ' An alignment not listed above leaves align at 0.
            GetSpreadsheetCellRange(range).HoriJustify = align
        End Sub

        Public Sub SetBold(range As TableCellRange, value As Boolean) Implements IDataProvider.SetBold
            ' 150 and 100 are the bold and normal font weights.
            GetSpreadsheetCellRange(range).CharWeight = If(value, 150.0, 100.0)
        End Sub

        Sub SetBorder(range As TableCellRange, border As Borders, borderWeight As BorderWeights, lineStyle As LineStyles) Implements IDataProvider.SetBorder
            'ods border create
            Dim borderLine As Object = oServiceManager.Bridge_GetStruct("com.sun.star.table.BorderLine") 'for the left, top, right and bottom border
            ' The same BorderLine struct is assigned to all four sides; an unlisted weight leaves
            ' its width at 0.
            Dim tableborder As Object = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")

            ' configure the border
            Select Case borderWeight
                Case BorderWeights.Harline
                    borderLine.OuterLineWidth = 2
                Case BorderWeights.Thin
                    borderLine.OuterLineWidth = 18
                Case BorderWeights.Medium
                    borderLine.OuterLineWidth = 88
                Case BorderWeights.Thick
                    borderLine.OuterLineWidth = 141
            End Select

            'add the configured border to all inner/outer borders
            tableborder.LeftLine = borderLine
            tableborder.TopLine = borderLine
            tableborder.RightLine = borderLine
            tableborder.BottomLine = borderLine

            'explicit specifie the sides to print / only print border sides which in the setBorder-tag are explicit set
            tableborder.IsLeftLineValid = ((border And Borders.Left) <> 0 AndAlso lineStyle <> LineStyles.None)
            tableborder.IsTopLineValid = ((border And Borders.Top) <> 0 AndAlso lineStyle <> LineStyles.None)
            tableborder.IsRightLineValid = ((border And Borders.Right) <> 0 AndAlso lineStyle <> LineStyles.None)
            tableborder.IsBottomLineValid = ((border And Borders.Bottom) <> 0 AndAlso lineStyle <> LineStyles.None)

            ' Only the sides whose Valid flag is set are applied. LineStyles.None clears all four,
            ' and no other line style changes the result.
            Dim spreadsheetcell As Object = GetSpreadsheetCellRange(range)
            spreadsheetcell.SetPropertyValue("TableBorder", tableborder)
        End Sub

        Public Sub SetUnderlineStyle(range As TableCellRange, underlineStyle As UnderlineStyles) Implements IDataProvider.SetUnderlineStyle
            Dim style As Integer

            Select Case underlineStyle
                Case UnderlineStyles.None
                    style = 0
                Case UnderlineStyles.Single
                    style = 1
                Case UnderlineStyles.Double
                    style = 2
            End Select

            GetSpreadsheetCellRange(range).CharUnderline = style
        End Sub

        Protected Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Try
                        'Close The Connection!
                        Call CloseConnection()
                    Catch ex As Exception
                    End Try
                End If
            End If
            ' Set even when disposing is False, so a second Dispose never closes again. Close
            ' errors are ignored.
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDataProvider.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


        Private ReadOnly Property Spreadsheet As Object
            Get
                Return _Spreadsheet
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function GetSpreadsheetCellRange(Range As TableCellRange) As Object
            ' The sheet is chosen by the first cell only. "!" is swapped for ".", which Calc uses
            ' between sheet and address.
            Return Spreadsheet.getSheets().getByName(Range.Cell1.Table).getCellRangeByName(Range.ToString(False).Replace("!", "."))
        End Function

        <DebuggerNonUserCode>
        Private Function GetSpreadsheetCell(Cell As TableCell) As Object
            Return Spreadsheet.getSheets().getByName(Cell.Table).getCellRangeByName(Cell.ToString(False).Replace("!", "."))
        End Function

#End Region

    End Class
End Namespace
