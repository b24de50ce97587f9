' Draws a drop-down-list combo box whose entries are RibbonComboItem objects, each shown as a 32
' px image, a bold title and a description line. All geometry is multiplied by the Y scale factor
' from SystemUtils. OnDrawItem paints the selection background and then the item content, using
' the layout from GetBoundsBounds, which CalculateItemWidth also uses to size the drop-down. The
' combo remembers the index selected while the list was closed and marks that entry's image box in
' the open list. A gray border is drawn over the control after each WM_PAINT.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.Controls


Public Class RibbonCombo
    Inherits ComboBox

    Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        ' OwnerDrawVariable makes list entries take their height from OnMeasureItem.
        Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        SetDropDownHeight()
    End Sub

    Protected Overrides Sub OnMeasureItem(e As System.Windows.Forms.MeasureItemEventArgs)
        ' At scale 1.25 each list entry is 45 * 1.25 = 56.25, stored as 56 px.
        e.ItemHeight = 45 * SystemUtils.WindowsScaleFactor.Y
        Call MyBase.OnMeasureItem(e)
    End Sub

    Private Sub SetDropDownHeight()
        Me.ItemHeight = 35 * SystemUtils.WindowsScaleFactor.Y
        ' At scale 1.25 the drop-down is 316 * 1.25 = 395 px tall.
        Me.DropDownHeight = 316 * SystemUtils.WindowsScaleFactor.Y
    End Sub

    ''' <summary>
    ''' Holds the index selected while the list was closed, or -1 for none. DrawItemContent
    ''' highlights the image box of that entry.
    ''' </summary>
    Private dropDownClosedSelectedIndex As Int32 = -1

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        ' Selection changes made while the list is open, by hovering or with the arrow keys, are
        ' not recorded. The highlighted entry therefore stays the committed one until the list
        ' closes.
        If Not DroppedDown Then dropDownClosedSelectedIndex = SelectedIndex
        Call MyBase.OnSelectedIndexChanged(e)
    End Sub

    Protected Overrides Sub OnDropDownClosed(e As EventArgs)
        dropDownClosedSelectedIndex = SelectedIndex
        Call MyBase.OnDropDownClosed(e)
    End Sub

    ''' <summary>
    ''' Shadowed only to attach designer attributes. Every item must be a RibbonComboItem, because
    ''' drawing and CalculateItemWidth cast each item to that type.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    <Editor(GetType(RibbonComboItemEditor), GetType(UITypeEditor))>
    Public Shadows ReadOnly Property Items() As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            Return MyBase.Items
        End Get
    End Property

    <DefaultValue(35)>
    Public Shadows Property ItemHeight() As Int32
        Get
            Return MyBase.ItemHeight
        End Get
        Set(ByVal v As Int32)
            MyBase.ItemHeight = v
        End Set
    End Property

    ''' <summary>
    ''' Sets DropDownWidth to the widest title or description end plus 5 px, measured on a nominal
    ''' item 1000 px wide. For example, at scale 1 text starts at x = 53, so a 120 px title and a
    ''' 150 px description give 203 + 5 = 208. With no items the assigned width is 0.
    ''' </summary>
    Public Sub CalculateItemWidth()
        Dim maxElepsedWidth As Int32 = 0
        Using gr = Me.CreateGraphics
            For Each elem As RibbonComboItem In Me.Items.Cast(Of RibbonComboItem)()
                Dim imageBounds As Rectangle
                Dim textBounds As Rectangle
                Dim descriptionBounds As Rectangle
                GetBoundsBounds(New Rectangle(0, 0, 1000, 35), imageBounds, textBounds, descriptionBounds)
                ' MeasureString is bounded by the text box size, so very long text wraps inside
                ' that box instead of widening the result further.
                Dim textWidth As Single = textBounds.Left + gr.MeasureString(elem.Title, dropDownTitleFont, textBounds.Size).Width
                Dim descWidth As Single = descriptionBounds.Left + gr.MeasureString(elem.Description, dropDownDecriptionFont, descriptionBounds.Size).Width
                Dim ew = Math.Max(textWidth, descWidth) + 5
                maxElepsedWidth = Math.Max(maxElepsedWidth, ew)
            Next
        End Using
        Me.DropDownWidth = maxElepsedWidth
    End Sub


    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        DrawStyledSelectionBg(e)
        ' The background is painted even when there is no item (index -1), but content is drawn
        ' only for a real item.
        If e.Index >= 0 Then
            Dim elem As RibbonComboItem = Me.Items.Item(e.Index)
            DrawItemContent(e, elem)
        End If
    End Sub

    <DebuggerStepThrough>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_PAINT = &HF
        ' The base handler paints first, and the border is drawn afterwards so it lies on top of
        ' the system frame.
        MyBase.WndProc(m)
        Select Case m.Msg
            Case WM_PAINT
                Using g = Me.CreateGraphics
                    DrawComboBorder(g)
                End Using
        End Select
    End Sub

    Private Shared ReadOnly dropDownTitleFont As Font = New Font("Segoe UI", 9, FontStyle.Bold)
    Private Shared ReadOnly dropDownDecriptionFont As Font = New Font("Segoe UI", 9, FontStyle.Regular)
    Private Shared ReadOnly dropDownTitleBrush As SolidBrush = New SolidBrush(Color.FromArgb(&H1E, &H39, &H5B))
    Private Shared ReadOnly dropDownDescriptionBrush As SolidBrush = New SolidBrush(Color.FromArgb(&H1E, &H39, &H5B))

    Private Sub DrawItemContent(e As DrawItemEventArgs, elem As RibbonComboItem)
        With e.Graphics
            .SmoothingMode = SmoothingMode.AntiAlias
            .TextRenderingHint = TextRenderingHint.ClearTypeGridFit
            Dim imageBounds As Rectangle
            Dim textBounds As Rectangle
            Dim descriptionBounds As Rectangle
            GetBoundsBounds(e.Bounds, imageBounds, textBounds, descriptionBounds)

            ' In the edit portion of the closed box the layout is moved up and left and the text
            ' is widened, using Context.ScaleFactor. At factor 1 the title starts at x = 45
            ' instead of 53 and is 4 px wider.
            If (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then
                imageBounds.X -= 4 * Context.ScaleFactor
                imageBounds.Y -= 5 * Context.ScaleFactor
                textBounds.X -= 8 * Context.ScaleFactor
                textBounds.Width += 4 * Context.ScaleFactor
                textBounds.Y -= 5 * Context.ScaleFactor
                descriptionBounds.X -= 8 * Context.ScaleFactor
                descriptionBounds.Width += 4 * Context.ScaleFactor
                descriptionBounds.Y -= 4 * Context.ScaleFactor
            End If

            ' Only the committed entry in the open list gets a box, the same 40 px box that
            ' GetBoundsBounds places around the image.
            If e.Index = dropDownClosedSelectedIndex And Not ((e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit) Then
                Dim f = SystemUtils.WindowsScaleFactor.Y
                Dim imageSelectionBounds = New Rectangle(5 * f, e.Bounds.Y + 3 * f, 40 * f, 40 * f)
                DrawSelectedEntryBg(e.Graphics, imageSelectionBounds)
            End If

            If elem.Image IsNot Nothing Then e.Graphics.DrawImage(elem.Image, imageBounds)
            DrawTextContent(e, textBounds, descriptionBounds, elem)
            If (e.State And DrawItemState.Focus) = DrawItemState.Focus Then e.DrawFocusRectangle()
        End With
    End Sub

    Private Sub GetBoundsBounds(itemBounds As Rectangle, ByRef imageBounds As Rectangle, ByRef textBounds As Rectangle, ByRef descriptionBounds As Rectangle)
        ' Lays out one item as a 40 x 40 selection box at (5, top + 3) with the 32 x 32 image
        ' centered inside it. Title and description boxes start 48 px right of the box's left
        ' edge, each 21 px tall, at top + 5 and top + 21. At scale 1 the image lands at (9, top +
        ' 7) and the text starts at x = 53.
        Dim f = SystemUtils.WindowsScaleFactor.Y
        Dim imageSelectionBounds = New Rectangle(5 * f, itemBounds.Y + 3 * f, 40 * f, 40 * f)
        Dim imgROrigSize = New Size(32 * f, 32 * f)
        imageBounds = New Rectangle(imageSelectionBounds.X + (imageSelectionBounds.Width - imgROrigSize.Width) / 2, imageSelectionBounds.Y + (imageSelectionBounds.Height - imgROrigSize.Height) / 2, imgROrigSize.Width, imgROrigSize.Height)
        Dim texOffset As Single = imageSelectionBounds.Left + 48 * f
        textBounds = New Rectangle(texOffset, itemBounds.Y + 5 * f, itemBounds.Width - texOffset, 21 * f)
        descriptionBounds = New Rectangle(texOffset, itemBounds.Y + 21 * f, itemBounds.Width - texOffset, 21 * f)
    End Sub

    Private Shared ReadOnly imageSelectionBg As SolidBrush = New SolidBrush(Color.FromArgb(&HFC, &HEF, &HC0))
    Private Shared ReadOnly imageSelectionBorder As Pen = New Pen(Color.FromArgb(&HF2, &H94, &H36))

    Private Shared Sub DrawSelectedEntryBg(g As Graphics, imageSelectionBounds As Rectangle)
        Dim path = RoudedRectanglePath(imageSelectionBounds, 2)
        g.FillPath(imageSelectionBg, path)
        g.DrawPath(imageSelectionBorder, path)
    End Sub

    Private Shared Sub DrawTextContent(e As DrawItemEventArgs, textBounds As Rectangle, descriptionBounds As Rectangle, elem As RibbonComboItem)
        Using textStr = New StringFormat
            textStr.Trimming = StringTrimming.EllipsisCharacter
            e.Graphics.DrawString(elem.Title, dropDownTitleFont, dropDownTitleBrush, textBounds, textStr)
            e.Graphics.DrawString(elem.Description, dropDownDecriptionFont, dropDownDescriptionBrush, descriptionBounds, textStr)
        End Using
    End Sub

    Private Shared Sub DrawStyledSelectionBg(e As DrawItemEventArgs)
        ' Selected list entries get a light rounded fill, a darker lower half and a border. The
        ' edit portion and unselected entries are filled white.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected AndAlso Not ((e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit) Then
            Dim bounds = e.Bounds
            Dim borderColor = Color.FromArgb(229, 195, 101)
            Using b1 = New SolidBrush(Color.FromArgb(255, 248, 228)),
                  b2 = New SolidBrush(Color.FromArgb(255, 236, 181)),
                  path = RoudedRectanglePath(bounds, 2),
                  path2 = RoudedRectanglePath(bounds, 2, True),
                  borderPen = New Pen(borderColor)
                Dim g = e.Graphics
                g.FillPath(b1, path)
                g.FillPath(b2, path2)
                g.DrawPath(borderPen, path)
            End Using
        Else
            Using bg = New SolidBrush(Color.White)
                e.Graphics.FillRectangle(bg, e.Bounds)
            End Using
        End If
    End Sub


    Private Shared ReadOnly comboBorder As Pen = New Pen(Color.FromArgb(&HAD, &HAD, &HAD), 1)

    Private Sub DrawComboBorder(g As Graphics)
        g.DrawRectangle(comboBorder, New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1))
    End Sub


#Region "Rounded corners drawing"

    Private Shared Function RoudedRectanglePath(r As RectangleF, radius As Single, Optional onlySeccoundPart As Boolean = False) As GraphicsPath
        Dim path = New GraphicsPath
        Dim diameter = 2 * radius
        r.X += 0
        r.Y += 0
        ' Width and height shrink by 1 so a 1-pixel pen on the right and bottom edges stays inside
        ' the bounds. For example, (0, 0, 100, 20) becomes a 99 x 19 outline with its midline at y
        ' = 9.5. A radius below 1 gives a plain rectangle.
        r.Width -= 1
        r.Height -= 1
        With path
            If radius < 1 Then
                .AddRectangle(r)
            Else
                .AddLine(r.Right, r.Top + r.Height / 2, r.Right, r.Bottom - radius)
                .AddArc(r.Right - diameter, r.Bottom - diameter, diameter, diameter, 0, 90)
                .AddLine(r.Right - radius, r.Bottom, r.Left + radius, r.Bottom)
                .AddArc(r.Left, r.Bottom - diameter, diameter, diameter, 90, 90)
                .AddLine(r.Left, r.Bottom - radius, r.Left, r.Top + r.Height / 2)
                ' The path has so far run from the right edge's midpoint around the bottom corners
                ' to the left midpoint. With onlySeccoundPart it stops here, and CloseFigure joins
                ' the two midpoints, which yields only the lower half.
                If Not onlySeccoundPart Then
                    .AddArc(r.Left, r.Top, diameter, diameter, 180, 90)
                    .AddLine(r.Left + radius, r.Top, r.Right - radius, r.Top)
                    .AddArc(r.Right - diameter, r.Top, diameter, diameter, 270, 90)
                End If
            End If
            .CloseFigure()
        End With
        Return path
    End Function


#End Region

End Class


Public Class RibbonComboItemEditor
    Inherits CollectionEditor

    Public Sub New(type As Type)
        MyBase.New(type)
    End Sub

    Protected Overrides Function CreateNewItemTypes() As Type()
        ' The collection editor's Add button can create only RibbonComboItem instances.
        Return {GetType(RibbonComboItem)}
    End Function
End Class

''' <summary>
''' Derives from Component so the designer can create and serialize entries. Title and Description
''' default to empty text, and a null Image is skipped when drawing.
''' </summary>
Public Class RibbonComboItem
    Inherits Component

    Property Title As String = ""
    Property Description As String = ""
    Property Image As Image
    Property Tag As Object
End Class

End Namespace
