' Stand-in for OpenOffice/LibreOffice Calc reached by office automation
' (CreateObject("com.sun.star.ServiceManager")), which can't be had here. Only the members
' CalcProvider calls exist; the documents are .xlsx files read and written by ClosedXML
' (StandInWorkbook).
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Stubs.Office
   <ProgId("com.sun.star.ServiceManager")>
   Public Class CalcServiceManager
      Private ReadOnly desktop As New CalcDesktop()

      Public Function createInstance(serviceName As String) As Object
         Select Case serviceName
            Case "com.sun.star.frame.Desktop"
               Return desktop
            Case "com.sun.star.script.provider.MasterScriptProviderFactory"
               Return New CalcScriptProviderFactory(desktop)
            Case Else
               Throw New COMException("Unbekannter Dienst " & serviceName)
         End Select
      End Function

      Public Function Bridge_GetStruct(structName As String) As Object
         Select Case structName
            Case "com.sun.star.beans.PropertyValue"
               Return New CalcStruct.PropertyValue()
            Case "com.sun.star.table.BorderLine"
               Return New CalcStruct.BorderLine()
            Case "com.sun.star.table.TableBorder"
               Return New CalcStruct.TableBorder()
            Case Else
               Throw New COMException("Unbekannte Struktur " & structName)
         End Select
      End Function
   End Class

   Public Class CalcStruct
      Public Class PropertyValue
         Public Property Name As String
         Public Property Value As Object
      End Class
      Public Class BorderLine
         Public Property OuterLineWidth As Integer
      End Class
      Public Class TableBorder
         Public Property LeftLine As Object
         Public Property TopLine As Object
         Public Property RightLine As Object
         Public Property BottomLine As Object
         Public Property IsLeftLineValid As Boolean
         Public Property IsTopLineValid As Boolean
         Public Property IsRightLineValid As Boolean
         Public Property IsBottomLineValid As Boolean
      End Class
   End Class

   Public Class CalcDesktop
      Public Property CurrentComponent As CalcDocument

      Public Function loadComponentFromURL(url As String, targetFrame As String, searchFlags As Integer, args As Object()) As Object
         Dim hidden = args IsNot Nothing AndAlso args.OfType(Of CalcStruct.PropertyValue).Any(Function(p) p.Name = "Hidden" AndAlso CBool(p.Value))
         Dim book As StandInWorkbook
         If url = "private:factory/scalc" Then
            book = StandInWorkbook.CreateNew("Unbenannt")
         Else
            book = New StandInWorkbook(Uri.UnescapeDataString(url.Substring("file:///".Length)))
         End If
         book.Visible = Not hidden
         CurrentComponent = New CalcDocument(book)
         Return CurrentComponent
      End Function
   End Class

   Public Class CalcDocument
      Friend ReadOnly Book As StandInWorkbook

      Public Sub New(book As StandInWorkbook)
         Me.Book = book
      End Sub

      Public Function getLocation() As String
         If Book.Path = "" Then Return ""
         ' Only spaces are percent-encoded here. Calc's document URL encodes every character that
         ' a URL does not allow.
         Return "file:///" & Book.Path.Replace(" ", "%20")
      End Function

      Public Function IsReadonly() As Boolean
         Return Book.IsReadOnly
      End Function

      Public Sub store()
         Book.Save()
      End Sub

      Public Sub Close(deliverOwnership As Boolean)
         Book.Book.Dispose()
      End Sub

      Public ReadOnly Property CurrentController As CalcController
         Get
            Return New CalcController(Book)
         End Get
      End Property

      Public Function getCurrentController() As CalcController
         Return CurrentController
      End Function

      Public Function getSheets() As CalcSheets
         Return New CalcSheets(Book)
      End Function
   End Class

   Public Class CalcController
      Private ReadOnly window As CalcWindow
      Public Sub New(book As StandInWorkbook)
         window = New CalcWindow(book)
      End Sub
      ''' <summary>
      ''' Frame returns the controller itself, not a separate frame object as in Calc. Each
      ''' CurrentController read builds a new controller.
      ''' </summary>
      Public ReadOnly Property Frame As CalcController
         Get
            Return Me
         End Get
      End Property
      Public Function getFrame() As CalcController
         Return Me
      End Function
      Public Function getContainerWindow() As CalcWindow
         Return window
      End Function
   End Class

   ''' <summary>the document window; there is no real window, only its visible flag</summary>
   Public Class CalcWindow
      Private ReadOnly book As StandInWorkbook
      Public Sub New(book As StandInWorkbook)
         Me.book = book
      End Sub
      Public Function IsVisible() As Boolean
         Return book.Visible
      End Function
      Public Sub setVisible(value As Boolean)
         book.Visible = value
      End Sub
      ''' <summary>
      ''' Gives 0 for every call and ignores both arguments, where Calc returns the real window
      ''' handle.
      ''' </summary>
      Public Function getWindowHandle(processId As Object(), systemType As Short) As Integer
         Return 0
      End Function
   End Class

   Public Class CalcSheets
      Private ReadOnly book As StandInWorkbook
      Public Sub New(book As StandInWorkbook)
         Me.book = book
      End Sub
      Public ReadOnly Property Count As Integer
         Get
            Return book.Book.Worksheets.Count
         End Get
      End Property
      Public Function getByIndex(index As Integer) As CalcSheet
         Return New CalcSheet(book.Book.Worksheet(index + 1))
      End Function
      Public Function getByName(name As String) As CalcSheet
         Return New CalcSheet(book.Sheet(name))
      End Function
   End Class

   Public Class CalcSheet
      Private ReadOnly ws As IXLWorksheet
      Public Sub New(ws As IXLWorksheet)
         Me.ws = ws
      End Sub
      Public ReadOnly Property Name As String
         Get
            Return ws.Name
         End Get
      End Property
      Public Function getCellRangeByName(address As String) As CalcCellRange
         Return New CalcCellRange(ws.Range(address))
      End Function
      Public Function GetRows() As CalcRows
         Return New CalcRows(ws)
      End Function
   End Class

   Public Class CalcRows
      Private ReadOnly ws As IXLWorksheet
      Public Sub New(ws As IXLWorksheet)
         Me.ws = ws
      End Sub
      Public Sub InsertByIndex(index As Integer, count As Integer)
         ws.Row(index + 1).InsertRowsAbove(count)
      End Sub
      Public Sub RemoveByIndex(index As Integer, count As Integer)
         ws.Rows(index + 1, index + count).Delete()
      End Sub
   End Class

   Public Class CalcCellRange
      Private ReadOnly range As IXLRange
      Public Sub New(range As IXLRange)
         Me.range = range
      End Sub

      ''' <summary>rows of cell values: numbers as Double, everything else as text</summary>
      Public Function getDataArray() As Object()
         Return range.Rows().Select(Function(r) r.Cells().Select(
            Function(c) If(c.DataType = XLDataType.Number, CObj(c.GetDouble()), CObj(StandInWorkbook.CellText(c)))).ToArray()).Cast(Of Object).ToArray()
      End Function

      Public Property [String] As String
         Get
            Return StandInWorkbook.CellText(range.FirstCell())
         End Get
         Set(value As String)
            range.FirstCell().Value = value
         End Set
      End Property

      Public ReadOnly Property Formula As String
         Get
            Dim cell = range.FirstCell()
            If cell.HasFormula Then Return "=" & cell.FormulaA1
            Return StandInWorkbook.CellText(cell)
         End Get
      End Property

      Public Sub setValue(value As Double)
         range.FirstCell().Value = value
      End Sub

      Public Function getIsMerged() As Boolean
         Return StandInWorkbook.IsMerged(range)
      End Function

      Public WriteOnly Property HoriJustify As Integer
         Set(value As Integer)
            ' Only indexes 0 to 3 are mapped. Calc's further horizontal justifications throw
            ' IndexOutOfRangeException in this stub.
            range.Style.Alignment.Horizontal = {XLAlignmentHorizontalValues.General, XLAlignmentHorizontalValues.Left,
                                                XLAlignmentHorizontalValues.Center, XLAlignmentHorizontalValues.Right}(value)
         End Set
      End Property

      Public WriteOnly Property CharWeight As Single
         Set(value As Single)
            range.Style.Font.Bold = value > 100
         End Set
      End Property

      Public WriteOnly Property CharUnderline As Integer
         Set(value As Integer)
            ' Only the first three underline values are mapped. Calc's other underline kinds throw
            ' here instead of being applied.
            range.Style.Font.Underline = {XLFontUnderlineValues.None, XLFontUnderlineValues.Single, XLFontUnderlineValues.Double}(value)
         End Set
      End Property

      Public Sub SetPropertyValue(name As String, value As Object)
         If name <> "TableBorder" Then Throw New COMException("Unbekannte Eigenschaft " & name)
         Dim border = DirectCast(value, CalcStruct.TableBorder)
         ' Only LeftLine's width is read, and that one style goes to every valid edge. Calc
         ' applies each edge's own line.
         Dim width = DirectCast(border.LeftLine, CalcStruct.BorderLine).OuterLineWidth
         Dim style = If(width <= 2, XLBorderStyleValues.Hair, If(width <= 18, XLBorderStyleValues.Thin, If(width <= 88, XLBorderStyleValues.Medium, XLBorderStyleValues.Thick)))
         StandInWorkbook.SetBorder(range, border.IsLeftLineValid, border.IsTopLineValid, border.IsRightLineValid, border.IsBottomLineValid, style)
      End Sub
   End Class

   Public Class CalcScriptProviderFactory
      Private ReadOnly desktop As CalcDesktop
      Public Sub New(desktop As CalcDesktop)
         Me.desktop = desktop
      End Sub
      Public Function createScriptProvider(context As Object) As CalcScriptProvider
         Return New CalcScriptProvider(desktop)
      End Function
   End Class

   ''' <summary>
   ''' Scripts "vnd.sun.star.script:Standard.Module1.NAME?language=Basic&amp;location=document"
   ''' of the current document; the macros are those StandInWorkbook.RunMacro answers.
   ''' </summary>
   Public Class CalcScriptProvider
      Private ReadOnly desktop As CalcDesktop
      Public Sub New(desktop As CalcDesktop)
         Me.desktop = desktop
      End Sub
      Public Function getScript(uri As String) As CalcScript
         Dim m = Text.RegularExpressions.Regex.Match(uri, "^vnd\.sun\.star\.script:Standard\.Module1\.(\w+)\?language=Basic&location=(\w+)$")
         If Not m.Success OrElse m.Groups(2).Value <> "document" OrElse desktop.CurrentComponent Is Nothing OrElse
            Not {"Workbook_Open", "FormPrinter_Seriendruck_Update"}.Contains(m.Groups(1).Value) Then
            Throw New COMException("Das Skript wurde nicht gefunden: " & uri)
         End If
         Return New CalcScript(desktop.CurrentComponent.Book, m.Groups(1).Value)
      End Function
   End Class

   Public Class CalcScript
      Private ReadOnly book As StandInWorkbook
      Private ReadOnly name As String
      Public Sub New(book As StandInWorkbook, name As String)
         Me.book = book
         Me.name = name
      End Sub
      Public Function invoke(params As Object(), ByRef outParamIndex As Object, ByRef outParam As Object) As Object
         Return book.RunMacro(name, params)
      End Function
   End Class
End Namespace
