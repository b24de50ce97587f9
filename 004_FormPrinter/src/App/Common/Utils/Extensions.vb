Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Common.ExceptionHandling

Namespace App.Common.Utils
    Public Module Extensions

#Region "Image - Extensions"

        <Extension()>
        Function Resolution(ByVal img As Image) As Resolution
            '|-> Resolution erzeugen und zurückgeben
            Return New Resolution(img.HorizontalResolution, img.VerticalResolution)
        End Function

        <Extension()>
        Function USize(ByVal img As Image) As USizeF
            '|-> Abmessungen
            Return New USizeF(img.Size, Resolution(img))
        End Function

        <Extension()>
        Function IsHorizontal(ByVal img As Image) As Boolean
            ' A square image is neither horizontal nor vertical.
            Return IsHorizontal(img.Size)
        End Function

        <Extension()>
        Function IsHorizontal(ByVal size As Size) As Boolean
            Return size.Width > size.Height
        End Function

        <Extension()>
        Function IsVertical(ByVal img As Image) As Boolean
            Return IsVertical(img.Size)
        End Function

        <Extension()>
        Function IsVertical(ByVal size As Size) As Boolean
            Return size.Width < size.Height
        End Function

        <Extension()>
        Function CreateUGraphics(ByVal img As Image) As Graphics
            '|-> Zeichenfläche in Inch mit 0.01-Skalierung erzeugen
            Dim g As Graphics = Graphics.FromImage(img)
            ' Page unit of one hundredth of an inch: 850 means 8.5 inches. The caller owns and
            ' disposes the returned Graphics.
            If Type.GetType("Mono.Runtime") Is Nothing Then
                g.PageUnit = GraphicsUnit.Inch
                g.PageScale = 0.01F
            Else
                ' libgdiplus ignores PageScale and places text in pixels whatever the page unit:
                ' there the hundredths of an inch are a world scale on pixels.
                g.PageUnit = GraphicsUnit.Pixel
                g.ScaleTransform(img.HorizontalResolution / 100.0F, img.VerticalResolution / 100.0F)
            End If
            Return g
        End Function

        ''' <summary>
        ''' Skaliert das Bild auf die maximal mögliche Größe, die in <paramref name="MaxSize" /> liegt
        ''' </summary>
        ''' <param name="RefImage"></param>
        ''' <param name="MaxSize"></param>
        ''' <remarks></remarks>
        <Extension()>
        Function Zoom(ByVal RefImage As Image, ByVal MaxSize As Size) As Image
            ' Takes the smaller factor so both sides fit and the aspect ratio is kept. 400x200
            ' into 100x100 gives ratio 0.25 and 100x50. A ratio above 1 enlarges the image.
            Dim ratio As Single = Math.Min(MaxSize.Width / RefImage.Width, MaxSize.Height / RefImage.Height)
            ' Nothing for the enum is 0, i.e. PixelFormat.Undefined, so the source pixel format is
            ' kept unless it is indexed. If the size already matches, the same instance is returned.
            Return RefImage.Scale(New Size(RefImage.Width * ratio, RefImage.Height * ratio), Nothing)
        End Function

        ''' <summary>
        ''' Erstellt eine neue Bitmap auf die das Bild <paramref name="RefImage" /> in der
        ''' Größe <paramref name="Size" /> gezeichnet wird
        ''' </summary>
        ''' <param name="RefImage">Das zu skalierende Bild</param>
        ''' <param name="Size">Die neue Größe</param>
        ''' <param name="format">Bitmap.PixelFormat des Bildes</param>
        ''' <returns>Bitmap mit dem gescalten Bild</returns>
        ''' <remarks>
        ''' </remarks>
        <Extension()>
        Function Scale(ByVal RefImage As Image, ByVal Size As Size, Optional ByVal format As PixelFormat = PixelFormat.Undefined) As Image
            '|-> Null Check
            If RefImage Is Nothing Then Return Nothing

            '|-> Bild bereits in korrekter Dimension?
            If RefImage.Size = Size Then Return RefImage

            '|-> Neue Bitmap erstellen
            ' Graphics.FromImage throws for indexed pixel formats, so an indexed source that keeps
            ' its format (e.g. a GIF) is drawn onto a 32 bpp ARGB bitmap.
            If format = PixelFormat.Undefined Then format = If((RefImage.PixelFormat And PixelFormat.Indexed) = PixelFormat.Indexed, PixelFormat.Format32bppArgb, RefImage.PixelFormat)
            Dim bmp As Bitmap = New Bitmap(Size.Width, Size.Height, format)

            '|-> Zeichnen
            Using g As Graphics = Graphics.FromImage(bmp)
                ' Only reached when the size differs, otherwise the caller gets RefImage itself
                ' back.
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                ' The source rectangle is in pixels, so the whole image is stretched onto the
                ' bitmap regardless of its DPI.
                g.DrawImage(RefImage, New Rectangle(0, 0, bmp.Width, bmp.Height), New Rectangle(0, 0, RefImage.Width, RefImage.Height), GraphicsUnit.Pixel)
            End Using

            '|-> Rückgabe
            Return bmp
        End Function

        ''' <summary>
        ''' Erweiterungsmethode um ein Ausschnitt von dem Rechteck <paramref name="srcRect" /> eines Bildes
        ''' in das Rechteck <paramref name="targetRect" /> zu zeichnen
        ''' </summary>
        ''' <param name="g">Graphicsobjekt, indem gezeichnet werden soll</param>
        ''' <param name="targetRect"> Zielrechteck </param>
        ''' <param name="srcRect">Teil des Bildes, der gezeichnet werden soll</param>
        ''' <remarks></remarks>
        <Extension>
        Public Sub DrawUImage(ByVal g As Graphics, ByVal img As Image, ByVal targetRect As URectangleF, ByVal srcRect As URectangleF)
            'Der Src-Ausschnitt wird für DrawImage in Prozent benötigt
            Dim relativeSrcRect As URectangleF = srcRect / 100
            ' The divided source rectangle is read in inches, while the target rectangle is in g's
            ' own page units, e.g. hundredths of an inch from CreateUGraphics.
            g.DrawImage(img, targetRect, relativeSrcRect, GraphicsUnit.Inch)
        End Sub

        <Extension>
        Function GetImageDecoder(ByVal format As Drawing.Imaging.ImageFormat) As Drawing.Imaging.ImageCodecInfo
            'Rückgabe des Decoders mit gleicher Guid wie <paramref name="format"/>
            Return Imaging.ImageCodecInfo.GetImageDecoders.ToList.Find(Function(codec) codec.FormatID = format.Guid)
        End Function

        <Extension>
        Public Function TransformPoint(ByVal m As Matrix, ByVal pt As PointF) As PointF
            '|-> TransformPoint-Methode wendet nur auf ein Array an, also muss up in ein Array, umgewandelt werden
            Dim pointArray() As Drawing.PointF = {pt}

            '|-> Die Transformation auf das Array anwenden
            m.TransformPoints(pointArray)

            '|-> Tranformierten Punkt zurückgeben
            Return pointArray(0)
        End Function

        ''' <summary>
        ''' Macht aus dem übergebenen <see cref="Imaging.BitmapData"/>-Objekt Byte-Array
        ''' </summary>
        ''' <param name="bmpData">Daten</param>
        ''' <returns>Bytearray</returns>
        ''' <remarks></remarks>
        <Extension>
        Function CopyToArray(ByVal bmpData As Imaging.BitmapData) As Byte()
            'Byte-Array vorbereiten
            Dim data As Byte() = New Byte(bmpData.Stride * bmpData.Height - 1) {}

            'Bytes kopieren
            Runtime.InteropServices.Marshal.Copy(bmpData.Scan0, data, 0, data.Length)

            ' The array holds Stride*Height bytes, so each row includes its padding. A 3-pixel row
            ' at 24 bpp is 9 bytes padded to a stride of 12.
            Return data
        End Function

