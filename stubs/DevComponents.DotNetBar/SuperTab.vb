' Stand-in for DevComponents DotNetBar (commercial, not served): SuperTabControl, a tab strip
' drawn on a Windows Forms Control that shows the panel attached to the selected tab; clicking a
' tab selects it.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ' An item of a strip: a tab, or a box of the tab strip's control box.
    Public Class BaseItem
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property GlobalItem As Boolean
        Public ReadOnly Property SubItems As New List(Of BaseItem)()
    End Class

    ' A tab; AttachedControl is the panel shown while the tab is selected.
    Public Class SuperTabItem
        Inherits BaseItem

        Public Property AttachedControl As Control
    End Class

    ' The close and menu boxes of a tab strip; kept only, not drawn.
    Public Class SuperTabControlBox
        Inherits BaseItem

        Public ReadOnly Property CloseBox As New BaseItem()
        Public ReadOnly Property MenuBox As New BaseItem()
    End Class

    ' The panel of one tab.
    Public Class SuperTabControlPanel
        Inherits Panel

        Public Property TabItem As SuperTabItem
    End Class

    Public Class SuperTabControl
        Inherits Control
        Implements ISupportInitialize

        Private Const StripHeight As Integer = 28
        Private _selectedTabIndex As Integer
        Private _initializing As Boolean
        Private _tabFont As Font
        Private _selectedTabFont As Font

        Public ReadOnly Property ControlBox As New SuperTabControlBox()
        Public ReadOnly Property Tabs As New List(Of BaseItem)()
        ''' <summary>
        ''' Kept only: tabs cannot be dragged to a new place here, unlike DotNetBar, where this
        ''' setting lets the user reorder tabs by dragging them.
        ''' </summary>
        Public Property ReorderTabsEnabled As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property TabFont As Font
            Get
                Return If(_tabFont, Font)
            End Get
            Set(value As Font)
                _tabFont = value
                Invalidate()
            End Set
        End Property

        Public Property SelectedTabFont As Font
            Get
                Return If(_selectedTabFont, TabFont)
            End Get
            Set(value As Font)
                _selectedTabFont = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Setting the index here raises no change events, unlike DotNetBar's SelectedTabChanging
        ''' and SelectedTabChanged. An index past the last tab hides every attached panel.
        ''' </summary>
        Public Property SelectedTabIndex As Integer
            Get
                Return _selectedTabIndex
            End Get
            Set(value As Integer)
                _selectedTabIndex = value
                If Not _initializing Then ShowSelectedTab()
            End Set
        End Property

        ' The panels are laid out below the tab strip.
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Return New Rectangle(0, StripHeight, Width, Math.Max(0, Height - StripHeight))
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            ShowSelectedTab()
        End Sub

        Private Sub ShowSelectedTab()
            For i = 0 To Tabs.Count - 1
                Dim tab = TryCast(Tabs(i), SuperTabItem)
                If tab IsNot Nothing AndAlso tab.AttachedControl IsNot Nothing Then
                    tab.AttachedControl.Visible = (i = _selectedTabIndex)
                End If
            Next
            Invalidate()
        End Sub

        Private Function TabBounds() As List(Of Rectangle)
            Dim result As New List(Of Rectangle)()
            Dim x = 2
            For i = 0 To Tabs.Count - 1
                Dim f = If(i = _selectedTabIndex, SelectedTabFont, TabFont)
                Dim w = TextRenderer.MeasureText(Tabs(i).Text, f).Width + 24
                result.Add(New Rectangle(x, 3, w, StripHeight - 3))
                x += w + 2
            Next
            Return result
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.FillRectangle(SystemBrushes.Control, 0, 0, Width, StripHeight)
            g.DrawLine(SystemPens.ControlDark, 0, StripHeight - 1, Width, StripHeight - 1)
            Dim bounds = TabBounds()
            For i = 0 To bounds.Count - 1
                Dim r = bounds(i)
                Dim selected = (i = _selectedTabIndex)
                g.FillRectangle(If(selected, SystemBrushes.Window, SystemBrushes.ControlLight), r)
                g.DrawLine(SystemPens.ControlDark, r.Left, r.Bottom, r.Left, r.Top)
                g.DrawLine(SystemPens.ControlDark, r.Left, r.Top, r.Right, r.Top)
                g.DrawLine(SystemPens.ControlDark, r.Right, r.Top, r.Right, r.Bottom)
                TextRenderer.DrawText(g, Tabs(i).Text, If(selected, SelectedTabFont, TabFont), r, SystemColors.ControlText,
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            Next
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim bounds = TabBounds()
            For i = 0 To bounds.Count - 1
                If bounds(i).Contains(e.Location) Then
                    SelectedTabIndex = i
                    Return
                End If
            Next
        End Sub
    End Class

End Namespace
