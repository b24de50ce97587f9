' Defines the skin key names, with silver as the default, and one StyleManagement instance shared
' through the read-only Style property.
Namespace Gui_FP.Gui.Theme
Friend Module [Global]

#Region " Skin Keys "

    Public Const SkinKeyBlueSkin As String = "BlueSkin"
    Public Const SkinKeySilverSkin As String = "SilverSkin"
    Public Const SkinKeyDefault As String = SkinKeySilverSkin

#End Region ' " Skin Keys "

    ''' <summary>
    ''' Created once with the module and never reassigned here, so every Style caller gets this same
    ''' instance.
    ''' </summary>
    Private _style As New StyleManagement
    Public ReadOnly Property Style As StyleManagement
        Get
            Return _style
        End Get
    End Property

End Module
End Namespace
