' Radial menu control that offers gender choices, with captions set per language by Fill and an
' optional "other" item that can be shown or hidden from the designer's Advanced category.
Imports System.Drawing.Printing
Imports System.Windows.Forms.VisualStyles
Imports DevComponents.DotNetBar
Imports System.ComponentModel

Namespace cc.NorlaRix.Control

    Public Class GenderSelector
        Inherits RadialMenu
        Private mIsIncludeOther As Boolean

        Private HomeImage As Image
        Private HomeSymbol As String
        Private IsHomeImageDone As Boolean

        Public Sub New()

            MyBase.New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.

        End Sub

        Public Overloads Sub Fill()
            ' Each caption is passed to [To].Language as three strings, with the same argument
            ' order for every item.
            bMale.Text = [To].Language("Mann", "maschio", "male")
            bFemale.Text = [To].Language("Frau", "femmina", "woman")
            bOther.Text = [To].Language("anderes", "altro", "other")
        End Sub

        Public Overloads Sub Quit()
            ' DotNetBar's RadialMenu has no Fill or Quit; Quit releases the control.
            Dispose()
        End Sub

        <Browsable(True), System.ComponentModel.Category("Advanced")> Public Property IsIncludeOther() As Boolean
            Get
                Return mIsIncludeOther
            End Get
            Set(ByVal value As Boolean)
                ' The field and bOther's visibility are kept in step, so the getter reports the
                ' last value set.
                mIsIncludeOther = value
                bOther.Visible = value
            End Set
        End Property

        Public Overloads Sub Open()

        End Sub

        Public Overloads Sub Close()
            ' Close raises the base menu-closed handling directly, with empty event arguments.
            MyBase.OnMenuClosed(New EventArgs)
        End Sub
    End Class
End Namespace
