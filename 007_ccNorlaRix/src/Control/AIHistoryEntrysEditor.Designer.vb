Namespace Control
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AIHistoryEntrysEditor

    Private Sub InitializeComponent()
        CType(ToolBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        '
        'FirstColumn
        '
        FirstColumn.Width.AutoSize = True
        FirstColumn.Width.AutoSizeMinHeader = True
        FirstColumn.Width.Relative = 100
        '
        'BackgroundStyle
        '
        BackgroundStyle.Class = "TreeBorderKey"
        BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'AIHistoryEntrysEditor
        '
        IsHideToolbar = True
        IsSortEnabled = False
        CType(ToolBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub

End Class
End Namespace
