' Exposes one read-only dimensions value as a USizeF.
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
  Public Interface IDimensions
    ReadOnly Property Dimensions As USizeF

  End Interface
End Namespace
