Imports System.IO
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Common.Utils
Imports AppWorkspace.AppWorkspace

Namespace App.Common.Utils

    ''' <summary>
    ''' The caller owns every image and bitmap returned here and must dispose it.
    ''' </summary>
    Public Class ImageUtils

        ''' <summary>
        ''' Lässt das Bild <paramref name="path" /> von der Platte laden und gibt es zurück
        ''' </summary>
        Public Shared Function LoadImage(ByVal path As String) As Image
            Dim img As Image = Nothing
            ' Image.FromFile keeps the file locked until the image is disposed.
            Try
                '|-> Bild laden
                img = Image.FromFile(path)
                '|-> Prüfen, ob Bildgrößen gültig sind
                If img.Width < 1 OrElse img.Height < 1 Then
                    'Laden abbrechen und Ausnahme auslösen
                    img.Dispose()
                    img = Nothing
                    ' The image is released before throwing so that the file lock is dropped.
                    Throw New InvalidOperationException("Das Bild hat keine gültigen Abmessungen (mindestens eine Abmessung ist 0)")
                Else
                    '|->Bildgrößen gültig
                    'Bild zurückgeben
                    Return img
                End If

            Catch ex As ArgumentException
                ' An exception thrown inside a Catch is not handled by the sibling Catch clauses
                ' below, so this one is never reported.
                Throw New FileNotFoundException(String.Format("Path ""{0}"" ungültig", path), ex)

            Catch ex As OutOfMemoryException
                '|-> Refelektion: Farbtiefe wird von UserControlInstance anhand Aufzählung gewählt
                Throw

            Catch ex As SystemException
                '|-> Hier werden alle recht selten auftretende Ausnahmen aufgefangen
                '|-> Fehlerbericht erstellen
                ErrorReport.ReportError(ErrorReport.ErrorIDs.ImageManipulationError, _
                                        ex, Environment.StackTrace, _
                                        If(img Is Nothing, Nothing, String.Format("Bildgröße: {0}, {1}", img.Width, img.Height)))
                ' Throw without an argument keeps the original stack trace. The
                ' OutOfMemoryException clause must stay above this one: GDI+ raises it for
                ' unreadable image data, and as a SystemException it would otherwise be reported
                ' here.
                Throw

            End Try

        End Function

        Public Shared Function CreateBitmap(ByVal format As USizeF, ByVal res As Resolution) As Bitmap
            '|-> Pixelgröße berechnen
            Dim bounds As Size = Size.Round(format.AsPixelSize(res))

            '|-> Bitmap erzeugen und auflösung ändern
            Dim bmp As Bitmap = CreateBitmap(bounds.Width, bounds.Height)
            ' Only sets the DPI metadata; the pixel size was already derived from res and rounded
            ' to the nearest whole pixel.
            bmp.SetResolution(res.DpiX, res.DpiY)

            '|-> Bitmap zurückgeben
            Return bmp
        End Function

        ''' <summary>
        ''' Erstellt eine Bitmap mit der größe <paramref name="width" /> und <paramref name="height" />
        ''' </summary>
        ''' <param name="width"></param>
        ''' <param name="height"></param>
        ''' <returns>Bitmap</returns>
        ''' <remarks></remarks>
        Public Shared Function CreateBitmap(ByVal width As Integer, ByVal height As Integer) As Bitmap
            '|-> Bitmap erzeugen
            Try
                '|-> DoubleBuffer erzeugen
                Return New Bitmap(width, height)
            Catch ex As Exception
                ' Every constructor failure becomes OutOfMemoryException, including the
                ' ArgumentException GDI+ raises for sizes that are too large or not positive.
                Throw New OutOfMemoryException("Nicht genügend verfügbarer Arbeitsspeicher", ex)
            End Try
        End Function

        Public Shared Function AsTurboImageRenderer(ByVal img As Image) As TurboImageRenderer
            Return New TurboImageRenderer(img)
        End Function

    End Class
End Namespace
