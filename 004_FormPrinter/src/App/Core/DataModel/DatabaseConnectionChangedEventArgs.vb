' Event data that carries both the previous and the replacement DatabaseProperties, so handlers
' can compare the old connection settings with the new ones.
Namespace App.Core.DataModel
    Public Class DatabaseConnectionChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property OldValue As DatabaseProperties
        Public ReadOnly Property NewValue As DatabaseProperties

        Sub New(oldValue As DatabaseProperties, newValue As DatabaseProperties)
            MyBase.New()
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
    End Class
End Namespace
