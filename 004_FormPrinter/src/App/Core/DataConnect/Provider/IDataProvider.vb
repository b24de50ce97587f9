' Adds workbook operations to the connection properties. These cover saving, reconnecting and
' running a macro, which reports success as a Boolean. They also cover reading and writing cell
' ranges, inserting and deleting rows by worksheet name and index, and formatting alignment, bold,
' borders and underline.
Imports System.Windows.Forms
Imports FormPrinter.Gui_FP.Gui.FPWindows

Namespace App.Core.DataConnect.Provider
  Public Interface IDataProvider
    Inherits IDataConenctConnectionProperties

    ReadOnly Property ProviderInfo As ProviderType

    Sub Save()

    Sub Reconnect()

    Function TryExecuteMacro(macroName As String, ParamArray parameters As Object()) As Boolean

    ''' <summary>
    ''' GetText and GetValue both return a sequence of strings for a range. Their optional flags
    ''' default to False when callers omit them.
    ''' </summary>
    Function GetText(range As TableCellRange, Optional abortByEmtyNotMergedCell As Boolean = False) As IEnumerable(Of String)
    Function GetValue(range As TableCellRange, Optional abortByEmty As Boolean = False) As IEnumerable(Of String)

    Function HasFormula(cell As TableCell) As Boolean

    Sub SetValue(cell As TableCell, value As String)
    Sub InsertRow(workSheet As String, rowIndex As Integer)
    Sub DeleteRow(workSheet As String, rowIndex As Integer)


    Sub SetTextAlign(range As TableCellRange, hAlign As HorizontalAlignment)
    Sub SetBold(range As TableCellRange, value As Boolean)
    ''' <summary>
    ''' Borders values are single bits, so several sides can be combined in one call; for example,
    ''' Left Or Top = 3.
    ''' </summary>
    Sub SetBorder(range As TableCellRange, border As Borders, borderWeight As BorderWeights, lineStyle As LineStyles)
    Sub SetUnderlineStyle(range As TableCellRange, underlineStyle As UnderlineStyles)

  End Interface

End Namespace
