''' <summary>
''' Checks the undo manager through a client helper bound to it. A plain Target object is changed,
''' the new value is reported with AddUndoItem inside an open container, and Undo or Redo writes
''' values back through the setter lambdas given to CreateURProperty. The facts cover titled steps
''' in UndoTitles and RedoTitles, nested containers folding into one step, the marked version with
''' and without categories, and closing a container that was never opened.
''' </summary>
Public Class UndoRedoManagerTests

   Private Class Target
      Public Value As String = "a"
      Public Count As Integer = 0
   End Class

   ''' <summary>
   ''' The items come back ByRef; each property starts from the target's current value and writes
   ''' back only through its lambda.
   ''' </summary>
   Private Shared Function Setup(manager As UndoRedoManager, target As Target,
                                 ByRef textItem As IUndoItem(Of String), ByRef countItem As IUndoItem(Of Integer)) As UndoRedoClientHelper
      Dim helper = UndoRedoClientHelper.CreateInstance(manager)
      textItem = helper.CreateURProperty(target.Value, "Text", Sub(newVal) target.Value = newVal)
      countItem = helper.CreateURProperty(target.Count, "Anzahl", Sub(newVal) target.Count = newVal)
      Return helper
   End Function

   <Fact>
   Public Sub ValueChangedInTitledContainer_IsUndoneAndRedone()
      Dim manager As New UndoRedoManager
      Dim target As New Target
      Dim textItem As IUndoItem(Of String) = Nothing, countItem As IUndoItem(Of Integer) = Nothing
      Dim helper = Setup(manager, target, textItem, countItem)

      helper.OpenUndoContainer("Text ändern")
      ' The field is changed first and then reported, and undo restores "a", the value the
      ' property started with.
      target.Value = "b"
      helper.AddUndoItem(textItem, target.Value)
      helper.CloseUndoContainer()

      Assert.Equal({"Text ändern"}, manager.UndoTitles.ToArray())
      manager.Undo(1)
      Assert.Equal("a", target.Value)
      Assert.Equal({"Text ändern"}, manager.RedoTitles.ToArray())
      manager.Redo(1)
      Assert.Equal("b", target.Value)
   End Sub

   <Fact>
   Public Sub NestedContainers_CloseAsOneStep()
      Dim manager As New UndoRedoManager
      Dim target As New Target
      Dim textItem As IUndoItem(Of String) = Nothing, countItem As IUndoItem(Of Integer) = Nothing
      Dim helper = Setup(manager, target, textItem, countItem)

      ' Containers opened on the manager and items added through the helper land in the same step;
      ' only the outer title is listed.
      manager.OpenUndoContainer("Außen")
      target.Value = "b"
      helper.AddUndoItem(textItem, target.Value)
      manager.OpenUndoContainer("Innen")
      target.Count = 5
      helper.AddUndoItem(countItem, target.Count)
      manager.CloseUndoContainer()
      manager.CloseUndoContainer()

      Assert.Single(manager.UndoTitles)
      manager.Undo(1)
      Assert.Equal("a", target.Value)
      Assert.Equal(0, target.Count)
   End Sub

   <Fact>
   Public Sub MarkedVersion_TellsUnsavedChangesPerCategory()
      Dim manager As New UndoRedoManager
      Dim target As New Target
      Dim helper = UndoRedoClientHelper.CreateInstance(manager)
      ' The last argument sets the property's categories, which IsMarkedVersion can filter by.
      Dim textItem = helper.CreateURProperty(target.Value, "Text", Sub(newVal) target.Value = newVal, {"Inhalt"})
      Dim countItem = helper.CreateURProperty(target.Count, "Anzahl", Sub(newVal) target.Count = newVal, {"Einstellung"})
      manager.SetMarkedVersion()
      Assert.True(manager.IsMarkedVersion())

      helper.OpenUndoContainer("Text")
      ' Here only the history gets a change; target.Value is not set or checked.
      helper.AddUndoItem(textItem, "b")
      helper.CloseUndoContainer()
      Assert.False(manager.IsMarkedVersion())
      Assert.False(manager.IsMarkedVersion({"Inhalt"}))
      ' Only changes since the mark in the given category count, and "Einstellung" had none.
      Assert.True(manager.IsMarkedVersion({"Einstellung"}))

      manager.Undo(1)
      ' Undoing back to the marked point counts as the marked version again.
      Assert.True(manager.IsMarkedVersion())
   End Sub

   <Fact>
   Public Sub ClosingUnopenedContainer_Throws()
      Dim helper = UndoRedoClientHelper.CreateInstance(New UndoRedoManager)
      Assert.Throws(Of InvalidOperationException)(Sub() helper.CloseUndoContainer())
   End Sub

End Class
