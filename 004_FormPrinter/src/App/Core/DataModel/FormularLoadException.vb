' Exception raised when a form cannot be loaded, carrying a LoadExceptionReason and an array of
' extra information strings. A factory builds the missing-license-feature variant and stores the
' missing features in the exception's Data dictionary under DATA_MISSING_FEATURES, where handlers
' can read them back.
Imports FormPrinter.App.Common.License

Namespace App.Core.DataModel
    Public Class FormularLoadException
        Inherits Exception

        Private ReadOnly _informations() As String

        Public ReadOnly Property Reason As LoadExceptionReason

        Public ReadOnly Property Informations As String()
            Get
                Return _informations
            End Get
        End Property

		Public Sub New(reason As LoadExceptionReason, Optional informations As String() = Nothing)
			Me.Reason = reason
			' Nothing becomes an empty array, so Informations never returns Nothing.
			_informations = If(informations Is Nothing, {}, informations)
		End Sub

        Public Sub New(reason As LoadExceptionReason, message As String, Optional informations As String() = Nothing)
            MyBase.New(message)
            Me.Reason = reason
            _informations = If(informations Is Nothing, {}, informations)
        End Sub

        Public Sub New(reason As LoadExceptionReason, message As String, innerException As Exception, Optional informations As String() = Nothing)
            MyBase.New(message, innerException)
            Me.Reason = reason
            _informations = If(informations Is Nothing, {}, informations)
        End Sub

        Public Shared Function CreateMissingFeatureLoadException(ParamArray missingFeatures As Feature()) As FormularLoadException
            Dim ex As New FormularLoadException(LoadExceptionReason.MissingLicenseFeature)
            ' The Feature array is stored as passed; with no arguments it is empty, and the
            ' message stays the base default.
            ex.Data(DATA_MISSING_FEATURES) = missingFeatures
            Return ex
        End Function

        Public Const DATA_MISSING_FEATURES As String = "MissingFeatures"
    End Class
End Namespace
