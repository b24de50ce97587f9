' Supplies a license that needs no file. LoadLicense always gives the Freeware edition, and
' CreateLicense can build one for any edition. Apart from Edition and IsDemo, every property
' returns a fixed value: no key, owner, start or end date, and a single seat.
Namespace App.Core.Permission

Public Class Default_LicenseFile : Implements Licensefile

    Private ReadOnly _edition As Licensefile.Editionen
    Private ReadOnly _isDemo As Boolean = False

    Private Sub New(edition As Licensefile.Editionen)
        _edition = edition
        ' Freeware is the only edition that counts as non-demo, so CreateLicense with any other
        ' edition gives IsDemo True.
        _isDemo = (edition <> Licensefile.Editionen.Freeware)
    End Sub

    Public Shared Function LoadLicense() As Licensefile
        Return CreateLicense(Licensefile.Editionen.Freeware)
    End Function

    Public Shared Function CreateLicense(edition As Licensefile.Editionen)
        Return New Default_LicenseFile(edition)
    End Function

    ''' <summary>
    ''' Always True, because there is no file on disk to check.
    ''' </summary>
    Public Shared Function CanLoadLicense() As Boolean
        Return True
    End Function

    Public ReadOnly Property Comment As String Implements Licensefile.Comment
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property Edition As Licensefile.Editionen Implements Licensefile.Edition
      Get
        Return _edition
      End Get
    End Property

    Public ReadOnly Property EndDate As Date? Implements Licensefile.EndDate
      Get
        Return Nothing ' No endtime
      End Get
    End Property

    Public ReadOnly Property IsDemo As Boolean Implements Licensefile.IsDemo
      Get
        Return _isDemo
      End Get
    End Property

    Public ReadOnly Property Key As String Implements Licensefile.Key
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property LicenseCount As Integer Implements Licensefile.LicenseCount
      Get
        ' A single seat, unlike the -1 that the demo license returns.
        Return 1
      End Get
    End Property

    Public ReadOnly Property LicenseType As Licensefile.LicenseTypes Implements Licensefile.LicenseType
      Get
        Return Licensefile.LicenseTypes.Normal
      End Get
    End Property

    Public ReadOnly Property RegistriertFür As String Implements Licensefile.RegistriertFür
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property StartDate As Date? Implements Licensefile.StartDate
      Get
        Return Nothing
      End Get
    End Property
  End Class

End Namespace
