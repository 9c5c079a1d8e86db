' Stand-in for FarPoint Spread for Windows Forms (commercial, not served): the small settings
' classes the designer and the program assign (skins, renderers, scroll bar and tab strip
' settings, grid lines, styles, pictures) and the CellClick event data.

Imports System.Drawing

Namespace FarPoint.Win

    ' A picture drawn in a cell, e.g. the background of an EmptyCellType.
    Public Class Picture
        Public Property Image As Image
    End Class

End Namespace

Namespace FarPoint.Win.Spread

    ' The look of the whole control; the stand-in draws one fixed look, so a skin is only kept.
    Public Class SpreadSkin
        Friend ReadOnly Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class DefaultSpreadSkins
        Public Shared ReadOnly Office2007 As New SpreadSkin("Office2007")
    End Class

    ' The look of one sheet; kept like SpreadSkin.
    Public Class SheetSkin
        Friend ReadOnly Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class DefaultSkins
        Public Shared ReadOnly [Default] As New SheetSkin("Default")
    End Class

    Public Class EnhancedFocusIndicatorRenderer
    End Class

    Public Class EnhancedScrollBarRenderer
    End Class

    ' The buttons of a scroll bar, given as a comma-separated list of names.
    Public Class FpScrollBarButtonCollection
        Friend ReadOnly Names As String()

        Public Sub New(buttons As String)
            Names = buttons.Split(","c)
        End Sub
    End Class

    ' Settings of the horizontal scroll bar (FpSpread.HorizontalScrollBar).
    Public Class FpScrollBar
        Public Property Buttons As FpScrollBarButtonCollection
        Public Property Name As String = ""
        Public Property Renderer As EnhancedScrollBarRenderer
    End Class

    ' Settings of the sheet tab strip (FpSpread.TabStrip).
    Public Class TabStrip
        Public Property ButtonPolicy As TabStripButtonPolicy
    End Class

    ' How grid lines between cells are drawn.
    Public Class GridLine
        Friend ReadOnly Type As GridLineType
        Friend ReadOnly Color As Color

        Public Sub New(type As GridLineType, color As Color)
            Me.Type = type
            Me.Color = color
        End Sub
    End Class

    ' Appearance settings of a sheet part (DefaultStyle, SheetCornerStyle, ...).
    Public Class StyleInfo
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
        Public Property Locked As Boolean
        Public Property Parent As String = ""
        Public Property VisualStyles As FarPoint.Win.VisualStyles
    End Class

    ' Sent by FpSpread.CellClick: a click on a column header (ColumnHeader True, Row -1) or on a
    ' cell.
    Public Class CellClickEventArgs
        Inherits EventArgs

        Public ReadOnly Property ColumnHeader As Boolean
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(columnHeader As Boolean, row As Integer, column As Integer)
            Me.ColumnHeader = columnHeader
            Me.Row = row
            Me.Column = column
        End Sub
    End Class

End Namespace
