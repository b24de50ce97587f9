' A titled record that also exposes its SeedRowCell table cell.
Namespace App.Core.DataConnect
  Public Interface ITableRecord
    Inherits IRecord

    ReadOnly Property SeedRowCell As TableCell
  End Interface
End Namespace
