' Kinds of link-click command, numbered from 1, so the default value 0 names none of them.
Namespace App.Core.Advertising
  Public Enum ApplicationLinkClickCommandType
    OpenFormular = 1
    UpdateGoal = 2
  End Enum

End Namespace
