' Stand-in for FarPoint Spread for Windows Forms (commercial, not served): cell types. A cell
' type says how a cell or a column is drawn; FpSpread draws check boxes, images and text.

Namespace FarPoint.Win.Spread.CellType

    ' The common base, so that every cell type can be assigned to Cell.CellType and
    ' Column.CellType.
    Public MustInherit Class BaseCellType

        ' The short class name, e.g. "EmptyCellType"; the program compares it.
        Public Overrides Function ToString() As String
            Return Me.GetType().Name
        End Function

    End Class

    ' A check box; FpSpread toggles the Boolean value on a click.
    Public Class CheckBoxCellType
        Inherits BaseCellType
    End Class

    ' The value drawn as text.
    Public Class TextCellType
        Inherits BaseCellType
    End Class

    ' No value is drawn; only the background image, if any, stretched over the cell.
    Public Class EmptyCellType
        Inherits BaseCellType

        Public Property BackgroundImage As FarPoint.Win.Picture
    End Class

    ' The value (an Image) drawn stretched over the cell.
    Public Class ImageCellType
        Inherits BaseCellType
    End Class

End Namespace
