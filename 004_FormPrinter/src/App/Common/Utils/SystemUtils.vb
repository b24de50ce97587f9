Imports Microsoft.Win32

Namespace App.Common.Utils
Public Class SystemUtils

#Region "System Environment"

	''' <summary>
	''' Gibt die Auflösung des Bildschirms zurück (DPI).
	''' </summary>
	Public Shared ReadOnly Property SystemDPI As Resolution
		Get
			' Graphics for the whole screen. Using disposes it even though the value is returned
			' from inside the block.
			Using grfx As Graphics = Drawing.Graphics.FromHwnd(IntPtr.Zero)
				Return New Resolution(grfx.DpiX, grfx.DpiY)
			End Using
		End Get
	End Property


	Private Shared _WindowsScaleFactor As PointF?

	''' <summary>
	''' Skalierung der Windows-Anzeige je Achse (Bildschirm-DPI / 96), z.B. 1,25 bei 120 DPI.
	''' Kann die Auflösung nicht gelesen werden, gilt 1.
	''' </summary>
	Public Shared ReadOnly Property WindowsScaleFactor As PointF
		Get
			If Not _WindowsScaleFactor.HasValue Then
				Try
					Dim dpi = SystemDPI
					_WindowsScaleFactor = New PointF(dpi.DpiX / 96.0F, dpi.DpiY / 96.0F)
				Catch ex As Exception
					_WindowsScaleFactor = New PointF(1, 1)
				End Try
			End If
			Return _WindowsScaleFactor.Value
		End Get
	End Property

	''' <summary>
	''' Verhältnis physischer zu logischen Bildschirmpixeln (Windows-DPI-Virtualisierung). Die
	''' Mauskoordinaten eines globalen Hooks sind physisch und werden damit in logische
	''' umgerechnet. Ohne Virtualisierung (hier: keine user32/gdi32-Abfrage möglich) ist es 1.
	''' </summary>
	Public Shared Function GetWindowsLogicPhysicScreenFactor() As Single
		Return 1.0F
	End Function

	''' <summary>
	''' Gibt an, ob die Anwendung als 64 Bit Prozess ausgeführt wird.
	''' </summary>
	Public Shared ReadOnly Property Is64BitInstance() As Boolean
		Get
			' Pointer size is 8 bytes in a 64-bit process and 4 in a 32-bit one.
			Return IntPtr.Size = 8
		End Get
	End Property


	Public Shared Function GetInstalledFrameworkVersions() As IEnumerable(Of String)
		Dim funcsDictionary As New Dictionary(Of String, Func(Of Boolean)) From {
			{"3.5", New Func(Of Boolean)(AddressOf DotNet35Installed)},
			{"4.0", New Func(Of Boolean)(AddressOf DotNet40Installed)},
			{"4.5", New Func(Of Boolean)(AddressOf DotNet45Installed)},
			{"4.5.1", New Func(Of Boolean)(AddressOf DotNet451Installed)},
			{"4.5.2", New Func(Of Boolean)(AddressOf DotNet452Installed)}
		}
		Dim query = From v In funcsDictionary
					Where v.Value.Invoke()
					Select v.Key
		' ToArray runs every registry check once here, not again on each enumeration of the
		' result.
		Return query.ToArray()
	End Function

	''' <summary>
	''' Versionen der installierten .NET-(Core-)Laufzeiten (Microsoft.NETCore.App), wie sie der
	''' Installer in der Registry ablegt. Ohne Eintrag eine leere Liste.
	''' </summary>
	Public Shared Function GetInstalledDotNetCoreVersions() As IEnumerable(Of Version)
		Dim arch = If(Environment.Is64BitOperatingSystem, "x64", "x86")
		Using baseKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32), key = baseKey.OpenSubKey($"SOFTWARE\dotnet\Setup\InstalledVersions\{arch}\sharedfx\Microsoft.NETCore.App")
			If key Is Nothing Then Return New Version() {}
			Dim versions As New List(Of Version)
			For Each name In key.GetValueNames()
				Dim v As Version = Nothing
				If Version.TryParse(name.Split("-"c)(0), v) Then versions.Add(v)
			Next
			Return versions
		End Using
	End Function


#Region "Check registry NDP nodes to list what .NET is installed"

	Private Shared ReadOnly Property NetFrameworkBaseKey As RegistryKey
		Get
			Using baseKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, "")
				Return baseKey.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\")
			End Using
		End Get
	End Property

	Private Shared Function DotNet35Installed() As Boolean
		' https://support.microsoft.com/en-us/kb/318785
		Using ndpKey = NetFrameworkBaseKey, key = ndpKey.OpenSubKey("v3.5")

			' if the registry key exists, .NET 3.5 is installed
			Return (key IsNot Nothing)
		End Using
	End Function

	Private Shared Function DotNet40Installed() As Boolean
		Using ndpKey = NetFrameworkBaseKey, key = ndpKey.OpenSubKey("v4")

			Return (key IsNot Nothing)
		End Using
	End Function

	Private Shared Function DotNet45Installed() As Boolean
		Using ndpKey = NetFrameworkBaseKey, key = ndpKey.OpenSubKey("v4\Full")
			' A missing Release value converts to 0 and fails the check. The thresholds rise from 4.5
			' to 4.5.2, so a machine that passes 4.5.2 also reports 4.5 and 4.5.1.
			If key IsNot Nothing AndAlso CInt(key.GetValue("Release")) >= 378389 Then
				Return True
			End If

			Return 0
		End Using
	End Function

	Private Shared Function DotNet451Installed() As Boolean
		Using ndpKey = NetFrameworkBaseKey, key = ndpKey.OpenSubKey("v4\Full")
			If key IsNot Nothing AndAlso CInt(key.GetValue("Release")) >= 378675 Then
				Return True
			End If

			Return 0
		End Using
	End Function

	Private Shared Function DotNet452Installed() As Boolean
		Using ndpKey = NetFrameworkBaseKey, key = ndpKey.OpenSubKey("v4\Full")
			If key IsNot Nothing AndAlso CInt(key.GetValue("Release")) >= 379893 Then
				Return True
			End If

			Return 0
		End Using
	End Function

#End Region

#End Region

End Class
End Namespace
