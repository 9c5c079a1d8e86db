' Stand-in for DevComponents DotNetBar (commercial, not served): the style enums and style
' objects that frmConv's designer sets. Windows Forms draws the controls, so these values are
' kept and read back; the controls apply them only where a Windows Forms property does the same.
Imports System.ComponentModel
Imports System.Drawing

Namespace DevComponents.DotNetBar

    Public Enum eStyle
        Windows7Blue
    End Enum

    Public Enum eCornerType
        Square
        Rounded
    End Enum

    Public Enum eDotNetBarStyle
        Office2003
        Office2007
        StyleManagerControlled
    End Enum

    Public Enum eColorSchemePart
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        BarBackground
        BarBackground2
        BarDockedBorder
    End Enum

    Public Enum eStyleBorderType
        Solid
    End Enum

    Public Enum eStyleTextAlignment
        Near
        Center
    End Enum

    Public Enum eButtonColor
        Office2007WithBackground
    End Enum

    Public Enum eShortcut
        None
        AltDown
    End Enum

    ' Look of a control part (background, border, text placement).
    Public Class ElementStyle
        Public Property CornerType As eCornerType
        Public Property [Class] As String = ""
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property BorderTopColorSchemePart As eColorSchemePart
        Public Property TextColorSchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property CornerDiameter As Integer
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property BorderTopWidth As Integer
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTop As eStyleBorderType
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment
    End Class

    ' The application-wide colour scheme; kept only.
    Public Class StyleManager
        Inherits Component

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ManagerColorTint As Color
        Public Property ManagerStyle As eStyle
        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters
    End Class

    ' Rounded-corner button outline; kept only.
    Public Class RoundRectangleShapeDescriptor
        Private ReadOnly _cornerSize As Integer

        Public Sub New(cornerSize As Integer)
            _cornerSize = cornerSize
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro.ColorTables

    ' Canvas and base colour of a Metro colour scheme; kept only.
    Public Structure MetroColorGeneratorParameters
        Private ReadOnly _canvasColor As Color
        Private ReadOnly _baseColor As Color

        Public Sub New(canvasColor As Color, baseColor As Color)
            _canvasColor = canvasColor
            _baseColor = baseColor
        End Sub
    End Structure

End Namespace
