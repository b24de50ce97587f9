' Base class that overrides ToString, Equals and GetHashCode only to delegate to Object and hide
' them and itself from IntelliSense, so fluent configurator subclasses list just their own
' methods.
Imports System.ComponentModel

Namespace Gui_FP.GuiLogic
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class FlowBase

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Overrides Function ToString() As String
            Return MyBase.ToString()
        End Function

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Overrides Function Equals(obj As Object) As Boolean
            Return MyBase.Equals(obj)
        End Function

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Overrides Function GetHashCode() As Integer
            Return MyBase.GetHashCode()
        End Function

    End Class
End Namespace
