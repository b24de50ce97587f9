Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  ''' <summary>
  ''' Formularspezifische Druckkorrektur (Ergebnis der Druckergebnis-Optimierung) für einen Drucker,
  ''' einen Papiereinzug und eine Papiergröße. Die Matrix bezieht sich auf die Hochformat-Lage des
  ''' Papiers in 1/100 Zoll; für Querformat wird sie in die gedrehten Koordinaten umgerechnet.
  ''' </summary>
  <Serializable>
  Public Class CalibrationMatrix

    Public ReadOnly Property PrinterName As String
    Public ReadOnly Property PaperSourceName As String
    Public ReadOnly Property PrinterPaperSize As USize
    ''' <summary>
    ''' Vom Benutzer bestätigt (Druckergebnis geprüft). Unbestätigte Matrizen führen nach dem Druck
    ''' zum Angebot der Druckergebnis-Optimierung.
    ''' </summary>
    Public ReadOnly Property IsConfirmed As Boolean
    ''' <summary>
    ''' Die sechs Elemente der Matrix (M11, M12, M21, M22, OffsetX, OffsetY).
    ''' </summary>
    Public ReadOnly Property Elements As Single()

    Public Sub New(printerName As String, paperSourceName As String, printerPaperSize As USize, elements As Single(), isConfirmed As Boolean)
      If elements Is Nothing OrElse elements.Length <> 6 Then Throw New ArgumentException("Eine Kalibrierungsmatrix benötigt 6 Elemente", NameOf(elements))
      _PrinterName = If(printerName, "")
      _PaperSourceName = If(paperSourceName, "")
      _PrinterPaperSize = printerPaperSize
      _Elements = CType(elements.Clone(), Single())
      _IsConfirmed = isConfirmed
    End Sub

    Public Sub New(printerName As String, paperSourceName As String, printerPaperSize As USize, matrix As Matrix, isConfirmed As Boolean)
      Me.New(printerName, paperSourceName, printerPaperSize, matrix.Elements, isConfirmed)
    End Sub

    ''' <summary>
    ''' Keine Korrektur, unbestätigt: nach dem ersten Druck wird die Optimierung angeboten.
    ''' </summary>
    Public Shared Function CreateIdentity(printerName As String, paperSourceName As String, printerPaperSize As USize) As CalibrationMatrix
      Return New CalibrationMatrix(printerName, paperSourceName, printerPaperSize, New Single() {1, 0, 0, 1, 0, 0}, False)
    End Function

    Public Function CopyFor(printerName As String, paperSourceName As String, printerPaperSize As USize) As CalibrationMatrix
      Return New CalibrationMatrix(printerName, paperSourceName, printerPaperSize, Elements, IsConfirmed)
    End Function

    Public Function AsUnconfirmed() As CalibrationMatrix
      Return New CalibrationMatrix(PrinterName, PaperSourceName, PrinterPaperSize, Elements, False)
    End Function

    Public Function AsConfirmed() As CalibrationMatrix
      Return New CalibrationMatrix(PrinterName, PaperSourceName, PrinterPaperSize, Elements, True)
    End Function

    Public ReadOnly Property IsIdentity As Boolean
      Get
        Using m = GetMatrix()
          Return m.IsIdentity
        End Using
      End Get
    End Property

    Public Function GetMatrix() As Matrix
      Return New Matrix(Elements(0), Elements(1), Elements(2), Elements(3), Elements(4), Elements(5))
    End Function

    ''' <summary>
    ''' Verknüpft die Korrektur mit der übergebenen Transformation, sodass alles danach Gezeichnete
    ''' korrigiert wird. Im Querformat sind die Achsen gegenüber dem Papier gedreht: die Korrektur
    ''' wird dafür in die gedrehten Koordinaten überführt.
    ''' </summary>
    Public Sub WriteCalibrationToMatrix(m As Matrix, landscape As Boolean)
      Using calibration = GetMatrix()
        If landscape Then
          ' T bildet Hochformat-Vektoren auf Querformat-Vektoren ab: (x, y) -> (y, -x)
          Using toLandscape = New Matrix(0, -1, 1, 0, 0, 0), toPortrait = New Matrix(0, -1, 1, 0, 0, 0)
            toPortrait.Invert()
            calibration.Multiply(toPortrait, MatrixOrder.Prepend)
            calibration.Multiply(toLandscape, MatrixOrder.Append)
          End Using
        End If
        m.Multiply(calibration, MatrixOrder.Prepend)
      End Using
    End Sub

    ''' <summary>
    ''' Werte außerhalb dieser Grenzen gelten als unplausibel (wie bei den Gerätekorrekturen).
    ''' </summary>
    Public ReadOnly Property HasRealisticValues As Boolean
      Get
        Return Elements.All(Function(v) Not Single.IsNaN(v) AndAlso Not Single.IsInfinity(v)) AndAlso
               Math.Abs(Elements(4)) < 7000 AndAlso Math.Abs(Elements(5)) < 7000 AndAlso
               Elements(0).IsBetween(0.05F, 10.0F) AndAlso Elements(3).IsBetween(0.05F, 10.0F) AndAlso
               Elements(1).IsBetween(-5.0F, 5.0F) AndAlso Elements(2).IsBetween(-5.0F, 5.0F)
      End Get
    End Property

    ''' <summary>
    ''' Nur umkehrbare Matrizen können als Transformation verwendet werden.
    ''' </summary>
    Public ReadOnly Property IsValidForTransformation As Boolean
      Get
        Return Math.Abs(Elements(0) * Elements(3) - Elements(1) * Elements(2)) > 0.000001F
      End Get
    End Property

    Public Shared Function LoadFromXml(source As AppWorkspace.SerXMLFileFormat) As CalibrationMatrix
      Dim elements = New Single() {
        source.GetSingle("M11"), source.GetSingle("M12"),
        source.GetSingle("M21"), source.GetSingle("M22"),
        source.GetSingle("DX"), source.GetSingle("DY")}
      Return New CalibrationMatrix(source.GetString("PrinterName"),
                                   source.GetString("PaperSourceName"),
                                   New USize(source.GetSize("PrinterPaperSize")),
                                   elements,
                                   source.GetBoolean("IsConfirmed"))
    End Function

    Public Sub WriteToXml(target As AppWorkspace.SerXMLFileFormat)
      target.SetString("PrinterName", PrinterName)
      target.SetString("PaperSourceName", PaperSourceName)
      target.SetSize("PrinterPaperSize", PrinterPaperSize)
      target.SetBoolean("IsConfirmed", IsConfirmed)
      target.SetSingle("M11", Elements(0))
      target.SetSingle("M12", Elements(1))
      target.SetSingle("M21", Elements(2))
      target.SetSingle("M22", Elements(3))
      target.SetSingle("DX", Elements(4))
      target.SetSingle("DY", Elements(5))
    End Sub

    Public Overrides Function ToString() As String
      Return $"Printer: {PrinterName}, PaperSource: {PaperSourceName}, PaperSize: {PrinterPaperSize}, Confirmed: {IsConfirmed}, Matrix: {String.Join("; ", Elements)}"
    End Function
  End Class
End Namespace
