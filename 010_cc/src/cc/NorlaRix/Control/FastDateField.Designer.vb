Namespace cc.NorlaRix.Control
Partial Class FastDateField
    Inherits DateField

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fastDateField
        '
        Me.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ButtonDropDown.Visible = True
        Me.ButtonFreeText.Checked = True
        Me.ButtonFreeText.Visible = True
        Me.FreeTextEntryMode = True
        Me.InputHorizontalAlignment = DevComponents.Editors.eHorizontalAlignment.Center
        '
        'fastDateField.MonthCalendar
        '
        Me.MonthCalendar.AnnuallyMarkedDates = New Date(-1) {}
        '
        'fastDateField.MonthCalendar.BackgroundStyle
        '
        Me.MonthCalendar.BackgroundStyle.BackColor = System.Drawing.SystemColors.Window
        Me.MonthCalendar.BackgroundStyle.Class = ""
        Me.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'fastDateField.MonthCalendar.CommandsBackgroundStyle
        '
        Me.MonthCalendar.CommandsBackgroundStyle.Class = ""
        Me.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MonthCalendar.DisplayMonth = New Date(2011, 10, 1, 0, 0, 0, 0)
        Me.MonthCalendar.FirstDayOfWeek = System.DayOfWeek.Monday
        Me.MonthCalendar.MarkedDates = New Date(-1) {}
        Me.MonthCalendar.MonthlyMarkedDates = New Date(-1) {}
        '
        'fastDateField.MonthCalendar.NavigationBackgroundStyle
        '
        Me.MonthCalendar.NavigationBackgroundStyle.Class = ""
        Me.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MonthCalendar.WeeklyMarkedDays = New System.DayOfWeek(-1) {}
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
