''' <summary>
''' Form that scales itself by its background image's size relative to its own size, then opens
''' centred on screen.
''' </summary>
Public Class Wait

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Scale(New System.Drawing.SizeF(Me.BackgroundImage.Width / Me.Width, Me.BackgroundImage.Height / Me.Height))
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

End Class
