Namespace App.Common.License
    ''' <summary>
    ''' A product edition: the features it grants and the features its users may try as a demo of a
    ''' higher edition (promotion).
    ''' </summary>
    Public Class Edition
        Public ReadOnly Property Key As Integer
        Public ReadOnly Property Name As String
        Public ReadOnly Property Features As IReadOnlyCollection(Of Feature)
        Public ReadOnly Property PromotionFeatures As IReadOnlyCollection(Of Feature)

        Public Sub New(key As Integer, name As String, features As IEnumerable(Of Feature), promotionFeatures As IEnumerable(Of Feature))
            Me.Key = key
            Me.Name = name
            Me.Features = features.ToArray()
            Me.PromotionFeatures = promotionFeatures.ToArray()
        End Sub

        ''' <summary>
        ''' The number of granted features; the smaller edition has the lower score.
        ''' </summary>
        Public ReadOnly Property FeatureScore As Integer
            Get
                Return Features.Count
            End Get
        End Property

        Public Function HasFeature(feature As Feature) As Boolean
            Return Features.Contains(feature)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
End Namespace
