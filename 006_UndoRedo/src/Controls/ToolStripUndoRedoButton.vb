Namespace Controls

   ''' <summary>
   ''' Schaltfläche für Rückgängig bzw. Wiederherstellen. Ein Klick löst einen Schritt aus, die
   ''' Dropdown-Liste zeigt die Titel der Schritte des <see cref="UndoRedoManager"/>; die Auswahl eines
   ''' Eintrags löst alle Schritte bis einschließlich diesem aus.
   ''' </summary>
   Public Class ToolStripUndoRedoButton
      Inherits ToolStripSplitButton

      ''' <summary>
      ''' Wird ausgelöst, wenn der Benutzer eine Anzahl Schritte gewählt hat
      ''' </summary>
      Public Event SelectionDone As EventHandler(Of SelectionDoneEventArgs)

      ''' <summary>
      ''' Legt fest, ob die Rückgängig- oder die Wiederherstellen-Titel gelistet werden
      ''' </summary>
      Public Property Style As UndoRedoButtonStyle = UndoRedoButtonStyle.Undo

      ''' <summary>
      ''' Manager, dessen Titel die Dropdown-Liste zeigt
      ''' </summary>
      Public Property UndoRedoManager As UndoRedoManager

      Public Sub New()
         ' Ohne Eintrag zeigt das Dropdown sonst nichts an und öffnet sich nicht.
         Me.DropDownItems.Add(String.Empty)
      End Sub

      Protected Overrides Sub OnButtonClick(e As EventArgs)
         MyBase.OnButtonClick(e)
         RaiseEvent SelectionDone(Me, New SelectionDoneEventArgs(1))
      End Sub

      Protected Overrides Sub OnDropDownShow(e As EventArgs)
         Me.DropDownItems.Clear()
         If Me.UndoRedoManager IsNot Nothing Then
            Dim titles = If(Me.Style = UndoRedoButtonStyle.Undo, Me.UndoRedoManager.UndoTitles, Me.UndoRedoManager.RedoTitles)
            Dim count As Integer = 0
            For Each title In titles
               count += 1
               Dim steps = count
               Me.DropDownItems.Add(title, Nothing, Sub() RaiseEvent SelectionDone(Me, New SelectionDoneEventArgs(steps)))
            Next
         End If
         MyBase.OnDropDownShow(e)
      End Sub

   End Class

   ''' <summary>
   ''' Anzahl der gewählten Rückgängig- bzw. Wiederherstellen-Schritte
   ''' </summary>
   Public Class SelectionDoneEventArgs
      Inherits EventArgs

      Public ReadOnly Property SelectionCount As Integer

      Public Sub New(selectionCount As Integer)
         _SelectionCount = selectionCount
      End Sub
   End Class

End Namespace
