' An owner-drawn, drop-down-list combo box whose items carry an image, a caption and a
' description. The nested collection mirrors every insert, remove, replace and clear into the base
' ComboBox list, so the shadowing Items property stays in step with the native entries. OnDrawItem
' paints each drop-down row, framing the image of the last selected row. OnPaint draws the closed
' box with a rounded, state-dependent background, an arrow, and the selected item or a hint.
' Several overrides invalidate the whole client area because OnPaint draws only when its clip
' equals the client rectangle.
Imports System.Collections.ObjectModel
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.Controls
Public Class OptionBox : Inherits ComboBox
    ''' <summary>
    ''' Item list that keeps the owner's base ComboBox items at the same positions as its own.
    ''' </summary>
    Public Class OptionBoxCollection
        Inherits Collection(Of OptionBoxItems)
        
        ''' <summary>
        ''' Reads the owner's base list on each access, so Owner must be set before any item
        ''' operation.
        ''' </summary>
        Private ReadOnly Property OriginalCollection As ComboBox.ObjectCollection
            Get
                Return DirectCast(Owner.BaseItems, ComboBox.ObjectCollection)
            End Get
        End Property
        
        Private _OriginalCollection As ComboBox.ObjectCollection
        
        Private ReadOnly Property Owner As OptionBox
            Get
                Return _Owner
            End Get
        End Property
        
        Private _Owner As OptionBox
        
        Public Sub New(owner As OptionBox)
            MyBase.New
            Me._Owner = owner
            Me._OriginalCollection = Me.OriginalCollection
        End Sub
        
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems
            Me.OriginalCollection.Clear
        End Sub
        
        ''' <summary>
        ''' Mirrors the insert at the same index, appending when the base list is shorter than that
        ''' index.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As OptionBoxItems)
            MyBase.InsertItem(index, item)
            If Me.OriginalCollection.Count > index Then
                Me.OriginalCollection.Insert(index, item)
            Else
                Me.OriginalCollection.Add(item)
            End If
        End Sub
        
        ''' <summary>
        ''' Removes at the same index from both lists, keeping positions aligned.
        ''' </summary>
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Me.OriginalCollection.RemoveAt(index)
        End Sub
        
        ''' <summary>
        ''' Replacing an item also replaces the base entry, so the native list holds the same
        ''' object.
        ''' </summary>
        Protected Overrides Sub SetItem(index As Integer, item As OptionBoxItems)
            MyBase.SetItem(index, item)
            Me.OriginalCollection.Item(index) = item
        End Sub
    End Class
    
    Public Class OptionBoxItems
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(image As Image,caption As String,description As String)
            MyBase.New
            Me.Image = image
            Me.Caption = caption
            Me.Description = description
        End Sub
        
        Public Property Image As Image
            Get
                Return Me._Image
            End Get
            Set(value As Image)
                ' Stores the result of Zoom with a 32×32 size rather than the given image.
                Me._Image = value.Zoom(new Size(32,32))
            End Set
        End Property
    
        Public Property Caption As String
        Public Property Description As String
        Private _Image As Image

    End Class
''' <summary>
''' Caption offset inside a drop-down row, to the right of the image box.
''' </summary>
Private _captionPosition As Point = New Point(49, 2)

''' <summary>
''' Image box inside a row; images are centered within its 34×34 size.
''' </summary>
Private _imageArea As Rectangle = New Rectangle(5, 5, 34, 34)
''' <summary>
''' Highlight frame around the image box, derived from it with a padding of 3.
''' </summary>
Private _imageFrameArea As Rectangle = _imageArea.Widen(New Padding(3))


    ''' <summary>
    ''' Exposes the base list as Object for OptionBoxCollection, which casts it back.
    ''' </summary>
    Friend ReadOnly Property BaseItems As Object
        Get
            Return MyBase.Items
        End Get
    end Property
    
    
    
    Public Shadows ReadOnly property Items  As OptionBox.OptionBoxCollection
        Get
            Return Me._Items
        End Get
    End Property
    
    ''' <summary>
    ''' Built with Me as owner, so the collection writes into this control's base list.
    ''' </summary>
    Private ReadOnly _Items As OptionBox.OptionBoxCollection = New OptionBox.OptionBoxCollection(Me)
    
    Public Property CaptionColor As Color
    
    Public Property CaptionFont As Font
    
