' Opens a form file either from a local path or from a URL. A URL is downloaded into a new,
' uniquely named folder under the default web formular directory, extracted if it is a zip, and
' the first .fmpx file at the top of that folder is then opened. Opening always runs on the main
' form's UI thread and then raises ActiveFormularChanged. Failures on the web path are logged and
' rethrown.
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports FormPrinter.App.Common.IOTools
Imports System.IO
Imports System.Net.Http
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration
Imports System.Threading.Tasks

Namespace Gui_FP.GuiLogic
Public Class OpenFormularServiceImpl
	Implements IOpenFormularService

	Private Shared ReadOnly Logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "OpenFormularService")
	Private ReadOnly _mainForm As MainWorkspaceForm
	Private ReadOnly _webClientFactory As IHttpClientFactory

	Public Sub New(mainForm As MainWorkspaceForm, webClientFactory As IHttpClientFactory)
		_mainForm = mainForm
		_webClientFactory = webClientFactory
	End Sub

	Public Function OpenFormular(path As String) As Task Implements IOpenFormularService.OpenFormular
		' Invoke blocks until Formular_Open has run on the UI thread, so the event fires only
		' afterwards; the returned task is already complete.
		_mainForm.Invoke(New Action(Sub() _mainForm.Formular_Open(path)))
		RaiseActiveFormularChanged()
		Return Task.FromResult(0)
	End Function

	''' <summary>
	''' Example: ".../report.zip?v=1" gives "report_" plus the sortable timestamp without colons
	''' (yyyy-MM-ddTHHmmss). If that folder exists, it becomes "..._1", "..._2" and so on.
	''' </summary>
	Private Shared Function ResolveSaveFolder(ByVal url As String) As String
		Dim baseFolderPath As String = CStr(DefaultPath.DefaultWebFormularDirectoryPath)
		Dim fileName As String = GetFileName(url)
		Dim extensionIndex As Integer = fileName.LastIndexOf("."c)
		' Requiring an index above zero keeps a name that starts with its only dot, such as
		' ".zip", whole.
		If extensionIndex > 0 Then fileName = fileName.Substring(0, extensionIndex)
		fileName = fileName & "_" & DateTime.Now.ToString("s").Replace(":", "")
		fileName = GetUniqueFolderName(baseFolderPath, fileName)
		Dim fullPath As String = baseFolderPath & "\" & fileName
		Directory.CreateDirectory(fullPath)
		Return fullPath
	End Function

	Private Shared Function GetFileName(url As String) As String
		' The query and fragment are cut off first, so "a/b.zip?x=1#y" yields "b.zip".
		Dim queryIndex As Integer = url.IndexOfAny({"?"c, "#"c})
		Dim urlPath As String = If(queryIndex >= 0, url.Substring(0, queryIndex), url)
		Return urlPath.SubstringAfterLastIndexOfCharacter("/")
	End Function

	Private Shared Function GetUniqueFolderName(path As String, folderNameBase As String) As String
		Dim ctr As Integer = 0
		Dim candidate As String = folderNameBase

		While Directory.Exists(path & "/" & candidate)
			ctr += 1
			' Each candidate is the base plus one counter suffix, not stacked suffixes.
			candidate = folderNameBase & "_" + ctr.ToString()
		End While

		Return candidate
	End Function

	Private Shared Sub UnzipIfNecessary(downloadedFilePath As String, saveDirectory As String)
		' The extension check ignores case. The archive is deleted after extraction so the folder
		' holds only its contents.
		Dim urlEnding As String = downloadedFilePath.SubstringAfterLastIndexOfCharacter(".").ToLower()
		If urlEnding = "zip" Then
			IO.Compression.ZipFile.ExtractToDirectory(downloadedFilePath, saveDirectory)
			File.Delete(downloadedFilePath)
		End If
	End Sub

	Private Shared Function GetDownloadedFormularPath(saveDirectory As String) As String
		Dim filePathes As String() = Directory.GetFiles(saveDirectory)
		' GetFiles does not recurse. First throws when no .fmpx file lies at the folder's top
		' level, and the caller logs and rethrows that.
		Return filePathes.First(Function(x) New FileInfo(x).Extension.ToLower() = ".fmpx")
	End Function

	Public Event ActiveFormularChanged As EventHandler Implements IOpenFormularService.ActiveFormularChanged

	Private Sub RaiseActiveFormularChanged()
		RaiseEvent ActiveFormularChanged(Me, New EventArgs())
	End Sub

	Public Async Function OpenFormularFromWeb(url As String) As Task Implements IOpenFormularService.OpenFormularFromWeb
		Try
			'Download Formular
			Dim saveFolderPath As String = ResolveSaveFolder(url)
			Dim downloadedFilePath As String = saveFolderPath & "\" & GetFileName(url)
			Await DownloadFileAsync(url, downloadedFilePath)

			'unzip
			UnzipIfNecessary(downloadedFilePath, saveFolderPath)

			'Open formular
			Dim openedFormularPath As String = GetDownloadedFormularPath(saveFolderPath)
			Await OpenFormular(openedFormularPath)
		Catch ex As Exception
			Logger.Error("Formular konnte nicht erfolgreich vom Web geöffnet werden", ex)
			Throw
		End Try
	End Function

	Private Async Function DownloadFileAsync(url As String, downloadedFilePath As String) As Task
		Dim httpClient As HttpClient = _webClientFactory.CreateHttpClient()
		Using streamToReadFrom As Stream = Await (httpClient.GetStreamAsync(url))
			' OpenWrite does not truncate, but the target is always new because its folder was
			' just created.
			Using fileStream As FileStream = File.OpenWrite(downloadedFilePath)
				Await streamToReadFrom.CopyToAsync(fileStream)
			End Using
		End Using
	End Function
End Class
End Namespace
