' Defines the Free, Professional and Business editions as shared instances with keys 0, 1 and 2,
' and finds one by key.
Imports FormPrinter.App.Common.License

Namespace App.Core.License
    Public Class Editions

        ''' <summary>
        ''' Free passes an empty third list and names its features in the fourth, the reverse of the
        ''' other two editions.
        ''' </summary>
        Public Shared ReadOnly FreeEdition As Edition = New Edition(0, "Free", New Feature() {}, {Features.Export, Features.MultiPages, Features.AutoRegognition, Features.DataConnect})

        Public Shared ReadOnly ProfessionalEdition As Edition = New Edition(1, "Professional",
                     {Features.CommercialUse, Features.Export, Features.MultiPages, Features.SelDateTimePicker,
                      Features.SelPictureBox, Features.AutoRegognition, Features.CreatedWithProfessionalFeature},
                     New Feature() {})

        Public Shared ReadOnly BusinessEdition As Edition = New Edition(2, "Business",
                     {
                        Features.CommercialUse, Features.Export, Features.MultiPages, Features.SelDateTimePicker,
                        Features.SelPictureBox, Features.AutoRegognition, Features.CreatedWithProfessionalFeature, Features.DataConnect, Features.RemoteControl
                    },
                     New Feature() {})

        ''' <summary>
        ''' Lookup by key searches only this list, so an edition left out of it cannot be found.
        ''' </summary>
        Public Shared ReadOnly AllEditions As IEnumerable(Of Edition) = New Edition() {FreeEdition, ProfessionalEdition, BusinessEdition}

        Public Shared Function GetByEditionKey(key As Integer) As Edition
            ' First throws InvalidOperationException for any key other than 0, 1 or 2.
            Return AllEditions.First(Function(v) v.Key = key)
        End Function
    End Class

End Namespace
