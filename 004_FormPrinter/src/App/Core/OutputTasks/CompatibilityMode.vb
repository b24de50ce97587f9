Namespace App.Core.OutputTasks
  Public Enum CompatibilityMode
    ''' <summary>
    ''' None is value 0, so the 2.0.0-compatible calculation stays off unless it is set explicitly.
    ''' </summary>
    [None]

    ''' <summary>
    ''' Aktiviert die zu FormPrinter 2.0.0 kompatible Berechnung.
    ''' </summary>
    FormPrinter2_0_0
  End Enum
End Namespace
