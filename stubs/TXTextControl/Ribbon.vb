' Stand-in for TX Text Control, written for this code base: the ribbon tab, group and toggle button
' types that 014_ccNorlaRix looks through, as a TabPage, a GroupBox and a CheckBox shown as a button.

Namespace TXTextControl.Windows.Forms.Ribbon

    ''' <summary>A tab page whose RibbonGroups are laid out side by side.</summary>
    Public Class RibbonTab
        Inherits TabPage

        Private ReadOnly Groups As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}

        Public Sub New()
            Controls.Add(Groups)
        End Sub

        Public ReadOnly Property RibbonGroups As System.Windows.Forms.Control.ControlCollection
            Get
                Return Groups.Controls
            End Get
        End Property
    End Class

    ''' <summary>A captioned group whose RibbonItems are laid out side by side.</summary>
    Public Class RibbonGroup
        Inherits GroupBox

        Private ReadOnly Items As New FlowLayoutPanel With {.Location = New Point(3, 16), .AutoSize = True,
            .AutoSizeMode = AutoSizeMode.GrowAndShrink, .WrapContents = False}

        Public Sub New()
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Controls.Add(Items)
        End Sub

        Public ReadOnly Property RibbonItems As System.Windows.Forms.Control.ControlCollection
            Get
                Return Items.Controls
            End Get
        End Property
    End Class

    Public Class RibbonToggleButton
        Inherits CheckBox

        Public Sub New()
            Appearance = Appearance.Button
            AutoSize = True
        End Sub
    End Class

End Namespace
