' Carries an Image together with a flag telling the user whether to dispose it after use; it
' disposes nothing itself.
Namespace App.Common.Utils
Public Class AutoDisposableImage

    Public ReadOnly Property Image As Image

    Public ReadOnly Property DisposeAfterUse As Boolean

    Public Sub New(image As Image, _
                   disposeAfterUse As Boolean)
        _image = image
        _DisposeAfterUse = disposeAfterUse
    End Sub
End Class
End Namespace
