' How often stage printing asks for confirmation: never, for each page, or every two pages.
Namespace App.Core.DataModel
  Public Enum PrintPagesInStageMode
    NeverConfirm
    ConfirmEveryPage
    ConfirmEveryTwoPages
  End Enum

End Namespace
