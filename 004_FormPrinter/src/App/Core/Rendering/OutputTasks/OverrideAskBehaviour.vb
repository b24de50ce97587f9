Namespace App.Core.Rendering.OutputTasks
	''' <summary>
	''' Represents situations where it should or should not be asked
	''' if an existing file should be overriden.
	''' </summary>
	Public Enum OverrideAskBehaviour
		''' <summary>
		''' DontAsk is 0, so an unset value means not asking.
		''' </summary>
		DontAsk
		AskIfFileExists
		AskIfFileExistsAndPathIsCustom
	End Enum
End Namespace