#End Region

#Region "Point und Size - Extension"

#Region "Arithmetics"

        <Extension()> _
        Function Add(ByVal p1 As Point, ByVal p2 As Point) As Point
            Return New Point(p1.X + p2.X, p1.Y + p2.Y)
        End Function
        <Extension()> _
        Function Add(ByVal p1 As PointF, ByVal p2 As PointF) As PointF
            Return New PointF(p1.X + p2.X, p1.Y + p2.Y)
        End Function

        <Extension()> _
        Function Subtract(ByVal p1 As Point, ByVal p2 As Point) As Point
            Return New Point(p1.X - p2.X, p1.Y - p2.Y)
        End Function
        <Extension()> _
        Function Subtract(ByVal p1 As PointF, ByVal p2 As PointF) As PointF
            Return New PointF(p1.X - p2.X, p1.Y - p2.Y)
        End Function

        ''' <summary>
        ''' The Single products are converted back to Integer with banker's rounding: (3,5)*0.5
        ''' gives (2,2).
        ''' </summary>
        <Extension()> _
        Function Multiply(ByVal p As Point, ByVal factor As Single) As Point
            Return New Point(p.X * factor, p.Y * factor)
        End Function
        <Extension()> _
        Function Multiply(ByVal p As PointF, ByVal factor As Single) As PointF
            Return New PointF(p.X * factor, p.Y * factor)
        End Function

        <Extension()> _
        Function Multiply(ByVal p1 As Point, ByVal p2 As Point) As Point
            Return New Point(p1.X * p2.X, p1.Y * p2.Y)
        End Function
        <Extension()> _
        Function Multiply(ByVal p1 As PointF, ByVal p2 As PointF) As PointF
            Return New PointF(p1.X * p2.X, p1.Y * p2.Y)
        End Function

        ''' <summary>
        ''' / yields Double and is rounded the same way: (7,5)/(2,2) gives (4,2). A zero component
        ''' gives Infinity or NaN, and converting that to Integer throws OverflowException.
        ''' </summary>
        <Extension()> _
        Function Divide(ByVal p1 As Point, ByVal p2 As Point) As Point
            Return New Point(p1.X / p2.X, p1.Y / p2.Y)
        End Function
        <Extension()> _
        Function Divide(ByVal p1 As PointF, ByVal p2 As PointF) As PointF
            ' Single division does not throw; a zero component yields Infinity or NaN.
            Return New PointF(p1.X / p2.X, p1.Y / p2.Y)
        End Function

