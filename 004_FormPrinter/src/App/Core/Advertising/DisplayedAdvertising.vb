' Records one shown campaign's id, display time and goals text, and copies them to and from a
' SerXMLFileFormat. LoadFromXml and WriteToXml must use the same three key names, or saved entries
' no longer load.
Imports AppWorkspace

Namespace App.Core.Advertising
Public Class DisplayedAdvertising


    Public Property CampaignId As Integer
    Public Property DisplayDatetime As Date
    Public Property Goals As String

    Public Shared Function LoadFromXml(source As SerXMLFileFormat) As DisplayedAdvertising
        Dim result = New DisplayedAdvertising() With {
            .CampaignId = source.GetInteger("CampaignId"),
            .DisplayDatetime = source.GetDate("DisplayDatetime"),
            .Goals = source.GetString("Goals")
        }

        Return result
    End Function
    
    Public Sub WriteToXml(target As SerXMLFileFormat)
        With target
            .SetInteger("CampaignId", CampaignId)
            .SetDate("DisplayDatetime", DisplayDatetime)
            .SetString("Goals", Goals)
        End With
    End Sub
End Class
End Namespace