Private ReadOnly Property DescriptionArea As Rectangle
Get
' Description area starts at the caption's X and 17 px down; for the default 232×41 size it is
' 183×24.
Return New Rectangle(_captionPosition.X, 17, Me.Width - _captionPosition.X, Me.Height - 17)
End Get
End Property

private _fontendCaptionPosition as Point = new Point ( 35, 4)
private _fontendImagePosition as Point = new Point ( 2, 3)
''' <summary>
''' Closed-box counterpart of DescriptionArea; for 232×41 it starts at (35,22) and is 197×19.
''' </summary>
private ReadOnly Property FontendDescriptionArea As Rectangle
Get
Return New Rectangle(_fontendCaptionPosition.X, 22, Me.Width - _fontendCaptionPosition.X, Me.Height - 22)
End Get
End Property

Public Property FontendCaptionFont As Font

    Public Property FontendCaptionColor As Color

    Public Property FontendColor As Color
    
    Public Property FontendFont As Font
    
    Private ReadOnly Property LastSelectedIndex As Integer
        Get
            Return Me._LastSelectedIndex
        End Get
    End Property
    
    ''' <summary>
    ''' Set in OnSelectedIndexChanged and read by OnDrawItem to frame the selected row.
    ''' </summary>
    Private _LastSelectedIndex As Integer = -1
    
    
Public Sub New()
MyBase.New
' UserPaint lets OnPaint draw the closed box; OwnerDrawFixed with ItemHeight 44 makes OnDrawItem
' draw each row.
Me.SetStyle(ControlStyles.UserPaint,true)
Me.SetStyle(ControlStyles.AllPaintingInWmPaint,true)
Me.SetStyle(ControlStyles.SupportsTransparentBackColor,true)
Me.MaxLength = 5
Me.DropDownStyle = ComboBoxStyle.DropDownList
Me.DrawMode = DrawMode.OwnerDrawFixed
Me.BackColor = Color.Transparent
Me.ItemHeight = 44
' Takes 232×41 from the GetPreferredSize override.
Size = Me.PreferredSize
Padding = New Padding(1)

    Me.ForeColor = Color.FromArgb(30, 57, 91)
    Me.CaptionColor = Me.ForeColor

    Me.Font = New Font("Segoe UI", 8)

    ' Built from the Font set just above, so this order must stay.
    Me.CaptionFont = New Font(Font.Name, Font.Size, FontStyle.Bold)

Me.FontendCaptionColor = Color.Black
    Me.FontendCaptionFont=new Font ( Me.Font.FontFamily ,9 )
    Me.FontendColor = Color.FromArgb(111, 111, 111)
    ' Same Font object as FontendCaptionFont.
    Me.FontendFont = Me.FontendCaptionFont

