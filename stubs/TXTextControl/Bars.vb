' Stand-in for TX Text Control, written for this code base: the button bar, ruler and status bar
' that 014_ccNorlaRix shows beside a TextControl, as small WinForms controls.
Imports System.Drawing.Drawing2D

Namespace TXTextControl

    ''' <summary>Bold, italic, underline, alignment and bullets for the selection of the TextControl
    ''' whose ButtonBar it is.</summary>
    Public Class ButtonBar
        Inherits ToolStrip

        Private mTextControl As TextControl
        Private ReadOnly bBold, bItalic, bUnderline, bLeft, bCenter, bRight, bBullets As ToolStripButton

        Public Sub New()
            MyBase.New()
            GripStyle = ToolStripGripStyle.Hidden
            bBold = AddButton("B", FontStyle.Bold, Sub() ToggleStyle(FontStyle.Bold))
            bItalic = AddButton("I", FontStyle.Italic, Sub() ToggleStyle(FontStyle.Italic))
            bUnderline = AddButton("U", FontStyle.Underline, Sub() ToggleStyle(FontStyle.Underline))
            Items.Add(New ToolStripSeparator)
            bLeft = AddButton("Left", FontStyle.Regular, Sub() mTextControl.SelectionAlignment = HorizontalAlignment.Left)
            bCenter = AddButton("Center", FontStyle.Regular, Sub() mTextControl.SelectionAlignment = HorizontalAlignment.Center)
            bRight = AddButton("Right", FontStyle.Regular, Sub() mTextControl.SelectionAlignment = HorizontalAlignment.Right)
            Items.Add(New ToolStripSeparator)
            bBullets = AddButton("Bullets", FontStyle.Regular, Sub() mTextControl.SelectionBullet = Not mTextControl.SelectionBullet)
        End Sub

        Friend Property TextControl As TextControl
            Get
                Return mTextControl
            End Get
            Set(ByVal value As TextControl)
                mTextControl = value
                ShowSelection()
            End Set
        End Property

        Private Function AddButton(ByVal Text As String, ByVal Style As FontStyle, ByVal Action As Action) As ToolStripButton
            Dim Button As New ToolStripButton(Text) With {.Font = New Font(Font, Style), .Name = "b" & Text}
            AddHandler Button.Click, Sub()
                                         If mTextControl Is Nothing Then Exit Sub
                                         Action()
                                         mTextControl.Modified = True
                                         ShowSelection()
                                         mTextControl.Focus()
                                     End Sub
            Items.Add(Button)
            Return Button
        End Function

        Private Sub ToggleStyle(ByVal Style As FontStyle)
            Dim Current As Font = If(mTextControl.SelectionFont, mTextControl.Font)
            mTextControl.SelectionFont = New Font(Current, Current.Style Xor Style)
        End Sub

        Friend Sub ShowSelection()
            If mTextControl Is Nothing Then Exit Sub
            Dim Current As Font = If(mTextControl.SelectionFont, mTextControl.Font)
            bBold.Checked = Current.Bold
            bItalic.Checked = Current.Italic
            bUnderline.Checked = Current.Underline
            Try
                bLeft.Checked = mTextControl.SelectionAlignment = HorizontalAlignment.Left
                bCenter.Checked = mTextControl.SelectionAlignment = HorizontalAlignment.Center
                bRight.Checked = mTextControl.SelectionAlignment = HorizontalAlignment.Right
                bBullets.Checked = mTextControl.SelectionBullet
            Catch ex As NullReferenceException
                ' Mono's RichTextBox has no paragraph at the caret while it is being made or right
                ' after text was put in at the end: the paragraph buttons stay as they are.
            End Try
        End Sub
    End Class

    ''' <summary>A centimetre scale along its longer side.</summary>
    Public Class RulerBar
        Inherits Control

        Public Sub New()
            DoubleBuffered = True
            BackColor = SystemColors.Window
            Size = New Size(200, 24)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim Horizontal As Boolean = Width >= Height
            Dim Length As Integer = If(Horizontal, Width, Height), Depth As Integer = If(Horizontal, Height, Width)
            Dim PerCm As Single = If(Horizontal, e.Graphics.DpiX, e.Graphics.DpiY) / 2.54F
            Dim Quarter As Integer = 0
            Do While Quarter * PerCm / 4 < Length
                Dim At As Single = Quarter * PerCm / 4
                Dim Tick As Single = If(Quarter Mod 4 = 0, Depth / 2.0F, If(Quarter Mod 2 = 0, Depth / 3.0F, Depth / 5.0F))
                If Horizontal Then
                    e.Graphics.DrawLine(SystemPens.ControlDark, At, Depth - Tick, At, Depth)
                Else
                    e.Graphics.DrawLine(SystemPens.ControlDark, Depth - Tick, At, Depth, At)
                End If
                If Quarter Mod 4 = 0 AndAlso Quarter > 0 AndAlso Horizontal Then
                    e.Graphics.DrawString(CStr(Quarter \ 4), Font, SystemBrushes.ControlText, At + 1, 0)
                End If
                Quarter += 1
            Loop
        End Sub
    End Class

    ''' <summary>Shows the line and column of the caret of the TextControl whose StatusBar it is.</summary>
    Public Class StatusBar
        Inherits StatusStrip

        Private ReadOnly lbPosition As New ToolStripStatusLabel With {.Name = "lbPosition"}

        Public Sub New()
            SizingGrip = False
            Items.Add(lbPosition)
        End Sub

        Friend Sub ShowPosition(ByVal Position As InputPosition)
            lbPosition.Text = String.Format("Ln {0}, Col {1}", Position.Line, Position.Column)
        End Sub
    End Class

End Namespace
