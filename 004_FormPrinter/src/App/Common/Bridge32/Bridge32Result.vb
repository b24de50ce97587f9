' Reply of the helper process: the text after its status keyword, and whether the keyword was OK
' or ERROR.
Namespace App.Common.Bridge32
Public Class Bridge32Result

    Public ReadOnly Property MsgContent As String

    Public ReadOnly Property MsgType As Bridge32ResultType

    <DebuggerStepThrough>
    Public Sub New(MsgContent As String, MsgType As Bridge32ResultType)
        Me.MsgContent = MsgContent
        Me.MsgType = MsgType
    End Sub

End Class
End Namespace
