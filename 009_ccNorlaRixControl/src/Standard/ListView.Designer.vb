Namespace Standard

    Partial Class ListView
        Inherits System.Windows.Forms.ListView

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'axListView
            '
            Me.FullRowSelect = True
            Me.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
            Me.View = System.Windows.Forms.View.Details
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
