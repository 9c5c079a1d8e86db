' Stand-in for DevComponents DotNetBar (commercial, not served): the form, button, label,
' check box, progress bar, group panel and text boxes that frmConv uses, each a Windows Forms
' control with the extra members frmConv's designer sets.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ' The form frmConv inherits; a plain Form.
    Public Class OfficeForm
        Inherits Form
    End Class

    ' A push button; colour table, shape, style and symbol are kept only.
    Public Class ButtonX
        Inherits Button

        Public Property ColorTable As eButtonColor
        Public Property Shape As RoundRectangleShapeDescriptor
        Public Property Style As eDotNetBarStyle
        Public Property Symbol As String = ""
        Public Property SymbolColor As Color
    End Class

    ' A label whose TextAlignment sets the horizontal placement of the text (vertically centred).
    Public Class LabelX
        Inherits Label

        Public ReadOnly Property BackgroundStyle As New ElementStyle()

        Public Sub New()
            TextAlign = ContentAlignment.MiddleLeft
        End Sub

        Public Property TextAlignment As StringAlignment
            Get
                Select Case TextAlign
                    Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                        Return StringAlignment.Center
                    Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                        Return StringAlignment.Far
                    Case Else
                        Return StringAlignment.Near
                End Select
            End Get
            Set(value As StringAlignment)
                Select Case value
                    Case StringAlignment.Center
                        TextAlign = ContentAlignment.MiddleCenter
                    Case StringAlignment.Far
                        TextAlign = ContentAlignment.MiddleRight
                    Case Else
                        TextAlign = ContentAlignment.MiddleLeft
                End Select
            End Set
        End Property
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    ' A check box. TextColor is the text colour (ForeColor). CheckValue is "Y" while checked and
    ' "N" while not; setting it to "Y" checks the box and any other value clears it.
    Public Class CheckBoxX
        Inherits CheckBox

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property Style As eDotNetBarStyle

        Public Property CheckValue As Object
            Get
                Return If(Checked, "Y", "N")
            End Get
            Set(value As Object)
                Checked = (CStr(value) = "Y")
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return ForeColor
            End Get
            Set(value As Color)
                ForeColor = value
            End Set
        End Property
    End Class

    ' A progress bar drawn here, so that its Text can be shown on the bar when TextVisible.
    Public Class ProgressBarX
        Inherits ProgressBar

        Private _textVisible As Boolean

        Public ReadOnly Property BackgroundStyle As New ElementStyle()

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property TextVisible As Boolean
            Get
                Return _textVisible
            End Get
            Set(value As Boolean)
                _textVisible = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            Dim r = ClientRectangle
            g.FillRectangle(SystemBrushes.Control, r)
            Dim filled As New Rectangle(r.X, r.Y, 0, r.Height)
            Dim span = Maximum - Minimum
            If span > 0 Then
                filled.Width = CInt(CLng(r.Width) * (Value - Minimum) \ span)
                g.FillRectangle(SystemBrushes.Highlight, filled)
            End If
            ControlPaint.DrawBorder(g, r, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            If _textVisible AndAlso Text <> "" Then
                Dim flags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
                ' The text is light over the filled part and dark over the rest.
                g.SetClip(filled)
                TextRenderer.DrawText(g, Text, Font, r, SystemColors.HighlightText, flags)
                g.SetClip(r)
                g.SetClip(filled, CombineMode.Exclude)
                TextRenderer.DrawText(g, Text, Font, r, SystemColors.ControlText, flags)
                g.ResetClip()
            End If
        End Sub
    End Class

    ' A panel grouping controls; disabling it greys its children. The style members are kept only.
    Public Class GroupPanel
        Inherits Panel

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property DisabledBackColor As Color
        Public ReadOnly Property Style As New ElementStyle()
        Public ReadOnly Property StyleMouseDown As New ElementStyle()
        Public ReadOnly Property StyleMouseOver As New ElementStyle()
    End Class

    ' A rich text box; BackgroundStyle is kept only.
    Public Class RichTextBoxEx
        Inherits RichTextBox

        Public ReadOnly Property BackgroundStyle As New ElementStyle()

        ' Plain text is written in the system's code page, as Windows does; Mono's own
        ' RichTextBox writes it as ASCII, which turns Korean text into "?".
        Public Overloads Sub SaveFile(path As String, fileType As RichTextBoxStreamType)
            If fileType = RichTextBoxStreamType.PlainText Then
                System.IO.File.WriteAllText(path, Text, System.Text.Encoding.Default)
            Else
                MyBase.SaveFile(path, fileType)
            End If
        End Sub
    End Class

    ' A text box that shows WatermarkText in grey while it is empty, and swallows the Enter key
    ' (which would beep in a single-line box) when PreventEnterBeep.
    Public Class TextBoxX
        Inherits TextBox

        Private Const WM_PAINT As Integer = &HF
        Private _watermarkText As String = ""

        Public ReadOnly Property Border As New ElementStyle()
        Public Property PreventEnterBeep As Boolean

        Public Property WatermarkText As String
            Get
                Return _watermarkText
            End Get
            Set(value As String)
                _watermarkText = If(value, "")
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If PreventEnterBeep AndAlso e.KeyChar = ControlChars.Cr Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg = WM_PAINT AndAlso TextLength = 0 AndAlso _watermarkText <> "" Then
                Using g = CreateGraphics()
                    TextRenderer.DrawText(g, _watermarkText, Font, ClientRectangle, SystemColors.GrayText,
                                          TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
                End Using
            End If
        End Sub
    End Class

End Namespace
