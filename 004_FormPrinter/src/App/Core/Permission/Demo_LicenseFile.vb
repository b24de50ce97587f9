' Reads a trial license from demo.xml in the application folder. The constructor loads the file,
' and the first time it writes today's date as StartDate and saves it. EndDate is that start plus
' DemoDays. Edition comes from the file's version attribute, and the license always reports IsDemo
' and the Limited type.
Imports System.IO
Imports System.Xml

Namespace App.Core.Permission

Public Class Demo_LicenseFile : Implements Licensefile
    Private Const DemoDays As Integer = 10
    Private FileData As XElement

    ''' <summary>
    ''' CanLoadLicense, the constructor and TryDeleteDemoLicense all use this path, so they all act
    ''' on the same file.
    ''' </summary>
    Private Shared ReadOnly FilePath As String = My.Application.Info.DirectoryPath & "\demo.xml"

    Public ReadOnly Property Comment As String Implements Licensefile.Comment
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property Edition As Licensefile.Editionen Implements Licensefile.Edition
      Get
        Return CInt(FileData.@version)
      End Get
    End Property

    Public ReadOnly Property EndDate As Date? Implements Licensefile.EndDate
      Get
        ' Ten days after the stored start, so a start on day D ends on day D+10. StartDate reads
        ' the file attribute again on each call.
        Return StartDate.Value.AddDays(DemoDays)
      End Get
    End Property

    Public ReadOnly Property IsDemo As Boolean Implements Licensefile.IsDemo
      Get
        Return True
      End Get
    End Property

    Public ReadOnly Property Key As String Implements Licensefile.Key
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property LicenseCount As Integer Implements Licensefile.LicenseCount
      Get
        Return -1
      End Get
    End Property

    Public ReadOnly Property LicenseType As Licensefile.LicenseTypes Implements Licensefile.LicenseType
      Get
        Return Licensefile.LicenseTypes.Limited
      End Get
    End Property

    Public ReadOnly Property RegistriertFür As String Implements Licensefile.RegistriertFür
      Get
        Return "" ' Wird nicht verwendet
      End Get
    End Property

    Public ReadOnly Property StartDate As Date? Implements Licensefile.StartDate
      Get
        ' Parsed with the current culture, as the constructor writes it with Date.ToString(), so
        ' reading and writing agree as long as the culture is unchanged.
        Dim dStartDate As Date = Date.Parse(FileData.@StartDate)
        Return dStartDate
      End Get
    End Property

    Private Sub New()
      FileData = XElement.Load(FilePath)

      ' An existing StartDate that is not later than today is kept, so reloading does not restart
      ' the trial.
      If FileData.Attributes("StartDate").Count <> 0 AndAlso Not StartDate > Date.Today Then
        Exit Sub
      End If

      FileData.Add(New XAttribute("StartDate", Date.Today.Date.ToString()))
      FileData.Save(FilePath)
    End Sub

    Public Shared Function LoadLicense() As Licensefile
      ' Check CanLoadLicense first, because a missing file makes XElement.Load throw.
      Return New Demo_LicenseFile()
    End Function

    Public Shared Function CanLoadLicense() As Boolean
      Return (File.Exists(FilePath))
    End Function

    Public Shared Sub TryDeleteDemoLicense()
      Try
        ' Any failure while deleting is ignored and the file stays in place.
        If CanLoadLicense() Then File.Delete(FilePath)
      Catch ex As Exception

      End Try
    End Sub
End Class


End Namespace
