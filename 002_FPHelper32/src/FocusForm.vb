''' <summary>
''' Form class with no members of its own here; NTwain_0_8 brings one forward during scans and hides
''' it afterwards.
''' </summary>
Public Class FocusForm

End Class