End Sub

Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
' Always the same size, whatever size is proposed.
Return new Size(232, 41)
End Function

Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
Dim roundednessSize As Integer = 2
e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
If e.Index >= 0 AndAlso Not e.Index > Items.Count Then

    Dim descItem As OptionBox.OptionBoxItems = Items(e.Index)
    ' Row bounds moved by Padding.Left/Top and shrunk by Padding.Right/Bottom; a row at
    ' (0,44,232,44) with padding 1 gives (1,45,231,43).
    Dim rectr = New Rectangle(e.Bounds.Left + Me.Padding.Left,e.Bounds.Top + Me.Padding.Top,e.Bounds.Width - Me.Padding.Right,e.Bounds.Height - Me.Padding.Bottom)
    Gui.Theme.[Global].Style.CurrentStyle.DrawStyledItem(e, "", Color.White, Color.Black, rectr)
    If e.Index = Me.LastSelectedIndex Then
        ' Frame and fill sit behind the image, marking the row of LastSelectedIndex.
        Dim selFrameRect As Drawing2D.GraphicsPath = Global.FormPrinter.Context.RoudedRectanglePath( new Rectangle(rectr.Location.Add(_imageFrameArea.Location),_imageFrameArea.Size ),roundednessSize ,false)
        Dim selFrameColor As Color = Color.FromArgb(242, 149, 54)
        Dim selBackColor As Color = Color.FromArgb(252, 241, 194)
        Using selBackBrush As New SolidBrush(selBackColor), selFramePen As New Pen(selFrameColor)
            e.Graphics.FillPath(selBackBrush, selFrameRect)
            e.Graphics.DrawPath(selFramePen, selFrameRect)
        End Using
        selFrameRect.Dispose()
    End If

    'Caption
    TextRenderer.DrawText(e.Graphics, descItem.Caption, Me.CaptionFont, rectr.Location.Add(_captionPosition) ,Me.CaptionColor)
    'Description
    TextRenderer.DrawText(e.Graphics, descItem.Description, Me.Font, new Rectangle ( rectr.Location.Add (DescriptionArea.Location ), DescriptionArea.Size ),Me.ForeColor,Nothing,TextFormatFlags.Default)

    If Not descItem.Image Is Nothing Then
        ' Centers the image in the image box: a 32×32 image lands at rectr.Left + 5 + (34−32)/2 =
        ' rectr.Left + 6.
        e.Graphics.DrawImage(descItem.Image, CInt(rectr.Left + _imageArea.Left + (_imageArea.Width - descItem.Image.Width) / 2) , CInt(rectr.Top + _imageArea.Top + (_imageArea.Height - descItem.Image.Height) / 2))
    End If

End If
MyBase.OnDrawItem(e)
End Sub

Protected Overrides Sub OnInvalidated(e As InvalidateEventArgs)
' Partial invalidations are widened to the full client area; the nested call then arrives with the
' full rectangle and does not repeat.
If Not e.invalidRect = Me.ClientRectangle Then
    Me.Invalidate(Me.clientRectangle)
End If
MyBase.OnInvalidated(e)
End Sub

Protected Overrides Sub OnMouseEnter(e As EventArgs)
' Hover changes the background colors, so the box is repainted on enter and leave.
Me.Invalidate()

MyBase.OnMouseEnter(e)
End Sub

Protected Overrides Sub OnMouseLeave(e As EventArgs)
Me.invalidate()

MyBase.OnMouseLeave(e)
End Sub

