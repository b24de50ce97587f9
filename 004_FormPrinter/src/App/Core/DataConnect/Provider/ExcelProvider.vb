' Drives a workbook through late-bound COM automation of Excel, holding one Excel application
' object and one workbook object per instance. The constructor opens them, and CloseConnection
' releases them on Dispose or Reconnect. Cell reads and writes go through GetExcelRange, which
' resolves a TableCellRange to a worksheet Range from its sheet name and its address text without
' the sheet. Opening runs the Workbook_Open macro, which makes Excel visible, and then hides Excel
' again. LastKnownPath lets Reconnect reopen the same workbook, or create a new one when no saved
' path is known.
Imports System.Runtime.InteropServices

Namespace App.Core.DataConnect.Provider
    ''' <summary>
    ''' Implementation using Microsoft Excel (Office-Automatisierung über "Excel.Application")
    ''' </summary>
    Friend Class ExcelProvider
        Implements IDataProvider

        ' Excel-Konstanten (XlHAlign, XlUnderlineStyle, XlBordersIndex, XlLineStyle, XlBorderWeight)
        Private Const xlLeft As Integer = -4131
        Private Const xlCenter As Integer = -4108
        Private Const xlRight As Integer = -4152
        Private Const xlUnderlineStyleNone As Integer = -4142
        Private Const xlUnderlineStyleSingle As Integer = 2
        Private Const xlUnderlineStyleDouble As Integer = -4119
        Private Const xlEdgeLeft As Integer = 7
        Private Const xlEdgeTop As Integer = 8
        Private Const xlEdgeBottom As Integer = 9
        Private Const xlEdgeRight As Integer = 10
        Private Const xlContinuous As Integer = 1
        Private Const xlLineStyleNone As Integer = -4142

        Private ReadOnly _Id As Integer
        ''' <summary>
        ''' Late-bound Excel.Application object. CloseConnection sets it to Nothing.
        ''' </summary>
        Private oExcel As Object
        ''' <summary>
        ''' Workbook opened or created in InitializeProvider. Every cell and sheet access goes
        ''' through it.
        ''' </summary>
        Private _Workbook As Object

        ''' <summary>
        ''' Set to the path passed to InitializeProvider and refreshed by each WorkbookPath read.
        ''' Nothing makes Reconnect add a new empty workbook.
        ''' </summary>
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
                ' A Static local in a Shared property is created once, on the first read, and
                ' shared by all instances. IsAccessible is passed as a function, so the registry
                ' check is not run when info is built.
                Static info As New ProviderType(1, GetType(ExcelProvider), "Microsoft Excel", Function() IsAccessible)
                Return info
            End Get
        End Property

        Private ReadOnly Property InstanceProviderInfo As ProviderType Implements IDataProvider.ProviderInfo
            Get
                ' Returns the shared instance, so the interface and the type report the same
                ' ProviderType.
                Return ProviderInfo
            End Get
        End Property

        ''' <summary>
        ''' checks if Excel is registered on this machine
        ''' </summary>
        Private Shared ReadOnly Property IsAccessible As Boolean
            Get
                Try
                    ' With False as the second argument, GetTypeFromProgID returns Nothing for an
                    ' unregistered ProgID instead of throwing. The Catch turns any other failure
                    ' into False.
                    Return GetTypeFromProgID("Excel.Application", False) IsNot Nothing
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property
#End Region

#Region " Constructor "
        ''' <summary>
        ''' initialized the provider
        ''' </summary>
        ''' <param name="id">DataConnent id</param>
        Public Sub New(id As Integer)
            ' Nothing as the path makes InitializeProvider add a new empty workbook.
            Me.New(id, Nothing)
        End Sub

        ''' <summary>
        ''' initialized the provider
        ''' </summary>
        ''' <param name="id">DataConnent id</param>
        ''' <param name="path">path to the workbook</param>
        Public Sub New(id As Integer, path As String)
            _Id = id
            InitializeProvider(path)
        End Sub

        ''' <summary>
        ''' initializes the provider
        ''' </summary>
        ''' <param name="filePath">path to the workbook, if it is empty a new workbook will be created</param>
        Private Sub InitializeProvider(Optional ByVal filePath As String = Nothing)
            ' Excel is started before the path is stored. If this throws, LastKnownPath keeps its
            ' earlier value.
            Call OpenConnection()

            ' Stored before opening, so Reconnect retries the same path even when this open fails.
            LastKnownPath = filePath

            Try
                If filePath Is Nothing Then
                    _Workbook = oExcel.Workbooks.Add()
                Else
                    _Workbook = oExcel.Workbooks.Open(filePath)
                End If
            Catch ex As Exception
                ' Quits the Excel started by OpenConnection so the failed open holds no running
                ' instance. On Error Resume Next in CloseConnection skips the step for the Nothing
                ' workbook.
                Call CloseConnection()
                Throw New DataConnectException("Die Arbeitsmappe konnte nicht geöffnet werden", DataConnectErrorCode.DataSourceOpenException)
            End Try

            ' Über die Automatisierung wird Workbook_Open nicht von selbst ausgeführt.
            Call Me.TryExecuteMacro("Workbook_Open")

            ' TryExecuteMacro made Excel visible before running the macro, so it is hidden here,
            ' whether or not the macro ran.
            Me.WorkbookVisible = False
        End Sub

        ''' <summary>
        ''' creates the connection to Excel
        ''' </summary>
        Private Sub OpenConnection()
            Try
                oExcel = CreateObject("Excel.Application")
                ' Alerts are turned off so Excel dialogs do not wait for a user during automated
                ' calls such as Close or Quit.
                oExcel.DisplayAlerts = False
            Catch ex As Exception
                Throw New DataConnectException("Verbindung konnte nicht hergestellt werden", DataConnectErrorCode.ConnectionInitializionException)
            End Try
        End Sub

        Private Sub CloseConnection()
            ' catch all exceptions
            On Error Resume Next

            ' Order: close the workbook without saving, quit Excel, then release both COM
            ' references. Each step still runs when an earlier one fails.
            _Workbook.Close(False)
            oExcel.Quit()
            Marshal.ReleaseComObject(_Workbook)
            Marshal.ReleaseComObject(oExcel)

            ' Nothing in both fields marks the connection as closed.
            _Workbook = Nothing
            oExcel = Nothing
        End Sub
#End Region

#Region " IDataProvider "

        ReadOnly Property Id As Integer Implements IDataProvider.Id
            Get
                Return _Id
            End Get
        End Property

        Public Function TryExecuteMacro(macroName As String, ParamArray parameters As Object()) As Boolean Implements IDataProvider.TryExecuteMacro
            Try
                ' Run needs the macro qualified by the quoted workbook name, e.g.
                ' "'Data.xlsx'!Workbook_Open", so the macro of this workbook is found. The
                ' caller's parameters follow the name.
                Dim args As New List(Of Object) From {"'" & _Workbook.Name & "'!" & macroName}
                args.AddRange(parameters)
                ' A macro may open dialogs, so Excel is visible while it runs.
                Me.WorkbookVisible = True
                ' CallByName passes the array as the argument list of Run, so each parameter
                ' reaches the macro separately. Any failure, such as a missing macro, yields
                ' False. Excel stays visible afterwards.
                CallByName(oExcel, "Run", CallType.Method, args.ToArray())
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public ReadOnly Property WorkbookPath As String Implements IDataProvider.WorkbookPath
            Get
                ' A new workbook has no Path until it was saved.
                Dim path As String = If(_Workbook.Path = "", "", _Workbook.FullName)
                ' Reading this property also decides what Reconnect will reopen. An unsaved
                ' workbook maps to Nothing, so Reconnect then creates a new one.
                LastKnownPath = If(path = "", Nothing, path)
                Return path
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements IDataProvider.IsReadOnly
            Get
                Return _Workbook.ReadOnly
            End Get
        End Property

        Public Property WorkbookVisible As Boolean Implements IDataProvider.WorkbookVisible
            Get
                Return oExcel.Visible
            End Get
            Set(value As Boolean)
                oExcel.Visible = value
            End Set
        End Property

        Public ReadOnly Property IsConnected As Boolean Implements IDataProvider.IsConnected
            Get
                Try
                    ' Reading A1 of the first sheet serves as a probe, and any error reports
                    ' False. With no sheets, ElementAtOrDefault gives Nothing, and the TableCell
                    ' constructor then throws, which also yields False.
                    Me.GetValue(New TableCell(GetWorksheets().ElementAtOrDefault(0), "A", "1"))
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Public Function GetWorksheets() As IEnumerable(Of String) Implements IDataProvider.GetWorksheets
            Dim result As New List(Of String)()
            ' Worksheets is 1-based in Excel automation, hence 1 To Count.
            For index As Integer = 1 To _Workbook.Worksheets.Count
                result.Add(_Workbook.Worksheets(index).Name)
            Next
            Return result
        End Function

        Sub Save() Implements IDataProvider.Save
            Try
                _Workbook.Save()
            Catch ex As Exception
                ' The original exception stays attached as the inner exception.
                Throw New DataConnectException(ex.Message, DataConnectErrorCode.OperationFailed, ex)
            End Try
        End Sub

        Public Sub Reconnect() Implements IDataProvider.Reconnect
            Try
                ' CloseConnection already ignores errors on its own. This guard ensures the reopen
                ' below runs in any case.
                Call CloseConnection()
            Catch ex As Exception
                ' nothing todo, just reopen
            End Try
            InitializeProvider(LastKnownPath)
        End Sub

        Public Sub BringToFront() Implements IDataProvider.BringToFront
            ' its only necessary to bring the window to the foreground, when it is visible
            If Me.WorkbookVisible Then
                ' Where user32 is missing, NativeMethods.ShowWindow returns False and these calls
                ' have no effect.
                Dim hwnd As Integer = oExcel.Hwnd
                NativeMethods.ShowWindow(hwnd, 2)
                NativeMethods.ShowWindow(hwnd, 1)
            End If
        End Sub

        Public Function GetValue(range As TableCellRange, Optional abortByEmty As Boolean = False) As IEnumerable(Of String) Implements IDataProvider.GetValue
            Dim result As New Queue(Of String)
            Dim values As Object = GetExcelRange(range).Value

            ' A single cell gives a scalar, a larger range a two-dimensional array (1-based).
            If Not TypeOf values Is Array Then values = New Object(,) {{values}}
            Dim arr = DirectCast(values, Array)
            ' Rows come first, then columns, so B1:C2 yields B1, C1, B2, C2. Using the array
            ' bounds also covers the wrapped scalar, whose bounds start at 0.
            For r = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                For c = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                    ' Empty cells arrive as Nothing and become "". Other values are converted with
                    ' ToString, not with the cell's display format.
                    Dim cell As String = If(arr.GetValue(r, c), "").ToString()
                    ' The first empty cell ends the result. Values 1, empty, 3 yield only "1".
                    If abortByEmty AndAlso cell = "" Then Return result
                    result.Enqueue(cell)
                Next
            Next
            Return result
        End Function

        Public Function GetText(range As TableCellRange, Optional abortByEmtyNotMergedCell As Boolean = False) As IEnumerable(Of String) Implements IDataProvider.GetText
            Dim result As New Queue(Of String)
            ' The first cell of the range counts as the last text cell until a non-empty cell is
            ' found.
            Dim lastCellWithText As TableCell = range.Cell1
            For Each cell As TableCell In range
                ' Return formatted text
                Dim text As String = CStr(GetExcelRange(cell).Text)

                ' An empty cell ends the scan unless it lies in a horizontal merge reaching back
                ' to the last text cell. Example: "Name" merged over B1:D1 gives "Name" for B1,
                ' and C1 and D1 come back as "" and are kept.
                If abortByEmtyNotMergedCell AndAlso text = "" Then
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
        ''' True, if the cell is the empty part of a horizontal merge that starts at the last
        ''' non empty cell of the scan (see CalcProvider).
        ''' </summary>
        Private Function IsNotFirstHorizontalMergedCell(cell As TableCell, lastCellWithText As TableCell) As Boolean
            Dim latestCells As New TableCellRange(lastCellWithText, cell)
            ' With fewer than two columns from the last text cell to this cell, there is no
            ' horizontal merge to continue.
            If latestCells.ColumnCount >= 2 Then
                Return CBool(GetExcelRange(latestCells).MergeCells)
            Else
                Return False
            End If
        End Function

        Public Function HasFormula(cell As TableCell) As Boolean Implements IDataProvider.HasFormula
            Return CBool(GetExcelRange(cell).HasFormula)
        End Function

        Public Sub SetValue(cell As TableCell, value As String) Implements IDataProvider.SetValue
            ' Excel interprets the text as if it was typed (numbers, dates, percent values).
            GetExcelRange(cell).Value = If(value, "")
        End Sub

        Public Sub InsertRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.InsertRow
            ' rowIndex is 1-based like the Excel rows; the row at rowIndex moves down.
            _Workbook.Worksheets(workSheet).Rows(rowIndex).Insert()
        End Sub

        Public Sub DeleteRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.DeleteRow
            _Workbook.Worksheets(workSheet).Rows(rowIndex).Delete()
        End Sub

        Sub SetTextAlign(range As TableCellRange, hAlign As HorizontalAlignment) Implements IDataProvider.SetTextAlign
            ' Any value other than Center or Right, including Left, ends as xlLeft.
            Dim align As Integer = xlLeft
            Select Case hAlign
                Case HorizontalAlignment.Center
                    align = xlCenter
                Case HorizontalAlignment.Right
                    align = xlRight
            End Select
            GetExcelRange(range).HorizontalAlignment = align
        End Sub

        Public Sub SetBold(range As TableCellRange, value As Boolean) Implements IDataProvider.SetBold
            GetExcelRange(range).Font.Bold = value
        End Sub

        Sub SetBorder(range As TableCellRange, border As Borders, borderWeight As BorderWeights, lineStyle As LineStyles) Implements IDataProvider.SetBorder
            Dim excelRange As Object = GetExcelRange(range)
            Dim sides As New Dictionary(Of Borders, Integer) From {
                {Borders.Left, xlEdgeLeft}, {Borders.Top, xlEdgeTop}, {Borders.Right, xlEdgeRight}, {Borders.Bottom, xlEdgeBottom}}
            ' XlBorderWeight: xlHairline 1, xlThin 2, xlMedium -4138, xlThick 4
            Dim weight = {1, 2, -4138, 4}(borderWeight)
            For Each side In sides
                ' Borders is treated as flags, so Left Or Bottom sets two edges.
                If (border And side.Key) <> 0 Then
                    Dim edge As Object = excelRange.Borders(side.Value)
                    edge.LineStyle = If(lineStyle = LineStyles.None, xlLineStyleNone, xlContinuous)
                    ' Weight is set only for a visible line. None just removes the line style.
                    If lineStyle <> LineStyles.None Then edge.Weight = weight
                End If
            Next
        End Sub

        Public Sub SetUnderlineStyle(range As TableCellRange, underlineStyle As UnderlineStyles) Implements IDataProvider.SetUnderlineStyle
            ' Any style other than Single or Double removes the underline.
            Dim style As Integer = xlUnderlineStyleNone
            Select Case underlineStyle
                Case UnderlineStyles.Single
                    style = xlUnderlineStyleSingle
                Case UnderlineStyles.Double
                    style = xlUnderlineStyleDouble
            End Select
            GetExcelRange(range).Font.Underline = style
        End Sub

        Protected Sub Dispose(disposing As Boolean)
            ' Only the first call closes the connection. Errors while closing are swallowed so
            ' Dispose does not throw.
            If Not Me.disposedValue Then
                If disposing Then
                    Try
                        Call CloseConnection()
                    Catch ex As Exception
                    End Try
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDataProvider.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        <DebuggerNonUserCode>
        Private Function GetExcelRange(range As TableCellRange) As Object
            ' range.Cell1.Table selects the worksheet, so the whole range is read from the sheet
            ' of its first cell. ToString(False) supplies the address without the sheet name.
            Return _Workbook.Worksheets(range.Cell1.Table).Range(range.ToString(False))
        End Function

#End Region

    End Class
End Namespace
