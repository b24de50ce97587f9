Option Strict On
Option Explicit On

Namespace My.Resources

   ''' <summary>
   ''' The program's images. The "Wait" picture was not shipped: it is a blank placeholder of the
   ''' wait window's size (300 x 100), so the window keeps its size.
   ''' </summary>
   <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
   Friend Module Resources

      Friend ReadOnly Property Wait() As Global.System.Drawing.Bitmap
         Get
            Return New Global.System.Drawing.Bitmap(300, 100)
         End Get
      End Property
   End Module
End Namespace
