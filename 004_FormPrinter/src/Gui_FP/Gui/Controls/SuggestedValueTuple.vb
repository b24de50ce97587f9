' A user control that pairs a name box with a value box, exposes both texts as string properties,
' reports when both are blank, and tints its grid while either box has focus.
Namespace Gui_FP.Gui.Controls
''' <summary> Represents a name and a value combination for saving; </summary>
Public Class SuggestedValueTuple : Inherits UserControl


  Protected Overrides Sub OnHandleCreated(e As System.EventArgs)
    MyBase.OnHandleCreated(e)
    ' Runs only after the handle exists, sizing the first grid row to the name box's height plus 4
    ' pixels.
    TLP_Grid.RowStyles(0).Height = Me.TB_Name.Height + 4
  End Sub


  ''' <summary> The name: </summary>
  Public Property SuggestedValueName As String
    Get
      Return TB_Name.Text
    End Get
    Set(value As String)
      TB_Name.Text = value
    End Set
  End Property ' SuggestedValueName

  ''' <summary> The text value: </summary>
  Public Property SuggestedValue As String
    Get
      Return TB_Value.Text
    End Get
    Set(value As String)
      TB_Value.Text = value
    End Set
  End Property ' SuggestedValue


  Public ReadOnly Property IsEmpty As Boolean
    Get
      ' Concatenation binds before the comparison, so this is true only when both trimmed texts
      ' are empty; name "a" with a blank value gives "a", not empty.
      Return SuggestedValueName.Trim & SuggestedValue.Trim = String.Empty
    End Get
  End Property ' IsEmpty


  Private Sub HandleGotFocus(sender As Object, e As EventArgs) _
  Handles TB_Value.GotFocus,
          TB_Name.GotFocus
    ' Both boxes share this handler, so focusing either one highlights the whole grid.
    TLP_Grid.BackColor = Color.Moccasin
  End Sub

  Private Sub HandleLostFocus(sender As Object, e As EventArgs) _
  Handles TB_Value.LostFocus,
          TB_Name.LostFocus
    TLP_Grid.BackColor = Color.Transparent
  End Sub


End Class
End Namespace
