' Stand-in for DevComponents DotNetBar (commercial, not served): DateTimeInput, a date box on a
' Windows Forms Control. It holds its own date (up to 9999-12-31, past what Windows Forms'
' DateTimePicker takes), shows and takes it as "yyyy-MM-dd" text, and has a drop-down button
' that raises ButtonDropDownClick and then, unless cancelled, opens a MonthCalendar.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Namespace DevComponents.Editors.DateTimeAdv

    ' The drop-down button of a DateTimeInput.
    Public Class InputButtonSettings
        Private ReadOnly _button As Control
        Private _visible As Boolean

        Friend Sub New(button As Control)
            _button = button
        End Sub

        Public Property Shortcut As eShortcut

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                _button.Visible = value
            End Set
        End Property
    End Class

    ' Settings of the pop-up calendar. CalendarDimensions and TodayButtonVisible are applied to
    ' the Windows Forms MonthCalendar shown; the rest are kept only.
    Public Class MonthCalendarAdv
        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public ReadOnly Property CommandsBackgroundStyle As New ElementStyle()
        Public ReadOnly Property NavigationBackgroundStyle As New ElementStyle()
        Public Property CalendarDimensions As New Size(1, 1)
        Public Property ClearButtonVisible As Boolean
        Public Property TodayButtonVisible As Boolean
        Public Property DisplayMonth As Date
    End Class

    Public Class DateTimeInput
        Inherits Control
        Implements ISupportInitialize

        Private Const DateFormat As String = "yyyy-MM-dd"
        Private ReadOnly _box As New TextBox()
        Private ReadOnly _button As New Button()
        Private _value As Date = Date.Today
        Private _popup As ToolStripDropDown
        Private _calendar As System.Windows.Forms.MonthCalendar

        ' Raised when the drop-down button (or its shortcut) is used, before the calendar opens;
        ' setting Cancel keeps it closed.
        Public Event ButtonDropDownClick As CancelEventHandler

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public ReadOnly Property ButtonDropDown As InputButtonSettings
        Public ReadOnly Property MonthCalendar As New MonthCalendarAdv()
        Public Property Style As eDotNetBarStyle
        Public Property MaxDate As Date = New Date(9999, 12, 31)

        Public Sub New()
            _button.Width = 20
            _button.Dock = DockStyle.Right
            _button.Visible = False
            _box.Dock = DockStyle.Fill
            _box.Text = Text
            Controls.Add(_box)
            Controls.Add(_button)
            ButtonDropDown = New InputButtonSettings(_button)
            AddHandler _button.Click, Sub(sender, e) DropDownClicked()
            AddHandler _button.Paint, AddressOf Button_Paint
            AddHandler _box.KeyDown, AddressOf Box_KeyDown
            AddHandler _box.Validating, AddressOf Box_Validating
        End Sub

        Public Property Value As Date
            Get
                Return _value
            End Get
            Set(value As Date)
                _value = value
                _box.Text = Text
            End Set
        End Property

        ' The date as "yyyy-MM-dd"; setting a "yyyy-MM-dd" string sets the date (other text is
        ' ignored).
        Public Overrides Property Text As String
            Get
                Return _value.ToString(DateFormat, CultureInfo.InvariantCulture)
            End Get
            Set(value As String)
                Dim d As Date
                If Date.TryParseExact(value, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Me.Value = d
            End Set
        End Property

        Public Property IsPopupCalendarOpen As Boolean
            Get
                Return _popup IsNot Nothing AndAlso _popup.Visible
            End Get
            Set(value As Boolean)
                If value = IsPopupCalendarOpen Then Return
                If value Then ShowCalendar() Else _popup.Close()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub DropDownClicked()
            Dim e As New CancelEventArgs()
            RaiseEvent ButtonDropDownClick(Me, e)
            If Not e.Cancel Then ShowCalendar()
        End Sub

        Private Sub ShowCalendar()
            If _popup Is Nothing Then
                _calendar = New System.Windows.Forms.MonthCalendar()
                _calendar.MaxSelectionCount = 1
                AddHandler _calendar.DateSelected, Sub(sender, e)
                                                       Value = e.Start
                                                       _popup.Close()
                                                   End Sub
                _popup = New ToolStripDropDown()
                _popup.Padding = Padding.Empty
                _popup.Items.Add(New ToolStripControlHost(_calendar) With {.Margin = Padding.Empty, .Padding = Padding.Empty})
            End If
            _calendar.CalendarDimensions = MonthCalendar.CalendarDimensions
            _calendar.ShowToday = MonthCalendar.TodayButtonVisible
            If MaxDate < _calendar.MaxDate Then _calendar.MaxDate = MaxDate
            ' The calendar cannot show a date past its own range, so it opens on the nearest one.
            Dim shown = _value
            If shown > _calendar.MaxDate Then shown = _calendar.MaxDate
            If shown < _calendar.MinDate Then shown = _calendar.MinDate
            _calendar.SetDate(shown)
            _popup.Show(Me, New Point(0, Height))
        End Sub

        ' A small down arrow on the drop-down button.
        Private Sub Button_Paint(sender As Object, e As PaintEventArgs)
            Dim cx = _button.Width \ 2
            Dim cy = _button.Height \ 2
            Dim arrow = {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 2)}
            e.Graphics.FillPolygon(If(_button.Enabled, SystemBrushes.ControlText, SystemBrushes.GrayText), arrow)
        End Sub

        Private Sub Box_KeyDown(sender As Object, e As KeyEventArgs)
            If ButtonDropDown.Visible AndAlso ButtonDropDown.Shortcut = eShortcut.AltDown AndAlso e.KeyData = (Keys.Alt Or Keys.Down) Then
                e.Handled = True
                DropDownClicked()
            End If
        End Sub

        ' Typed text becomes the date when it is a "yyyy-MM-dd" date up to MaxDate; otherwise the
        ' box shows the date again.
        Private Sub Box_Validating(sender As Object, e As CancelEventArgs)
            Dim d As Date
            If Date.TryParseExact(_box.Text, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) AndAlso d <= MaxDate Then
                Value = d
            Else
                _box.Text = Text
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _popup IsNot Nothing Then _popup.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
