' Hosts Panel children and shows at most one of them, chosen through DisplayPanel or
' DisplayPanelIndex. Every panel added is hidden and recorded in an internal list in insertion
' order, which is the order DisplayPanelIndex counts in.
Namespace Gui_FP.Gui.Controls


Public Class PanelGroupHelper
    Inherits Panel

    Private _Panels As List(Of Panel) = New List(Of Panel)
    Private ReadOnly Property Panels As List(Of Panel)
        Get
            Return _Panels
        End Get
    End Property

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        ' Adding any child that is not a Panel throws.
        If Not TypeOf e.Control Is Panel Then
            Throw New Exception("Dieses Control kann nur Panels beherbergen")
        End If
        Panels.Add(e.Control)
        e.Control.Visible = False
        ' In the designer each newly added panel becomes the visible one so it can be edited.
        If DesignMode Then DisplayPanel = e.Control
        Call MyBase.OnControlAdded(e)
    End Sub
    Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
        Panels.Remove(e.Control)
        Call MyBase.OnControlRemoved(e)
    End Sub

    Private _DisplayPanel As Panel = Nothing
    Public Property DisplayPanel As Panel
        Get
            Return _DisplayPanel
        End Get
        Set(ByVal Value As Panel)
            ' The same panel, or a panel that is not in the list, is ignored without error.
            ' Nothing hides the current panel.
            If Value Is DisplayPanel Then Exit Property
            If Value IsNot Nothing AndAlso Not Panels.Contains(Value) Then Exit Property

            If Value IsNot Nothing Then Value.Visible = True
            If DisplayPanel IsNot Nothing Then DisplayPanel.Visible = False
            _DisplayPanel = Value
        End Set
    End Property

    Public Property DisplayPanelIndex As Int32
        Get
            Return Panels.IndexOf(DisplayPanel)

        End Get
        Set(ByVal Value As Int32)
            If Value = -1 Then
                DisplayPanel = Nothing
            Else
                ' Any index other than -1 that falls outside the list throws from the List
                ' indexer.
                DisplayPanel = Panels(Value)
            End If
        End Set
    End Property
End Class


End Namespace
