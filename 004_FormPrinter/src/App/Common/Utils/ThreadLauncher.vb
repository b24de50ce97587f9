' Starts threads and turns an out-of-memory failure at start into a False result, optionally
' followed by a critical message box; any other exception from Start reaches the caller.
Namespace App.Common.Utils
Friend Module ThreadLauncher

	''' <summary>Könnte abzüglich Thread Stacksizes nicht mehr zu startende Threads werfen.</summary>
	Public Const ThreadStartOutOfMemoryMsg As String = "Der Vorgang konnte nicht ausgeführt werden. Zu wenig Arbeitsspeicher."
	Public ReadOnly showThreadFailMsgOoM As Action =
		Sub()
			MsgBox(ThreadStartOutOfMemoryMsg, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
		End Sub

	Public Function StartThread(t As Threading.Thread) As Boolean ' Actualy throws
		Try
			t.Start()

			Return True
		Catch ex As Threading.ThreadStartException When TypeOf ex.InnerException Is OutOfMemoryException
			Return False
		Catch ex As OutOfMemoryException
			Return False
		End Try
	End Function

	Public Function StartThreadWithFailMsg(t As Threading.Thread) As Boolean ' Actualy throws
		Dim started = StartThread(t)

		If Not started Then showThreadFailMsgOoM()

		Return started
	End Function

End Module
End Namespace
