Imports System.Net
Imports System.Net.Http
Imports System.Xml.Linq
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Core.Configuration
Imports log4net

Namespace App.Core.License
	Public Enum LicenseFetchStatus
		''' <summary>
		''' Lizenz wurde abgelehnt, da die Lizenz ungültig ist oder das Limit der Webservice abgerufen wurde.
		''' </summary>
		LicenceDenied = 0

		''' <summary>
		''' Netzwerk-Fehler: Die Lizenz konnte nicht abgeholt werden, weil keine Netzwerkverbindung besteht.
		''' </summary>
		NetworkError = 1

		''' <summary>
		''' Kein Netzwerk-Fehler: Die Lizenz konnte nicht abgeholt werden, aus einem anderen Grund.
		''' </summary>
		ProgressError = 2

		''' <summary>
		''' Lizenz wurde aktiviert. Die Lizenz ist eine gültige Lizenz.
		''' </summary>
		Ok = 3
	End Enum

	Public Class LicenseRequestResult
		Public Property FetchFetchStatus As LicenseFetchStatus
		Public Property ErrorMsg As String
		Public Property LicenseData As XDocument
	End Class

	Public Class FplxLicenseFetchService
		Private Shared ReadOnly logger As ILog = LogManager.GetLogger(GetType(FplxLicenseFetchService))

		Private ReadOnly webClientFactory As IHttpClientFactory
		Private ReadOnly machineIdentificationService As IMachineIdentificationService

		''' <summary>
		''' Leaves both dependencies Nothing, so a subclass created through this constructor must
		''' override FetchLicenseAsync.
		''' </summary>
		Protected Sub New()
			' do nothing
		End Sub

		Public Sub New(webClientFactory As IHttpClientFactory, machineIdentificationService As IMachineIdentificationService)
			Me.webClientFactory = webClientFactory
			Me.machineIdentificationService = machineIdentificationService
		End Sub

		''' <summary>
		''' Holt eine neue Lizenz von der Web-Api und gibt diese als XDocument zurück.
		''' </summary>
		''' <returns>Eine gültige Lizenz</returns>
		''' <exception cref="WebException">Es konnte keine IP-Adresse bzw. Hostname ermittelt werden oder der Web-Api ist nicht erreichbar.</exception>
		''' <exception cref="LicenseInvalidException">Die angeforderte Lizenz konnte nicht ausgestellt werden, bzw. die Lizenz ist ungültig.</exception>
		Public Overridable Async Function FetchLicenseAsync(licenseKey As String, requestedEditionKey As Integer) As Task(Of LicenseRequestResult)
			' Failures inside the Try are reported through FetchFetchStatus instead of being
			' thrown. The URI and machine identification are built before it and can still throw.
			Dim res = New LicenseRequestResult()
			Dim uri = New Uri(Weblinks.UrlApi & "/activation/activate")

			Dim data = New Dictionary(Of String, String) From {
				{"lizenz", licenseKey},
				{"edition", CStr(requestedEditionKey)},
				{"support_fplx", "1"},
				{"version", Context.AppVersion.ToString(3)}
			}
			' Pairs are sent as indexed fields: the first becomes machine_key[0] and
			' machine_val[0], the second machine_key[1] and machine_val[1].
			Dim values = Await Me.machineIdentificationService.GetIdentificationTuplesAsync()
			For i = 0 To values.Length - 1
				Dim kvp = values(i)

				Dim keySearchKey = $"machine_key[{i}]"
				Dim valSearchKey = $"machine_val[{i}]"
				data.Add(keySearchKey, kvp.Key)
				data.Add(valSearchKey, kvp.Value)
			Next

			Try
				Dim client = Me.webClientFactory.CreateHttpClient()
				Dim response = Await client.PostAsync(uri, New FormUrlEncodedContent(data))

				response.EnsureSuccessStatusCode()
				Dim responseData = Await response.Content.ReadAsStringAsync()

				Dim doc As XElement = XElement.Parse(responseData)
				' Only the exact text "OK" counts as success. Any other Status is treated as a
				' denial and passed on as ErrorMsg.
				If doc.<Status>.Value = "OK" Then
					res.FetchFetchStatus = LicenseFetchStatus.Ok
					' First throws if the nested license element is missing; the general handler
					' below turns that into ProgressError.
					res.LicenseData = New XDocument(doc.<license>.<license>.First())
				Else
					res.FetchFetchStatus = LicenseFetchStatus.LicenceDenied
					res.ErrorMsg = doc.<Status>.Value
				End If
			Catch httpEx As HttpRequestException
				' A non-success status from EnsureSuccessStatusCode arrives here without an inner
				' exception and is logged as ProgressError. Connection failures carry an inner
				' exception and are reported as NetworkError without logging.
				If httpEx.InnerException Is Nothing Then
					res.FetchFetchStatus = LicenseFetchStatus.ProgressError
					logger.Error("Nicht erwarteter Fehler beim Abholen der Lizenz", httpEx)
				Else
					res.FetchFetchStatus = LicenseFetchStatus.NetworkError
				End If
			Catch ex As TaskCanceledException
				' Timeout
				res.FetchFetchStatus = LicenseFetchStatus.ProgressError
			Catch ex As Exception
				res.FetchFetchStatus = LicenseFetchStatus.ProgressError
				logger.Error("Unbekannter Fehler beim Abholen oder Verarbeiten der Lizenz", ex)
			End Try

			Return res
		End Function

	End Class
End Namespace
