' Stand-in for Microsoft Excel reached by office automation (CreateObject("Excel.Application")),
' which can't be had here. Only the members ExcelProvider calls exist; the workbooks are .xlsx files
' read and written by ClosedXML (StandInWorkbook).
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Stubs.Office
   <ProgId("Excel.Application")>
   Public Class ExcelApplication
      Public ReadOnly Property Workbooks As New ExcelWorkbooks()
      Public Property Visible As Boolean
      Public Property DisplayAlerts As Boolean = True
      ''' <summary>
      ''' Always 0, unlike Excel, which returns the application window handle.
      ''' </summary>
      Public ReadOnly Property Hwnd As Integer = 0

      ''' <summary>Run("'Book.xlsx'!MacroName", args...): the macros StandInWorkbook.RunMacro answers</summary>
      Public Function Run(macro As String, ParamArray args As Object()) As Object
         ' With no "!" the book name is empty, so no workbook matches and the call throws. Excel
         ' would look the macro up in the open books. Any return value of the macro is dropped.
         Dim pos = macro.LastIndexOf("!"c)
         Dim bookName = macro.Substring(0, Math.Max(pos, 0)).Trim("'"c)
         Dim wb = Workbooks.Items.FirstOrDefault(Function(w) w.Name = bookName)
         If wb Is Nothing OrElse Not wb.Book.RunMacro(macro.Substring(pos + 1), args) Then
            Throw New COMException("Das Makro '" & macro & "' ist nicht verfügbar.")
         End If
         Return Nothing
      End Function

      ''' <summary>
      ''' Does nothing here. Excel would close the application.
      ''' </summary>
      Public Sub Quit()
      End Sub
   End Class

   Public Class ExcelWorkbooks
      Friend ReadOnly Items As New List(Of ExcelWorkbook)

      Public Function Add() As ExcelWorkbook
         Dim book = StandInWorkbook.CreateNew("Mappe" & (Items.Count + 1))
         Dim wb = New ExcelWorkbook(book, IO.Path.GetFileName(book.Path))
         Items.Add(wb)
         Return wb
      End Function

      Public Function Open(fileName As String) As ExcelWorkbook
         Dim wb = New ExcelWorkbook(New StandInWorkbook(fileName), IO.Path.GetFileName(fileName))
         Items.Add(wb)
         Return wb
      End Function
   End Class

   Public Class ExcelWorkbook
      Friend ReadOnly Book As StandInWorkbook
      Public ReadOnly Property Name As String

      Public Sub New(book As StandInWorkbook, name As String)
         Me.Book = book
         Me.Name = name
      End Sub

      Public ReadOnly Property Path As String
         Get
            If Book.Path = "" Then Return ""
            Return IO.Path.GetDirectoryName(Book.Path)
         End Get
      End Property

      Public ReadOnly Property FullName As String
         Get
            If Book.Path = "" Then Return Name
            Return Book.Path
         End Get
      End Property

      Public ReadOnly Property [ReadOnly] As Boolean
         Get
            Return Book.IsReadOnly
         End Get
      End Property

      Public ReadOnly Property Worksheets As ExcelSheets
         Get
            Return New ExcelSheets(Book)
         End Get
      End Property

      Public Sub Save()
         Book.Save()
      End Sub

      Public Sub Close(saveChanges As Boolean)
         If saveChanges Then Book.Save()
         Book.Book.Dispose()
      End Sub
   End Class

   Public Class ExcelSheets
      Private ReadOnly book As StandInWorkbook
      Public Sub New(book As StandInWorkbook)
         Me.book = book
      End Sub
      Public ReadOnly Property Count As Integer
         Get
            Return book.Book.Worksheets.Count
         End Get
      End Property
      ''' <summary>by number (from 1) or by name</summary>
      Default Public ReadOnly Property Item(index As Object) As ExcelSheet
         Get
            If TypeOf index Is String Then Return New ExcelSheet(book.Sheet(CStr(index)))
            Return New ExcelSheet(book.Book.Worksheet(CInt(index)))
         End Get
      End Property
   End Class

   Public Class ExcelSheet
      Private ReadOnly ws As IXLWorksheet
      Public Sub New(ws As IXLWorksheet)
         Me.ws = ws
      End Sub
      Public ReadOnly Property Name As String
         Get
            Return ws.Name
         End Get
      End Property
      Public Function Range(address As String) As ExcelRange
         Return New ExcelRange(ws.Range(address))
      End Function
      Public Function Rows(index As Integer) As ExcelRow
         Return New ExcelRow(ws, index)
      End Function
   End Class

   Public Class ExcelRow
      Private ReadOnly ws As IXLWorksheet
      Private ReadOnly index As Integer
      Public Sub New(ws As IXLWorksheet, index As Integer)
         Me.ws = ws
         Me.index = index
      End Sub
      Public Sub Insert()
         ws.Row(index).InsertRowsAbove(1)
      End Sub
      Public Sub Delete()
         ws.Row(index).Delete()
      End Sub
   End Class

   Public Class ExcelRange
      Private ReadOnly range As IXLRange
      Public Sub New(range As IXLRange)
         Me.range = range
      End Sub

      ''' <summary>one cell: its value; several: a 1-based two-dimensional array. Set: typed text.</summary>
      Public Property Value As Object
         Get
            If range.Cells().Count() = 1 Then Return CellValue(range.FirstCell())
            Dim result = Array.CreateInstance(GetType(Object), {range.RowCount(), range.ColumnCount()}, {1, 1})
            For Each c In range.Cells()
               result.SetValue(CellValue(c), c.Address.RowNumber - range.RangeAddress.FirstAddress.RowNumber + 1,
                               c.Address.ColumnNumber - range.RangeAddress.FirstAddress.ColumnNumber + 1)
            Next
            Return result
         End Get
         Set(value As Object)
            ' The same value goes to every cell. Excel instead spreads a two-dimensional array
            ' across the range cell by cell.
            For Each c In range.Cells()
               StandInWorkbook.SetTyped(c, value)
            Next
         End Set
      End Property

      ''' <summary>
      ''' Only numbers keep their type. Dates and Booleans come back as text, where Excel returns
      ''' them typed.
      ''' </summary>
      Private Shared Function CellValue(c As IXLCell) As Object
         If c.DataType = XLDataType.Number Then Return c.GetDouble()
         Return StandInWorkbook.CellText(c)
      End Function

      Public ReadOnly Property Text As String
         Get
            Return StandInWorkbook.CellText(range.FirstCell())
         End Get
      End Property

      Public ReadOnly Property HasFormula As Boolean
         Get
            Return range.Cells().Any(Function(c) c.HasFormula)
         End Get
      End Property

      Public ReadOnly Property MergeCells As Boolean
         Get
            Return StandInWorkbook.IsMerged(range)
         End Get
      End Property

      Public WriteOnly Property HorizontalAlignment As Integer
         Set(value As Integer)
            ' Every value other than the two compared ones gives left alignment. Excel knows
            ' further alignments.
            range.Style.Alignment.Horizontal = If(value = -4108, XLAlignmentHorizontalValues.Center,
                                                 If(value = -4152, XLAlignmentHorizontalValues.Right, XLAlignmentHorizontalValues.Left))
         End Set
      End Property

      Public ReadOnly Property Font As ExcelFont
         Get
            Return New ExcelFont(range)
         End Get
      End Property

      Public ReadOnly Property Borders(index As Integer) As ExcelBorder
         Get
            Return New ExcelBorder(range, index)
         End Get
      End Property
   End Class

   Public Class ExcelFont
      Private ReadOnly range As IXLRange
      Public Sub New(range As IXLRange)
         Me.range = range
      End Sub
      Public WriteOnly Property Bold As Boolean
         Set(value As Boolean)
            range.Style.Font.Bold = value
         End Set
      End Property
      Public WriteOnly Property Underline As Integer
         Set(value As Integer)
            range.Style.Font.Underline = If(value = 2, XLFontUnderlineValues.Single, If(value = -4119, XLFontUnderlineValues.Double, XLFontUnderlineValues.None))
         End Set
      End Property
   End Class

   ''' <summary>one edge: 7 left, 8 top, 9 bottom, 10 right</summary>
   Public Class ExcelBorder
      Private ReadOnly range As IXLRange
      Private ReadOnly index As Integer
      Private lineStyleValue As Integer = 1
      Public Sub New(range As IXLRange, index As Integer)
         Me.range = range
         Me.index = index
      End Sub
      Public WriteOnly Property LineStyle As Integer
         Set(value As Integer)
            lineStyleValue = value
            ' Any line style other than 1 removes the edge. Excel would draw dashed and other
            ' styles.
            Apply(If(value = 1, XLBorderStyleValues.Thin, XLBorderStyleValues.None))
         End Set
      End Property
      Public WriteOnly Property Weight As Integer
         Set(value As Integer)
            If lineStyleValue <> 1 Then Return
            Apply(If(value = 1, XLBorderStyleValues.Hair, If(value = 2, XLBorderStyleValues.Thin, If(value = 4, XLBorderStyleValues.Thick, XLBorderStyleValues.Medium))))
         End Set
      End Property
      Private Sub Apply(style As XLBorderStyleValues)
         StandInWorkbook.SetBorder(range, index = 7, index = 8, index = 10, index = 9, style)
      End Sub
   End Class
End Namespace
