' Stand-in support for the spreadsheet programs (OpenOffice/LibreOffice Calc and Excel), which are
' reached by office automation and can't be had here. A StandInWorkbook is one open workbook held by
' ClosedXML, which reads and writes real .xlsx files; CalcStandIn.vb and ExcelStandIn.vb put the
' members the providers call on top of it. Workbook macros can't run here: the two macros the
' program calls are answered by StandInWorkbook.RunMacro.
Imports System.Globalization
Imports System.IO
Imports ClosedXML.Excel

Namespace Stubs.Office
   Public Class StandInWorkbook
      Public ReadOnly Property Book As XLWorkbook
      Public Property Path As String
      Public Property Visible As Boolean = True

      ''' <summary>
      ''' new workbook with one sheet "Tabelle1". There is no spreadsheet window where the user could save
      ''' it, so it is stored at once as name.xlsx (name2.xlsx, ... if taken) in the user's documents folder.
      ''' </summary>
      Public Shared Function CreateNew(name As String) As StandInWorkbook
         Dim folder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
         Dim filePath = System.IO.Path.Combine(folder, name & ".xlsx")
         Dim n = 1
         While File.Exists(filePath)
            n += 1
            filePath = System.IO.Path.Combine(folder, name & n & ".xlsx")
         End While
         Using wb As New XLWorkbook()
            wb.Worksheets.Add("Tabelle1")
            wb.SaveAs(filePath)
         End Using
         Return New StandInWorkbook(filePath)
      End Function

      Public Sub New(filePath As String)
         If Not File.Exists(filePath) Then Throw New FileNotFoundException("Datei nicht gefunden", filePath)
         Book = New XLWorkbook(filePath)
         Path = System.IO.Path.GetFullPath(filePath)
      End Sub

      Public ReadOnly Property IsReadOnly As Boolean
         Get
            Return Path <> "" AndAlso New FileInfo(Path).IsReadOnly
         End Get
      End Property

      Public Sub Save()
         If Path = "" Then Throw New IOException("Die Arbeitsmappe hat noch keinen Speicherort")
         Book.SaveAs(Path)
      End Sub

      Public Function Sheet(name As String) As IXLWorksheet
         Dim ws As IXLWorksheet = Nothing
         If Not Book.TryGetWorksheet(name, ws) Then Throw New ArgumentException("Tabellenblatt nicht gefunden: " & name)
         Return ws
      End Function

      ''' <summary>text as shown in the cell</summary>
      Public Shared Function CellText(cell As IXLCell) As String
         Return cell.GetFormattedString()
      End Function

      ''' <summary>text typed into a cell: a number becomes a number, anything else text</summary>
      Public Shared Sub SetTyped(cell As IXLCell, value As Object)
         Dim d As Double
         If TypeOf value Is String AndAlso Double.TryParse(CStr(value), NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, d) Then
            cell.Value = d
         ElseIf TypeOf value Is String Then
            cell.Value = CStr(value)
         Else
            cell.Value = Convert.ToDouble(value, CultureInfo.InvariantCulture)
         End If
      End Sub

      ''' <summary>True if first and last cell lie in one merged area</summary>
      Public Shared Function IsMerged(range As IXLRange) As Boolean
         Dim first = range.FirstCell().Address.ToStringRelative()
         Dim last = range.LastCell().Address.ToStringRelative()
         Return range.Worksheet.MergedRanges.Any(Function(m) m.Contains(first) AndAlso m.Contains(last))
      End Function

      Public Shared Sub SetBorder(range As IXLRange, left As Boolean, top As Boolean, right As Boolean, bottom As Boolean, style As XLBorderStyleValues)
         If left Then range.Style.Border.LeftBorder = style
         If top Then range.Style.Border.TopBorder = style
         If right Then range.Style.Border.RightBorder = style
         If bottom Then range.Style.Border.BottomBorder = style
      End Sub

      ''' <summary>
      ''' The workbook macros the program calls. Workbook_Open does nothing here.
      ''' FormPrinter_Seriendruck_Update(row) prepares the next consecutive record: every number in
      ''' that row (no formula) goes up by one. Other names: False (no such macro).
      ''' </summary>
      Public Function RunMacro(name As String, args As Object()) As Boolean
         Select Case name
            Case "Workbook_Open"
               Return True
            Case "FormPrinter_Seriendruck_Update"
               Dim row = Integer.Parse(CStr(args(0)), CultureInfo.InvariantCulture)
               For Each ws In Book.Worksheets
                  For Each cell In ws.Row(row).CellsUsed()
                     If Not cell.HasFormula AndAlso cell.DataType = XLDataType.Number Then cell.Value = cell.GetDouble() + 1
                  Next
               Next
               Return True
            Case Else
               Return False
         End Select
      End Function
   End Class
End Namespace