#End Region

#End Region

#Region "Font - Extensions"

        ''' <summary>
        ''' Gibt einne neue Instanz einer Point-Unit-Schriftart zurück, welche den gleichen
        ''' Namen, Stil und Größe wie die Param.-Schriftart <paramref name="source" /> hat
        ''' </summary>
        ''' <param name="source">Ausgangsschriftart (muss Point-unit sein)</param>
        ''' <returns>Font in World-Unit</returns>
        ''' <remarks></remarks>
        <Extension()>
        Function AsWorldUnit(ByVal source As Drawing.Font) As Drawing.Font
            '|-> 1pt = (1/72)"
            '|-> 1"  = 96px

            If source.Unit = GraphicsUnit.Point Then
                ' One point is taken as 96/72 world units: 12pt becomes 16.
                Return New Drawing.Font(source.FontFamily, source.Size * (96 / 72), source.Style, GraphicsUnit.World)
            ElseIf source.Unit = GraphicsUnit.World Then
                ' Still returns a new Font that the caller must dispose.
                Return New Drawing.Font(source.FontFamily, source.Size, source.Style, source.Unit)
            Else
                ' Any other unit, e.g. Pixel or Millimeter, is rejected rather than converted.
                Throw New ArgumentException("Die übergebene FontUnit kann nicht korrekt konvertiert werden")
            End If
        End Function

        ''' <summary>
        ''' Gibt einne neue Instanz einer World-Unit-Schriftart zurück, welche den gleichen
        ''' Namen, Stil und Größe wie die Param.-Schriftart <paramref name="source" /> hat
        ''' </summary>
        ''' <param name="source">Ausgangsschriftart (muss World-unit sein)</param>
        ''' <returns>Font in Point-Unit</returns>
        ''' <remarks></remarks>
        <Extension()>
        Function AsPointUnit(ByVal source As Drawing.Font) As Drawing.Font
            '|-> 1px = (1/96)"
            '|-> 1"  = 72pt 

            If source.Unit = GraphicsUnit.World Then
                ' Inverse of AsWorldUnit: 16 world units become 12pt.
                Return New Drawing.Font(source.FontFamily, source.Size / (96 / 72), source.Style, GraphicsUnit.Point)
            ElseIf source.Unit = GraphicsUnit.Point Then
                Return New Drawing.Font(source.FontFamily, source.Size, source.Style, source.Unit)
            Else
                Throw New ArgumentException("Die übergebene FontUnit kann nicht korrekt konvertiert werden")
            End If
        End Function

#End Region

