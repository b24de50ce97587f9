' When to ask before overwriting: never, when the file exists, or when it exists and the path is
' custom.
Imports System.Windows.Forms

Namespace App.Core.OutputTasks
  Public Enum OverrideAskBehaviour
    DontAsk
    AskIfFileExists
    AskIfFileExistsAndPathIsCustom
  End Enum
End Namespace
