' Holds one device's calibration correction (offset, per-axis scale factor and shear) and converts
' it to and from a GDI+ Matrix and XML attributes. LoadFromXml reads the Version attribute and
' sets two legacy flags. WriteToMatrix uses the landscape flag to choose its formula.
' ConvertLegacyStructureScannerRightToCurrent folds the old ScannerRight layout into Offset.Y and
' clears its flag. WriteToXml derives the saved Version from whichever flags remain, so a
' converted object is written back as a newer version.
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  <Serializable()>
  Public Class LegacyCalibrationCorrection

    ''' <summary>
    ''' Set only by LoadFromXml, for ScannerRight entries whose Version is missing or below 2, and
    ''' cleared only by ConvertLegacyStructureScannerRightToCurrent.
    ''' </summary>
    Protected _IsLegacyStructureScannerRight As Boolean = False

    ''' <summary>
    ''' Angabe des Gerätes typs</summary>
    Public Property DeviceTyp As CalibrationDevice
    Public DiffSizeFaktor As New PointF(1, 1)
    Public Offset As UPointF
    Public Property DeviceName As String
    Public ShearFactor As PointF
    Public Property IsDummy As Boolean = False
    Public ReadOnly Property IsLegacyStructureScannerRight As Boolean
      Get
        Return Me._IsLegacyStructureScannerRight
      End Get
    End Property

    Public Property IsLegacyStructureLandscape As Boolean


    Public Sub ConvertLegacyStructureScannerRightToCurrent(scanbedSize As USizeF)

      'Da bei dem scannerRight eine Punktspiegelung des Achsenkreuzes stattfinden muss für eine korrekte Drehung nehmen wir bei Version 2 weniger den StartPunkt als Referenz sondern den EndPunkt
      If Me.IsLegacyStructureScannerRight Then
        ' Example: a scan bed width of 210 and ShearFactor.Y of 0.01 lower Offset.Y by 2.1.
        ' Clearing the flag afterwards stops a second call from subtracting again.
        Me.Offset.Y -= scanbedSize.Width * ShearFactor.Y 'siehe auch Kommentare im Kalibrieren.CalcShear

        Me._IsLegacyStructureScannerRight = False
      End If

    End Sub

    Public ReadOnly Property HasRealisticValues As Boolean
      Get

        ' Every one of the six range checks must pass. The offset limit is strict, so a magnitude
        ' of exactly 7000 fails.
        Return Math.Abs(Offset.X) < 7000 And
               Math.Abs(Offset.Y) < 7000 And
               DiffSizeFaktor.X.IsBetween(0.05F, 10.0F) And
               DiffSizeFaktor.Y.IsBetween(0.05F, 10.0F) And
               ShearFactor.X.IsBetween(-5.0F, 5.0F) And
               ShearFactor.Y.IsBetween(-5.0F, 5.0F)

      End Get
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal name As String, ByVal deviceType As CalibrationDevice)
      Me.DeviceName = name
      Me.DeviceTyp = deviceType
    End Sub

    Public Sub New(ByVal name As String, ByVal deviceType As CalibrationDevice, ByVal matrix As Drawing2D.Matrix)
      Me.DeviceName = name
      Me.DeviceTyp = deviceType
      Me.UpdateByMatrix(matrix)
    End Sub

    Public Sub New(ByVal name As String, ByVal deviceType As CalibrationDevice, ByVal diffStartPunkt As UPointF, ByVal diffSizeFaktor As PointF, ByVal shearFactor As PointF, Optional ByVal isDefault As Boolean = False)
      Me.DeviceName = name
      Me.DeviceTyp = deviceType
      Me.Offset = diffStartPunkt
      Me.DiffSizeFaktor = diffSizeFaktor
      Me.ShearFactor = shearFactor
      Me.IsDummy = isDefault
    End Sub

    ''' <summary>
    ''' The empty name and default constructor values are used as they are, so the scale keeps its
    ''' initial (1, 1).
    ''' </summary>
    Public Shared Function IdentityDummy(deviceType As CalibrationDevice) As LegacyCalibrationCorrection
      Return New LegacyCalibrationCorrection("", deviceType) With {
        .IsDummy = True
      }
    End Function

    Public Overridable Function GetMatrix(landscape As Boolean, verticalPaperSize As USizeF) As Drawing2D.Matrix
      ' Passing Nothing makes WriteToMatrix start from a new identity matrix.
      Return Me.WriteToMatrix(Nothing, landscape, verticalPaperSize)
    End Function

    ''' <summary>
    ''' Translate, Scale and Shear prepend by default, so a point is sheared first, then scaled,
    ''' then offset. In landscape the X and Y parts are swapped, and the X offset and both shears
    ''' are negated. A matrix passed in keeps its own transform, which is then applied after these
    ''' steps.
    ''' </summary>
    Public Overridable Function WriteToMatrix(ByVal m As System.Drawing.Drawing2D.Matrix, landscape As Boolean, verticalPaperSize As USizeF) As System.Drawing.Drawing2D.Matrix
      If m Is Nothing Then m = New System.Drawing.Drawing2D.Matrix()
      If landscape = False Then
        m.Translate(Me.Offset.X, Me.Offset.Y)
        m.Scale(Me.DiffSizeFaktor.X, Me.DiffSizeFaktor.Y)
        m.Shear(ShearFactor.X, ShearFactor.Y)
      Else
        If IsLegacyStructureLandscape Then
          m.Translate(Me.Offset.Y, -Me.Offset.X)
          m.Scale(Me.DiffSizeFaktor.Y, Me.DiffSizeFaktor.X)
          m.Shear(-ShearFactor.Y, -ShearFactor.X)
        Else
          m.Translate(Me.Offset.Y, -Me.Offset.X)

          m.Scale(Me.DiffSizeFaktor.Y, Me.DiffSizeFaktor.X)

          ' Version 3 landscape only: for example, ShearFactor.Y 0.01 and paper width 210 add a
          ' shift of 2.1. Because it sits between the scale and shear calls, it is applied after
          ' the shear and is then multiplied by DiffSizeFaktor.Y.
          m.Translate(ShearFactor.Y * verticalPaperSize.Width, 0)
          m.Shear(-ShearFactor.Y, -ShearFactor.X)
        End If

      End If
      Return m
    End Function

    Public Sub UpdateByMatrix(ByVal m As System.Drawing.Drawing2D.Matrix)
      ' Both scale elements are used as divisors below.
      If m.Elements(0) = 0 Or m.Elements(3) = 0 Then Throw New ArgumentException("Ungültige Matrix. ScaleX oder ScaleY ist 0")

      Me.Offset = New UPointF(m.OffsetX, m.OffsetY)
      Me.DiffSizeFaktor = New UPointF(m.Elements(0), m.Elements(3))
      ' Shear followed by Scale on an identity matrix gives m21 = shearX*scaleX and m12 =
      ' shearY*scaleY. Dividing recovers the shears; for example, m21 0.2 with scaleX 2 gives 0.1.
      ' The result only reverses the portrait form of WriteToMatrix.
      Me.ShearFactor = New UPointF(m.Elements(2) / m.Elements(0), m.Elements(1) / m.Elements(3))
      Me.IsDummy = False
    End Sub

    ''' <summary>
    ''' If ShearAngleX is missing, the X shear becomes 0. If IsDefault is missing, IsDummy is False.
    ''' </summary>
    Public Shared Function LoadFromXml(ByVal source As XElement) As LegacyCalibrationCorrection
      Dim CalibrationCorrection As New LegacyCalibrationCorrection With {
        .DeviceName = source.@Name,
        .DeviceTyp = CType(CInt(source.@DeviceTyp), CalibrationDevice),
        .Offset = New UPointF(Configuration.Settings.LoadSingle(source.@DiffStartPunkt_X),
                              LoadSingle(source.@DiffStartPunkt_Y)),
        .DiffSizeFaktor = New System.Drawing.PointF(LoadSingle(source.@DiffSizeFaktor_X),
                                                    LoadSingle(source.@DiffSizeFaktor_Y)),
        .ShearFactor = New System.Drawing.PointF(If(source.Attributes("ShearAngleX").Any, LoadSingle(source.@ShearAngleX), Nothing),
                                                 LoadSingle(source.@ShearAngleY)),
        .IsDummy = If(source.Attributes("IsDefault").Any, CBool(source.@IsDefault), False)
      }

      If CalibrationCorrection.DeviceTyp = CalibrationDevice.ScannerRight Then
        ' A missing Version attribute counts as version 1.
        If (Not source.Attributes("Version").Any) OrElse CInt(source.@Version) < 2 Then
          CalibrationCorrection._IsLegacyStructureScannerRight = True
        End If
      End If
      ' Files below version 3 use the landscape formula without the extra shear shift.
      If (Not source.Attributes("Version").Any) OrElse CInt(source.@Version) < 3 Then
        CalibrationCorrection._IsLegacyStructureLandscape = True
      End If

      Return CalibrationCorrection
    End Function

    Public Sub WriteToXml(ByVal target As XElement)
      With target
        .Add(New XAttribute("Name", Me.DeviceName))
        .Add(New XAttribute("DeviceTyp", CInt(Me.DeviceTyp)))

        .Add(New XAttribute("DiffStartPunkt_X", SaveSingle(Offset.X)))
        .Add(New XAttribute("DiffStartPunkt_Y", SaveSingle(Offset.Y)))
        .Add(New XAttribute("DiffSizeFaktor_X", SaveSingle(Me.DiffSizeFaktor.X)))
        .Add(New XAttribute("DiffSizeFaktor_Y", SaveSingle(Me.DiffSizeFaktor.Y)))
        .Add(New XAttribute("ShearAngleX", SaveSingle(Me.ShearFactor.X)))
        .Add(New XAttribute("ShearAngleY", SaveSingle(Me.ShearFactor.Y)))

        .Add(New XAttribute("IsDefault", Me.IsDummy.ToString))
        ' A ScannerRight entry loaded from version 1 and then converted is saved as 2, because its
        ' landscape flag is still set.
        .Add(New XAttribute("Version", Me.GetCalibrationCorrectionVersion))
      End With
    End Sub

    Private Function GetCalibrationCorrectionVersion() As Object
      If IsLegacyStructureScannerRight Then Return 1
      If IsLegacyStructureLandscape Then Return 2
      Return 3
    End Function

    ''' <summary>
    ''' Both helpers pass the value to Configuration.Settings, so reading and writing go through the
    ''' same pair of conversions.
    ''' </summary>
    Private Shared Function LoadSingle(ByVal str As String) As Single
      Return Configuration.Settings.LoadSingle(str)
    End Function

    Private Shared Function SaveSingle(ByVal value As Single) As String
      Return Configuration.Settings.SaveSingle(value)
    End Function


    Public Overrides Function ToString() As String
      Return "DiffStartPunkt: " & Me.Offset.ToString & " DiffSizeFaktor: " & Me.DiffSizeFaktor.ToString & "ShearAngle: " & ShearFactor.ToString
    End Function
  End Class
End Namespace
