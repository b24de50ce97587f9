Imports System.Runtime.CompilerServices

Namespace App.Core.Utils
    ''' <summary>
    ''' Builds the query strings of the FormPrinter web API (HtmlAdvertisingProvider).
    ''' </summary>
    Public Module ApiExtensions
        ''' <summary>
        ''' Appends name=value (both URL-encoded) to the query of the URI.
        ''' </summary>
        <Extension>
        Public Function AddQuery(uri As Uri, name As String, value As Object) As Uri
            Dim builder = New UriBuilder(uri)
            Dim pair = Uri.EscapeDataString(name) & "=" & Uri.EscapeDataString(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
            builder.Query = If(String.IsNullOrEmpty(builder.Query), pair, builder.Query.Substring(1) & "&" & pair)
            Return builder.Uri
        End Function

        ''' <summary>
        ''' Date format the web API reads, e.g. "2024-03-01 14:05:00".
        ''' </summary>
        <Extension>
        Public Function ToFpApiFormat(value As Date) As String
            Return value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Module
End Namespace
