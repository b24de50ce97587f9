Namespace Gui_FP.Gui.Controls
   ''' <summary>
   ''' Suggestions for a typed text, word by word: an entry fits when every word of the text is
   ''' the beginning of one of its words (case-insensitive), e.g. "mü st" fits "Max Müller,
   ''' Hauptstraße". Entries that begin with the whole text come first, then by the position of
   ''' the first fitting word, then alphabetically.
   ''' </summary>
   Public Class WordByWordAutoCompleteService
      Private Shared ReadOnly Separators As Char() = {" "c, ","c, ";"c, "-"c, "/"c, "."c, vbTab(0)}

      Public Shared Function GetSortedFilter(items As IEnumerable(Of String), text As String) As IEnumerable(Of String)
         Dim typedWords = If(text, "").Split(Separators, StringSplitOptions.RemoveEmptyEntries)
         If typedWords.Length = 0 Then Return Enumerable.Empty(Of String)()

         Dim matches As New List(Of Tuple(Of String, Integer))
         For Each item In items.Where(Function(i) Not String.IsNullOrEmpty(i)).Distinct()
            Dim itemWords = item.Split(Separators, StringSplitOptions.RemoveEmptyEntries)
            Dim firstPosition = Integer.MaxValue
            Dim fits = True
            For Each typedWord In typedWords
               Dim index = Array.FindIndex(itemWords, Function(w) w.StartsWith(typedWord, StringComparison.CurrentCultureIgnoreCase))
               If index < 0 Then
                  fits = False
                  Exit For
               End If
               firstPosition = Math.Min(firstPosition, index)
            Next
            If fits Then matches.Add(Tuple.Create(item, firstPosition))
         Next

         Return matches.
            OrderByDescending(Function(m) m.Item1.StartsWith(text, StringComparison.CurrentCultureIgnoreCase)).
            ThenBy(Function(m) m.Item2).
            ThenBy(Function(m) m.Item1, StringComparer.CurrentCultureIgnoreCase).
            Select(Function(m) m.Item1).ToList()
      End Function
   End Class
End Namespace
