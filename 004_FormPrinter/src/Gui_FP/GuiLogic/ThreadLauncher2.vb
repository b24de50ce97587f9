' Starts a thread through the shared ThreadLauncher helper. If the helper reports failure, it
' shows a critical message box about insufficient memory, with the context's caption, and returns
' the helper's result unchanged.
Namespace Gui_FP.GuiLogic
Module ThreadLauncher2

    Public Const ThreadStartOutOfMemoryMsg As String = "Der Vorgang konnte nicht ausgeführt werden. Zu wenig Arbeitsspeicher."

    Public ReadOnly ShowThreadFailMsgOoM As Action =
        Sub()
            MsgBox(ThreadStartOutOfMemoryMsg, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
        End Sub


    Public Function StartThreadWithFailMsg(t As Threading.Thread) As Boolean
        Dim success As Boolean = App.Common.Utils.ThreadLauncher.StartThread(t)
        If Not success Then ShowThreadFailMsgOoM()
        Return success
    End Function


End Module
End Namespace