Protected Overrides Sub OnPaint(e As PaintEventArgs)
' Draws only full repaints; pressed-or-dropped-down, focused-or-hovered and normal states each
' pick their outline and fill brushes.
If e.ClipRectangle = Me.Clientrectangle Then
    Dim roundedSurroundArea As Integer = 2
    e.graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    Dim rndedRect As Drawing2D.GraphicsPath = Global.FormPrinter.Context.RoudedRectanglePath(e.ClipRectangle, roundedSurroundArea , false)
    Dim brushOutlinec As Brush = Nothing
    Dim brushIlluminationi As Brush = Nothing
    
    If (Control.MouseButtons = MouseButtons.Left AndAlso Me.ClientRectangle.Contains(Me.PointToClient(Control.MousePosition))) OrElse DroppedDown Then
        brushOutlinec = new Drawing2D.LinearGradientBrush(new Point(0, 0), new Point(0, Me.Height), Color.FromArgb(194, 118, 46), Color.FromArgb(194, 158, 71))
        brushIlluminationi = New SolidBrush(Color.FromArgb(255, 228, 138))
    Else
        If Me.Focused OrElse Me.ClientRectangle.Contains(Me.PointToClient(Control.MousePosition)) Then
            brushOutlinec = new SolidBrush(Color.FromArgb(241, 202, 88))
            brushIlluminationi = new Drawing2D.LinearGradientBrush(new Point(0, 0), new Point(0, Me.Height), Color.FromArgb(253, 227, 138), Color.FromArgb(253, 250, 224))
        Else
            brushOutlinec = new Drawing2D.LinearGradientBrush(new Point(0, 0), new Point(0, Me.Height), Color.FromArgb(194, 194, 194), Color.FromArgb(161, 162, 163))
            brushIlluminationi = new Drawing2D.LinearGradientBrush(new Point(0, 0), new Point(0, Me.Height), Color.FromArgb(254, 254, 254), Color.FromArgb(240, 242, 243))
        End If
    End If


    With e.graphics
        .FillPath(brushIlluminationi, rndedRect)
        Using outlinePen As New Pen(brushOutlinec)
            .DrawPath(outlinePen, rndedRect)
        End Using
    End With
    ' Brushes are created in the branches above, so they are disposed here after filling and
    ' outlining.
    brushIlluminationi.Dispose()
    brushOutlinec.Dispose()
    rndedRect.Dispose()

    With e.Graphics
            .SmoothingMode = Drawing2D.SmoothingMode.None

            ' A 7×4 arrow near the right edge; for width 232 its top edge spans x 219–226 at y 19,
            ' with the tip at x 222 (219 + 3.5, rounded by CInt) and y 23.
            Dim arrowRect As Rectangle = New Rectangle(e.ClipRectangle.Right - 13, 19, 7, 4)
          Dim trianglePath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
              trianglePath.AddLine(arrowRect.Location, New Point(arrowRect.Right, arrowRect.Top))
              trianglePath.AddLine(New Point(arrowRect.Right, arrowRect.Top), New Point(CInt(arrowRect.Left + arrowRect.Width / 2), arrowRect.Bottom))

            Using arrowBrush As New SolidBrush(Color.FromArgb(38, 38, 38))
                .FillPath(arrowBrush, trianglePath)
            End Using
            trianglePath.Dispose()
          ' Restores anti-aliasing after drawing the arrow without it.
          .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

    End With


    'Caption
    If Me.SelectedIndex = -1 Then
        ' Shows a centered, italic hint when no item is selected.
        Using hintFont As New Font(Me.font, FontStyle.Italic)
            TextRenderer.DrawText(e.Graphics, "Bitte Element auswählen", hintFont , e.ClipRectangle ,Me.FontendColor,Nothing,TextFormatFlags.Horizontalcenter OR TextFormatFlags.Verticalcenter)
        End Using
    Else
    Dim descItem As OptionBoxItems = DirectCast(Me.selecteditem, OptionBoxItems)
    TextRenderer.DrawText(e.Graphics, descItem.Caption, Me.FontendCaptionFont, e.ClipRectangle.location.Add(_fontendCaptionPosition) ,Me.FontendCaptionColor)

    'Description
    TextRenderer.DrawText(e.Graphics, descItem.Description, Me.FontendFont, new Rectangle ( e.ClipRectangle.location.Add (FontendDescriptionArea.Location) , FontendDescriptionArea.Size ),Me.FontendColor,Nothing,TextFormatFlags.Default)
    
    If Not descItem.Image Is Nothing Then
        ' Centers the image in a box the size of the image area placed at _fontendImagePosition; a
        ' 32×32 image sits 1 px in from that point.
        e.Graphics.DrawImage(descItem.Image, CInt(e.ClipRectangle.Left + _fontendImagePosition.X + (_imageArea.Width - descItem.Image.Width) / 2) , CInt(e.ClipRectangle.Top + _fontendImagePosition.Y + (_imageArea.Height - descItem.Image.Height) / 2))
    End If
    End If

End If
MyBase.OnPaint(e)
End Sub

Protected Overrides Sub OnSelectedIndexChanged ( e as EventArgs)
    ' Records the index so the next drop-down shows the frame on this row.
    _LastSelectedIndex = SelectedIndex
    MyBase.OnSelectedIndexChanged ( e )
End Sub

Protected Overrides Sub WndProc(ByRef m As Message)
Select Case m.Msg
Case &H201 ' WM_LBUTTONDOWN
' Repaints on button press so OnPaint shows the pressed colors.
Me.Invalidate()
End Select
MyBase.WndProc(m)
End Sub

End Class
End Namespace
