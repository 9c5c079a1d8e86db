' Stand-in for FarPoint Spread for Windows Forms (commercial, not served): the enumerations the
' program sets, each with only the members it uses.

Namespace FarPoint.Win

    Public Enum VisualStyles
        Auto
    End Enum

End Namespace

Namespace FarPoint.Win.Spread

    ' General puts numbers right and other values left; the others place every value.
    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
    End Enum

    Public Enum CellVerticalAlignment
        General
        Center
    End Enum

    Public Enum ButtonDrawModes
        CurrentCell
    End Enum

    ' Column headers without a label show the column number.
    Public Enum HeaderAutoText
        Numbers
    End Enum

    Public Enum OperationMode
        ExtendedSelect
    End Enum

    Public Enum ScrollBarPolicy
        Always
    End Enum

    Public Enum NonEmptyItemFlag
        Data
    End Enum

    Public Enum GridLineType
        Flat
    End Enum

    Public Enum TabStripButtonPolicy
        AsNeeded
    End Enum

End Namespace

Namespace FarPoint.Win.Spread.Model

    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum

    Public Enum SelectionPolicy
        MultiRange
    End Enum

    Public Enum SelectionUnit
        Row
    End Enum

End Namespace
