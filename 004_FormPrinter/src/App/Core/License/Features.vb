' Declares the fixed catalogue of licensable features as shared Feature instances. Each instance
' pairs an identifier string with a German description. Code that checks or displays a feature
' refers to these shared fields instead of building Feature objects itself, so each identifier is
' defined in one place.
Namespace App.Core.License
    Public Class Features
        Public Shared ReadOnly CommercialUse As New FormPrinter.App.Common.License.Feature("CommercialUse", "Kommerzielle Nutzung")
        Public Shared ReadOnly Export As New FormPrinter.App.Common.License.Feature("Export", "Export als Bild oder PDF")
        Public Shared ReadOnly MultiPages As New FormPrinter.App.Common.License.Feature("MultiPages", "Mehrseitiges Formular")
        Public Shared ReadOnly SelDateTimePicker As New FormPrinter.App.Common.License.Feature("SelDateTimePicker", "Datumselement")
        Public Shared ReadOnly SelPictureBox As New FormPrinter.App.Common.License.Feature("SelPictureBox", "Bildelement")
        Public Shared ReadOnly AutoRegognition As New FormPrinter.App.Common.License.Feature("AutoRegognition", "Automatische Textfelderkennung")
        ''' <summary>
        ''' The field name differs from its identifier string, which is ProfessionalFeature.
        ''' </summary>
        Public Shared ReadOnly CreatedWithProfessionalFeature As New FormPrinter.App.Common.License.Feature("ProfessionalFeature", "Das Formular wurde mit Hilfsmitteln der Professional-Edition erstellt")
        Public Shared ReadOnly DataConnect As New FormPrinter.App.Common.License.Feature("DataConnect", "DataConnect")
        Public Shared ReadOnly RemoteControl As New FormPrinter.App.Common.License.Feature("RemoteControl", "RemoteControl")
        Public Shared ReadOnly ConsecutiveRecordPrint As New FormPrinter.App.Common.License.Feature("ConsecutiveRecordPrint", "Seriendruck")
        Public Shared ReadOnly DatabaseConnection As New FormPrinter.App.Common.License.Feature("DatabaseConnection", "Datenbankanbindung")

    End Class
End Namespace