#Region "IEnumerable(Of T) - Extensions"

        ''' <summary>
        ''' Überprüft, ob eine Aufzählung genau einen Wert enthält.
        ''' </summary>
        ''' <param name="source">Die zu überprüfende Aufzählung.</param>
        ''' <typeparam name="TSource">
        '''   Type des Inhalts der Aufzählung.
        ''' </typeparam>
        ''' <returns>Wahrheitswert, ob die Aufzählung genau einen Inhalt hat.</returns>
        ''' <remarks>
        '''   Ein StackOverflow-Artikel, <a href="http://goo.gl/fjAkI">My&nbsp;LINQ&nbsp;to&nbsp;Objects&nbsp;Extension&nbsp;Methods - Single()</a>, diente als Grundlage.
        ''' </remarks>
        <Extension()>
        Public Function Once(Of TSource)(ByVal source As IEnumerable(Of TSource)) As Boolean
            ' Empty gives False. The source is enumerated twice, once by Any and once by
            ' MoreThanOne.
            Return source.Any() AndAlso Not source.MoreThanOne()
        End Function

        ''' <summary>Überprüft, ob eine Aufzählung mindestens zwei Werte enthält.</summary>
        ''' <param name="source">Die zu überprüfende Aufzählung.</param>
        ''' <typeparam name="TSource">
        '''   Type des Inhalts der Aufzählung.
        ''' </typeparam>
        ''' <returns>
        '''   Wahrheitswert, ob die Aufzählung mindestens zwei Inhalte hat.
        ''' </returns>
        ''' <remarks>
        '''   Ein StackOverflow-Artikel, <a href="http://goo.gl/fjAkI">My&nbsp;LINQ&nbsp;to&nbsp;Objects&nbsp;Extension&nbsp;Methods - Single()</a>,
        '''   diente als Grundlage.
        ''' </remarks>
        <Extension()>
        Public Function MoreThanOne(Of TSource)(ByVal source As IEnumerable(Of TSource)) As Boolean
            ' Stops after the second element instead of counting the whole sequence.
            Return source.Skip(1).Any()
        End Function

        ''' <summary>
        ''' Combines the elements of two sequences pairwise using the given function,
        ''' until one of the sequences ends.
        ''' </summary>
        <DebuggerStepThrough()>
        <Extension()>
        Public Iterator Function Zip(Of TFirst, TSecond, TResult)(ByVal first As IEnumerable(Of TFirst), _
                                                            ByVal second As IEnumerable(Of TSecond), _
                                                            ByVal func As Func(Of TFirst, TSecond, TResult)) _
                                                            As IEnumerable(Of TResult)
            ' As an iterator, these checks run at the first MoveNext, not when Zip is called.
            If first Is Nothing Then Throw New ArgumentNullException("first")
            If second Is Nothing Then Throw New ArgumentNullException("second")
            If func Is Nothing Then Throw New ArgumentNullException("func")
            Using firstEnumerator = first.GetEnumerator()
                Using secondEnumerator = second.GetEnumerator()
                    ' With AndAlso, second is not advanced once first ends; an empty side yields
                    ' nothing.
                    While firstEnumerator.MoveNext() AndAlso secondEnumerator.MoveNext()
                        Yield func(firstEnumerator.Current, secondEnumerator.Current)
                    End While
                End Using
            End Using
        End Function

        <Extension()>
        Public Function Zip(Of T, R)(ByVal first As IEnumerable(Of T), _
                                                ByVal second As IEnumerable(Of R)) As IEnumerable(Of Tuple(Of T, R))
            Return Zip(first, second, Function(f, s) New Tuple(Of T, R)(f, s))
        End Function

        <Extension()>
        Public Sub AddOrUpdate(Of TKey, TValue)(ByVal dict As IDictionary(Of TKey, TValue), _
                                                ByVal key As TKey, ByVal value As TValue)
            'Ersetzt den bereits in <paramref name="dict" /> eingetragenen Schlüssel
            'durch <paramref name="value"/> oder hängt ihn an die Daten an
            If dict.ContainsKey(key) Then
                ' An existing key is overwritten and a missing one added. A Nothing key throws, as
                ' in Dictionary.
                dict.Item(key) = value
            Else
                dict.Add(key, value)
            End If
        End Sub

        <Extension()>
        Public Function CastPossibleValues(Of TSource, TResult)(ByVal source As IEnumerable(Of TSource)) As IEnumerable(Of TResult)
            'Konvertiert <paramref name="source"/> nach <typeparamref name="TResult" />
            'aber wirft keine Ausnahme, wenn das casten fehl schägt.
            'Abweichende Werte werden ignoriert (genau für eine Schleife mit Cast und Try-Catch)
            Return source.Where(Function(v) TypeOf v Is TResult).Cast(Of TResult)
        End Function

        <Extension()>
        Public Function Flatten(Of TSource)(ByVal source As Collections.Generic.IEnumerable(Of Collections.Generic.IEnumerable(Of TSource))) As Collections.Generic.IEnumerable(Of TSource)
            Return source.SelectMany(Function(v) v)
        End Function

#End Region

#Region "Value-Comparsion"

        <Extension()>
        Function CorrectIfNotBetween(Of T As IComparable)(ByVal valueToCheck As T, ByVal lowerBound As T, ByVal upperBound As T) As T
            ' Unlike Range, the bounds are not checked for order and the lower bound is tested
            ' first: with bounds 5 and 1, the value 3 returns 5.
            If valueToCheck.CompareTo(lowerBound) < 0 Then
                Return lowerBound
            ElseIf valueToCheck.CompareTo(upperBound) > 0 Then
                Return upperBound
            Else
                Return valueToCheck
            End If
        End Function

        <Extension()>
        Function IsBetween(Of T As IComparable(Of T))(ByVal valueToCheck As T, ByVal lowerBound As T, ByVal upperBound As T) As Boolean
            ' Goes through the Range constructor, so reversed bounds throw ArgumentException here.
            Return valueToCheck.IsInRange(New Range(Of T)(lowerBound, upperBound))
        End Function

        <Extension()>
        Function IsInRange(Of T As IComparable(Of T))(ByVal valueToCheck As T, ByVal range As Range(Of T)) As Boolean
            Return range.Contains(valueToCheck)
        End Function

#End Region

#Region "ExceptionHandling<ExceptionType>"

        <Extension()>
        Public Sub NotifyUserIfNotAborted(ByVal notifyHandler As NotifyUserExceptionHandler, ByVal notificationString As Func(Of Exception, String))
            ' The predicate excludes AbortException and every type derived from it.
            notifyHandler.NotifyUserWhenTrue(Of Exception)(Function(ex) TypeOf ex IsNot AbortException, _
                                                notificationString)
        End Sub

        <Extension()>
        Public Sub ReportErrorIfNotAbortet(ByVal reportHandler As ReportErrorExceptionHandler, Optional ByVal exceptionWrapper As Func(Of Exception, Exception) = Nothing)
            reportHandler.ReportErrorForExceptionExcept(Of Exception)({GetType(AbortException)}, _
                                                                        exceptionWrapper)
        End Sub

#End Region

#Region "Drawing2D-Extensions"

        <Extension()>
        Public Function USize(ByVal p As System.Drawing.Printing.PaperSize) As USize
            ' PaperSize.Width and Height are in hundredths of an inch, e.g. Letter is 850 x 1100.
            Return New USize(p.Width, p.Height)
        End Function

        <Extension()>
        Public Function NearlyEqual(ByVal a As System.Drawing.Printing.PaperSize, ByVal b As System.Drawing.Printing.PaperSize) As Boolean
            ' The same reference, including both Nothing, counts as equal.
            If a Is b Then Return True
            If a Is Nothing Or b Is Nothing Then Return False
            ' Only the dimensions are compared; name and kind are ignored.
            Return a.Width = b.Width And a.Height = b.Height
        End Function

        ''' <summary>
        ''' Überprüft die <paramref name="e"/>-Daten einen möglichen Shortcut repräsentieren
        ''' </summary>
        ''' <param name="e"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function IsPossibleShortcutCombination(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
            'Bei automatischen Ausklammern der Regions wird ein falscher tastendruck registiert, weil Alt irgendwie automatisch dazu gedrückt wird
            'Wird an dieser Stelle herausgefiltert
            Const EmptyKeyValue As Integer = Not (3 << 16)
            ' The mask clears the Shift (&H10000) and Control (&H20000) bits but keeps Alt and the
            ' key code, so a stays True for any real key.
            Dim a As Boolean = (e.KeyData And EmptyKeyValue) <> 0
            Return e.Control And Not e.Alt And a
        End Function
#End Region

    End Module
End Namespace
