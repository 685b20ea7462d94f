Namespace cc.NorlaRix.Control

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class TabStrip
        Inherits DevComponents.DotNetBar.SuperTabStrip

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Component Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Component Designer
        'It can be modified using the Component Designer.
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            SuspendLayout()
            '
            'TabPanel
            '
            BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            ControlBox.CloseBox.Name = ""
            ControlBox.MenuBox.Name = ""
            ControlBox.Name = ""
            ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlBox.MenuBox, Me.ControlBox.CloseBox})
            IsTabsOnTheRight = False
            Name = "TabPanel"
            ReorderTabsEnabled = False
            Size = New System.Drawing.Size(240, 240)
            TabStyle = DevComponents.DotNetBar.eSuperTabStyle.OfficeMobile2014
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
            ResumeLayout(False)

        End Sub

    End Class
End Namespace
