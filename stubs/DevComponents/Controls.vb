' Stand-in for DevComponents DotNetBar, written for this code base: the single controls, each a
' WinForms control with the extra members the code uses (ButtonX is a Button, LabelX a Label,
' PanelEx a Panel, TextBoxX a TextBox, ComboBoxEx a ComboBox, CheckBoxX a CheckBox, ...).
' Style, ColorTable and LicenseKey properties are only stored.
Imports System.Drawing.Drawing2D

Namespace DevComponents.DotNetBar

    Friend Module Painting
        ''' <summary>The colour of a colour-scheme part, from the system colours.</summary>
        Friend Function SchemeColor(ByVal Part As eColorSchemePart) As Color
            Select Case Part
                Case eColorSchemePart.BarBackground, eColorSchemePart.PanelBackground : Return SystemColors.Control
                Case eColorSchemePart.BarBackground2, eColorSchemePart.PanelBackground2 : Return SystemColors.ControlLight
                Case eColorSchemePart.BarDockedBorder, eColorSchemePart.PanelBorder, eColorSchemePart.TabBorder : Return SystemColors.ControlDark
                Case eColorSchemePart.PanelText : Return SystemColors.ControlText
                Case Else : Return Color.Empty
            End Select
        End Function

        Friend Function Resolve(ByVal c As ColorEx) As Color
            If Not c.Color.IsEmpty Then Return c.Color
            Return SchemeColor(c.ColorSchemePart)
        End Function

        ''' <summary>Fills the back colour(s) and draws the solid borders of an element style.</summary>
        Friend Sub PaintStyle(ByVal g As Graphics, ByVal r As Rectangle, ByVal s As ElementStyle)
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            If Not s.BackColor.IsEmpty Then
                If s.BackColor2.IsEmpty Then
                    Using b As New SolidBrush(s.BackColor)
                        g.FillRectangle(b, r)
                    End Using
                Else
                    Using b As New LinearGradientBrush(r, s.BackColor, s.BackColor2, CSng(s.BackColorGradientAngle))
                        g.FillRectangle(b, r)
                    End Using
                End If
            End If
            If s.BackgroundImage IsNot Nothing Then g.DrawImage(s.BackgroundImage, r.Location)
            Line(g, s.BorderTop, s.BorderTopWidth, If(s.BorderTopColor.IsEmpty, s.BorderColor, s.BorderTopColor), r.Left, r.Top, r.Right - 1, r.Top)
            Line(g, s.BorderLeft, s.BorderLeftWidth, If(s.BorderLeftColor.IsEmpty, s.BorderColor, s.BorderLeftColor), r.Left, r.Top, r.Left, r.Bottom - 1)
            Line(g, s.BorderRight, s.BorderRightWidth, s.BorderColor, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1)
            Line(g, s.BorderBottom, s.BorderBottomWidth, If(s.BorderBottomColor.IsEmpty, s.BorderColor, s.BorderBottomColor), r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1)
        End Sub

        Private Sub Line(ByVal g As Graphics, ByVal Type As eStyleBorderType, ByVal Width As Integer, ByVal c As Color, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
            If Type = eStyleBorderType.None OrElse Width <= 0 Then Return
            If c.IsEmpty Then c = SystemColors.ControlDark
            Using p As New Pen(c, Width)
                If Type = eStyleBorderType.Dash Then p.DashStyle = DashStyle.Dash
                If Type = eStyleBorderType.Dot Then p.DashStyle = DashStyle.Dot
                g.DrawLine(p, x1, y1, x2, y2)
            End Using
        End Sub

        Friend Function Align(ByVal a As StringAlignment, ByVal Near As TextFormatFlags, ByVal Center As TextFormatFlags, ByVal Far As TextFormatFlags) As TextFormatFlags
            Select Case a
                Case StringAlignment.Center : Return Center
                Case StringAlignment.Far : Return Far
                Case Else : Return Near
            End Select
        End Function
    End Module

    ''' <summary>A button: Image and HoverImage, Checked, markup text shown plain, and sub-items as a
    ''' drop-down menu.</summary>
    Public Class ButtonX
        Inherits Button

        Private mRawText As String = ""
        Private mImage As Image
        Private mChecked As Boolean
        Private mHover As Boolean
        Private mTooltip As String = ""
        Private mTextAlignment As eButtonTextAlignment
        Private mImagePosition As eImagePosition
        Private ReadOnly mMenuItem As New ButtonItem()

        Public Event CheckedChanged As EventHandler

        Public Sub New()
            TextImageRelation = TextImageRelation.ImageBeforeText
            UseVisualStyleBackColor = False
        End Sub

        Public Property AutoCheckOnClick As Boolean
        Public Property ColorTable As eButtonColor
        Public Property HoverImage As Image
        Public Property ImageTextSpacing As Integer
        Public Property Style As eDotNetBarStyle
        Public Property EnableMarkup As Boolean = True

        ''' <summary>The items of the drop-down menu.</summary>
        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return mMenuItem.SubItems
            End Get
        End Property

        ''' <summary>The text with its markup; the button shows it as plain text.</summary>
        Public Shadows Property Text As String
            Get
                If Markup.Strip(mRawText) <> MyBase.Text Then Return MyBase.Text
                Return mRawText
            End Get
            Set(ByVal value As String)
                mRawText = If(value, "")
                MyBase.Text = Markup.Strip(mRawText)
            End Set
        End Property

        Public Shadows Property Image As Image
            Get
                Return mImage
            End Get
            Set(ByVal value As Image)
                mImage = value
                ShowImage()
            End Set
        End Property

        Private Sub ShowImage()
            MyBase.Image = If(mHover AndAlso HoverImage IsNot Nothing, HoverImage, mImage)
        End Sub

        Public Property ImagePosition As eImagePosition
            Get
                Return mImagePosition
            End Get
            Set(ByVal value As eImagePosition)
                mImagePosition = value
                TextImageRelation = ImageRelation(value)
            End Set
        End Property

        Public Property TextAlignment As eButtonTextAlignment
            Get
                Return mTextAlignment
            End Get
            Set(ByVal value As eButtonTextAlignment)
                mTextAlignment = value
                Select Case value
                    Case eButtonTextAlignment.Left : TextAlign = ContentAlignment.MiddleLeft : ImageAlign = ContentAlignment.MiddleLeft
                    Case eButtonTextAlignment.Right : TextAlign = ContentAlignment.MiddleRight : ImageAlign = ContentAlignment.MiddleRight
                    Case Else : TextAlign = ContentAlignment.MiddleCenter : ImageAlign = ContentAlignment.MiddleCenter
                End Select
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return mTooltip
            End Get
            Set(ByVal value As String)
                mTooltip = If(value, "")
                Tips.SetToolTip(Me, If(mTooltip = "", Nothing, Markup.Strip(mTooltip)))
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return mChecked
            End Get
            Set(ByVal value As Boolean)
                If mChecked = value Then Return
                mChecked = value
                Invalidate()
                OnCheckedChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overridable Sub OnCheckedChanged(ByVal e As EventArgs)
            RaiseEvent CheckedChanged(Me, e)
        End Sub

        Public Property Expanded As Boolean
            Get
                Return mMenuItem.Expanded
            End Get
            Set(ByVal value As Boolean)
                If value Then mMenuItem.PopupBelow(Me) Else mMenuItem.ClosePopup()
            End Set
        End Property

        ''' <summary>Checks on click and opens the sub-items, if any.</summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            If AutoCheckOnClick Then Checked = Not Checked
            MyBase.OnClick(e)
            If mMenuItem.HasVisibleSubItems() Then mMenuItem.PopupBelow(Me)
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            mHover = True
            ShowImage()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            mHover = False
            ShowImage()
            MyBase.OnMouseLeave(e)
        End Sub

        ''' <summary>A checked button shows a frame in the highlight colour.</summary>
        Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
            MyBase.OnPaint(pevent)
            If mChecked Then
                Using p As New Pen(SystemColors.Highlight, 2)
                    pevent.Graphics.DrawRectangle(p, 1, 1, Width - 3, Height - 3)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>A label: markup text shown as plain text, image beside the text, style borders.</summary>
    Public Class LabelX
        Inherits Label

        Private mRawText As String = ""
        Private mImage As Image
        Private mTextAlignment As StringAlignment = StringAlignment.Near
        Private mTextLineAlignment As StringAlignment = StringAlignment.Center
        Private mWordWrap As Boolean

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle
        Public Property ImageTextSpacing As Integer
        Public Property EnableMarkup As Boolean = True
        Public Property ImagePosition As eImagePosition

        ''' <summary>The text with its markup; the label shows it as plain text.</summary>
        Public Shadows Property Text As String
            Get
                If Markup.Strip(mRawText) <> MyBase.Text Then Return MyBase.Text
                Return mRawText
            End Get
            Set(ByVal value As String)
                mRawText = If(value, "")
                MyBase.Text = Markup.Strip(mRawText)
                Invalidate()
            End Set
        End Property

        Public Shadows Property Image As Image
            Get
                Return mImage
            End Get
            Set(ByVal value As Image)
                mImage = value
                Invalidate()
            End Set
        End Property

        Public Property TextAlignment As StringAlignment
            Get
                Return mTextAlignment
            End Get
            Set(ByVal value As StringAlignment)
                mTextAlignment = value
                Invalidate()
            End Set
        End Property

        Public Property TextLineAlignment As StringAlignment
            Get
                Return mTextLineAlignment
            End Get
            Set(ByVal value As StringAlignment)
                mTextLineAlignment = value
                Invalidate()
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                Return mWordWrap
            End Get
            Set(ByVal value As Boolean)
                mWordWrap = value
                Invalidate()
            End Set
        End Property

        Public Property PaddingLeft As Integer
            Get
                Return Padding.Left
            End Get
            Set(ByVal value As Integer)
                Padding = New Padding(value, Padding.Top, Padding.Right, Padding.Bottom)
            End Set
        End Property

        Public Property PaddingRight As Integer
            Get
                Return Padding.Right
            End Get
            Set(ByVal value As Integer)
                Padding = New Padding(Padding.Left, Padding.Top, value, Padding.Bottom)
            End Set
        End Property

        Public Property PaddingTop As Integer
            Get
                Return Padding.Top
            End Get
            Set(ByVal value As Integer)
                Padding = New Padding(Padding.Left, value, Padding.Right, Padding.Bottom)
            End Set
        End Property

        Public Property PaddingBottom As Integer
            Get
                Return Padding.Bottom
            End Get
            Set(ByVal value As Integer)
                Padding = New Padding(Padding.Left, Padding.Top, Padding.Right, value)
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            PaintStyle(e.Graphics, ClientRectangle, BackgroundStyle)
            Dim r As Rectangle = ClientRectangle
            r = New Rectangle(r.Left + Padding.Left, r.Top + Padding.Top, r.Width - Padding.Horizontal, r.Height - Padding.Vertical)
            If mImage IsNot Nothing Then
                Dim y As Integer = r.Top
                If mTextLineAlignment = StringAlignment.Center Then y = r.Top + (r.Height - mImage.Height) \ 2
                If mTextLineAlignment = StringAlignment.Far Then y = r.Bottom - mImage.Height
                e.Graphics.DrawImage(mImage, r.Left, y, mImage.Width, mImage.Height)
                Dim Shift As Integer = mImage.Width + Math.Max(ImageTextSpacing, 2)
                r = New Rectangle(r.Left + Shift, r.Top, r.Width - Shift, r.Height)
            End If
            Dim Flags As TextFormatFlags = Align(mTextAlignment, TextFormatFlags.Left, TextFormatFlags.HorizontalCenter, TextFormatFlags.Right) Or
                Align(mTextLineAlignment, TextFormatFlags.Top, TextFormatFlags.VerticalCenter, TextFormatFlags.Bottom) Or TextFormatFlags.NoPrefix
            If mWordWrap Then Flags = Flags Or TextFormatFlags.WordBreak Else Flags = Flags Or TextFormatFlags.EndEllipsis
            Dim c As Color = If(Enabled, If(BackgroundStyle.TextColor.IsEmpty, ForeColor, BackgroundStyle.TextColor), SystemColors.GrayText)
            TextRenderer.DrawText(e.Graphics, MyBase.Text, Font, r, c, Flags)
        End Sub
    End Class

    ''' <summary>A panel that paints its Style (colours, border) and its Text.</summary>
    Public Class PanelEx
        Inherits Panel

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public ReadOnly Property Style As New ItemStyle
        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r As Rectangle = ClientRectangle
            Dim c1 As Color = Resolve(Style.BackColor1)
            Dim c2 As Color = Resolve(Style.BackColor2)
            If Not c1.IsEmpty AndAlso r.Width > 0 AndAlso r.Height > 0 Then
                Using b As New LinearGradientBrush(r, c1, If(c2.IsEmpty, c1, c2), CSng(Style.GradientAngle))
                    e.Graphics.FillRectangle(b, r)
                End Using
            End If
            If Style.Border <> eBorderType.None Then
                Dim bc As Color = Resolve(Style.BorderColor)
                ControlPaint.DrawBorder(e.Graphics, r, If(bc.IsEmpty, SystemColors.ControlDark, bc), ButtonBorderStyle.Solid)
            End If
            If MyBase.Text <> "" Then
                Dim tr As New Rectangle(r.Left + Style.MarginLeft + 2, r.Top, r.Width - Style.MarginLeft - 4, r.Height)
                Dim fc As Color = Resolve(Style.ForeColor)
                Dim Flags As TextFormatFlags = Align(Style.Alignment, TextFormatFlags.Left, TextFormatFlags.HorizontalCenter, TextFormatFlags.Right) Or
                    TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
                TextRenderer.DrawText(e.Graphics, Markup.Strip(MyBase.Text), Font, tr, If(fc.IsEmpty, ForeColor, fc), Flags)
            End If
        End Sub
    End Class

    ''' <summary>Colour and item localisation: the shared LocalizeString event can replace a text.</summary>
    Public Class LocalizationKeys
        Public Shared Event LocalizeString(ByVal sender As Object, ByVal e As LocalizeEventArgs)

        ''' <summary>The text for a key: what a LocalizeString handler gives, else the default.</summary>
        Friend Shared Function Localize(ByVal Key As String, ByVal DefaultValue As String) As String
            Dim e As New LocalizeEventArgs(Key, DefaultValue)
            RaiseEvent LocalizeString(Nothing, e)
            If e.Handled Then Return e.LocalizedValue
            Return DefaultValue
        End Function
    End Class

    Public Class LocalizeEventArgs
        Inherits EventArgs
        Public Handled As Boolean
        Public Key As String
        Public LocalizedValue As String
        Public Sub New(ByVal Key As String, ByVal LocalizedValue As String)
            Me.Key = Key
            Me.LocalizedValue = LocalizedValue
        End Sub
    End Class

    ''' <summary>A value range of a RangeSlider.</summary>
    Public Class RangeValue
        Public Property Min As Integer
        Public Property Max As Integer
        Public Sub New()
        End Sub
        Public Sub New(ByVal Min As Integer, ByVal Max As Integer)
            Me.Min = Min
            Me.Max = Max
        End Sub
    End Class

    ''' <summary>A button that opens a colour dialog; SelectedColor shows as a bar on its image.</summary>
    Public Class ColorPickerButton
        Inherits ButtonX

        Private mColor As Color

        Public Event SelectedColorChanged As EventHandler

        Public Property SelectedColorImageRectangle As Rectangle
        Public Property DisplayMoreColors As Boolean = True

        Public Property SelectedColor As Color
            Get
                Return mColor
            End Get
            Set(ByVal value As Color)
                mColor = value
                Invalidate()
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using d As New ColorDialog()
                d.Color = mColor
                If d.ShowDialog(FindForm()) = DialogResult.OK Then SelectedColor = d.Color
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
            MyBase.OnPaint(pevent)
            If mColor.IsEmpty OrElse SelectedColorImageRectangle.IsEmpty OrElse MyBase.Image Is Nothing Then Return
            Dim r As Rectangle = SelectedColorImageRectangle
            Dim x As Integer = If(TextAlign = ContentAlignment.MiddleLeft, Padding.Left + 3, (Width - MyBase.Image.Width) \ 2)
            Dim y As Integer = (Height - MyBase.Image.Height) \ 2
            Using b As New SolidBrush(mColor)
                pevent.Graphics.FillRectangle(b, x + r.X, y + r.Y, r.Width, r.Height)
            End Using
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>A circle that fills with Value out of Maximum.</summary>
    Public Class CircularProgress
        Inherits Control

        Private mValue As Integer
        Private mMaximum As Integer = 100

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            Size = New Size(32, 32)
        End Sub

        Public Property Minimum As Integer
        Public Property IsRunning As Boolean

        Public Property Maximum As Integer
            Get
                Return mMaximum
            End Get
            Set(ByVal value As Integer)
                mMaximum = value
                Invalidate()
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return mValue
            End Get
            Set(ByVal value As Integer)
                mValue = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim d As Integer = Math.Min(Width, Height) - 4
            If d <= 0 Then Return
            Dim r As New Rectangle((Width - d) \ 2, (Height - d) \ 2, d, d)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using p As New Pen(SystemColors.ControlLight, 3)
                e.Graphics.DrawEllipse(p, r)
            End Using
            Dim Span As Integer = mMaximum - Minimum
            If Span > 0 AndAlso mValue > Minimum Then
                Using p As New Pen(SystemColors.Highlight, 3)
                    e.Graphics.DrawArc(p, r, -90, CSng(360.0 * Math.Min(mValue - Minimum, Span) / Span))
                End Using
            End If
        End Sub
    End Class

    ''' <summary>The grey WatermarkText of a text box, shown while the box is blank (IsBlank) and not focused.</summary>
    Friend Class Watermark
        Inherits Label

        Private ReadOnly Box As TextBoxBase
        Private ReadOnly IsBlank As Func(Of Boolean)

        Public Sub New(ByVal Box As TextBoxBase, ByVal IsBlank As Func(Of Boolean))
            Me.Box = Box
            Me.IsBlank = IsBlank
            ForeColor = SystemColors.GrayText
            BackColor = Color.Transparent
            AutoSize = False
            Dock = DockStyle.Fill
            Visible = False
            AddHandler Click, Sub() Box.Focus()
            AddHandler Box.TextChanged, Sub() ShowOrHide()
            AddHandler Box.GotFocus, Sub() ShowOrHide()
            AddHandler Box.LostFocus, Sub() ShowOrHide()
            Box.Controls.Add(Me)
        End Sub

        Public Sub ShowOrHide()
            Visible = Text <> "" AndAlso IsBlank() AndAlso Not Box.Focused
            Font = Box.Font
        End Sub
    End Class

    ''' <summary>A text box: WatermarkText shows grey while the box is empty and not focused.</summary>
    Public Class TextBoxX
        Inherits TextBox

        Private ReadOnly mWatermark As Watermark

        Public Sub New()
            mWatermark = New Watermark(Me, Function() TextLength = 0)
        End Sub

        Public ReadOnly Property Border As New ElementStyle
        Public Property Style As eDotNetBarStyle
        Public Property FocusHighlightEnabled As Boolean

        Public Property WatermarkText As String
            Get
                Return mWatermark.Text
            End Get
            Set(ByVal value As String)
                mWatermark.Text = value
                mWatermark.ShowOrHide()
            End Set
        End Property

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            If mWatermark IsNot Nothing Then mWatermark.BackColor = BackColor
        End Sub
    End Class

    ''' <summary>A combo box; WatermarkText is stored.</summary>
    Public Class ComboBoxEx
        Inherits ComboBox

        Public Property Style As eDotNetBarStyle
        Public Property WatermarkText As String = ""
        Public Property FocusHighlightEnabled As Boolean
    End Class

    ''' <summary>A check box; as RadioButton style, checking it unchecks its radio-style siblings.</summary>
    Public Class CheckBoxX
        Inherits CheckBox

        Public Property Style As eDotNetBarStyle
        Public Property CheckBoxStyle As eCheckBoxStyle
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property TextColor As Color

        Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
            If Checked AndAlso CheckBoxStyle = eCheckBoxStyle.RadioButton AndAlso Parent IsNot Nothing Then
                For Each c As System.Windows.Forms.Control In Parent.Controls
                    Dim x As CheckBoxX = TryCast(c, CheckBoxX)
                    If x IsNot Nothing AndAlso x IsNot Me AndAlso x.CheckBoxStyle = eCheckBoxStyle.RadioButton Then x.Checked = False
                Next
            End If
            MyBase.OnCheckedChanged(e)
        End Sub

        ''' <summary>A radio-style box is not unchecked by a click on it.</summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            If CheckBoxStyle = eCheckBoxStyle.RadioButton AndAlso Checked AndAlso AutoCheck Then
                AutoCheck = False
                MyBase.OnClick(e)
                AutoCheck = True
                Return
            End If
            MyBase.OnClick(e)
        End Sub
    End Class

    ''' <summary>A masked text box with a watermark and a background style.</summary>
    Public Class MaskedTextBoxAdv
        Inherits MaskedTextBox

        Private ReadOnly mWatermark As Watermark

        Public Sub New()
            mWatermark = New Watermark(Me, Function() Not MaskCompleted AndAlso TextLength = 0)
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle

        Public Property WatermarkText As String
            Get
                Return mWatermark.Text
            End Get
            Set(ByVal value As String)
                mWatermark.Text = value
                mWatermark.ShowOrHide()
            End Set
        End Property
    End Class

    ''' <summary>A data grid view.</summary>
    Public Class DataGridViewX
        Inherits DataGridView

        Public Property SelectAllSignVisible As Boolean = True
    End Class

    ''' <summary>A slider with two thumbs choosing a range between Minimum and Maximum.</summary>
    Public Class RangeSlider
        Inherits System.Windows.Forms.Control

        Private mValue As New RangeValue(0, 100)
        Private mMinimum As Integer
        Private mMaximum As Integer = 100
        Private mDrag As Integer = -1

        Public Event ValueChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
            Size = New Size(150, 30)
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle
        Public Property RangeButtonSize As New Size(9, 15)
        Public Property RangeLineHeight As Integer = 4
        Public Property RangeTooltipFormat As String = "{0}-{1}"
        Public Property RangeValueColor As Color = SystemColors.Highlight
        Public Property TicksPosition As eTicksPosition
        Public Property TicksVisible As Boolean = True
        Private Const TicksStep As Integer = 10

        Public Property Minimum As Integer
            Get
                Return mMinimum
            End Get
            Set(ByVal value As Integer)
                mMinimum = value
                Invalidate()
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return mMaximum
            End Get
            Set(ByVal value As Integer)
                mMaximum = value
                Invalidate()
            End Set
        End Property

        Public Property Value As RangeValue
            Get
                Return mValue
            End Get
            Set(ByVal value As RangeValue)
                mValue = If(value, New RangeValue(mMinimum, mMaximum))
                Invalidate()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private ReadOnly Property Track As Rectangle
            Get
                Dim w As Integer = RangeButtonSize.Width
                Return New Rectangle(w \ 2 + 1, Height \ 2 - RangeLineHeight \ 2, Math.Max(Width - w - 2, 1), Math.Max(RangeLineHeight, 1))
            End Get
        End Property

        Private Function XOf(ByVal v As Integer) As Integer
            Dim t As Rectangle = Track
            Dim Span As Integer = Math.Max(mMaximum - mMinimum, 1)
            Return t.Left + CInt(CLng(t.Width) * (Math.Min(Math.Max(v, mMinimum), mMaximum) - mMinimum) / Span)
        End Function

        Private Function ValueAt(ByVal x As Integer) As Integer
            Dim t As Rectangle = Track
            Dim v As Integer = mMinimum + CInt((x - t.Left) * CDbl(mMaximum - mMinimum) / t.Width)
            Return Math.Min(Math.Max(v, mMinimum), mMaximum)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim t As Rectangle = Track
            e.Graphics.FillRectangle(SystemBrushes.ControlDark, t)
            Using b As New SolidBrush(RangeValueColor)
                e.Graphics.FillRectangle(b, XOf(mValue.Min), t.Top, XOf(mValue.Max) - XOf(mValue.Min), t.Height)
            End Using
            If TicksVisible AndAlso TicksStep > 0 Then
                For v As Integer = mMinimum To mMaximum Step TicksStep
                    If TicksPosition <> eTicksPosition.Bottom Then e.Graphics.DrawLine(SystemPens.ControlDark, XOf(v), t.Top - 8, XOf(v), t.Top - 5)
                    If TicksPosition <> eTicksPosition.Top Then e.Graphics.DrawLine(SystemPens.ControlDark, XOf(v), t.Bottom + 5, XOf(v), t.Bottom + 8)
                Next
            End If
            For Each v As Integer In {mValue.Min, mValue.Max}
                Dim r As New Rectangle(XOf(v) - RangeButtonSize.Width \ 2, Height \ 2 - RangeButtonSize.Height \ 2, RangeButtonSize.Width, RangeButtonSize.Height)
                ControlPaint.DrawButton(e.Graphics, r, If(Enabled, ButtonState.Normal, ButtonState.Inactive))
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            mDrag = If(Math.Abs(e.X - XOf(mValue.Min)) <= Math.Abs(e.X - XOf(mValue.Max)), 0, 1)
            MoveThumb(e.X)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If mDrag >= 0 Then MoveThumb(e.X)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            mDrag = -1
        End Sub

        Private Sub MoveThumb(ByVal x As Integer)
            Dim v As Integer = ValueAt(x)
            Dim n As New RangeValue(mValue.Min, mValue.Max)
            If mDrag = 0 Then n.Min = Math.Min(v, mValue.Max) Else n.Max = Math.Max(v, mValue.Min)
            If n.Min = mValue.Min AndAlso n.Max = mValue.Max Then Return
            Value = n
            Tips.SetToolTip(Me, String.Format(RangeTooltipFormat, n.Min, n.Max))
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Validator

    ''' <summary>Marks controls with a coloured frame drawn on their parent; None removes it.</summary>
    Public Class Highlighter
        Inherits Component

        Private ReadOnly Colors As New Dictionary(Of Control, eHighlightColor)

        Public Sub SetHighlightColor(ByVal Control As Control, ByVal Color As eHighlightColor)
            If Color = eHighlightColor.None Then Colors.Remove(Control) Else Colors(Control) = Color
            If Control.Parent IsNot Nothing Then
                RemoveHandler Control.Parent.Paint, AddressOf Parent_Paint
                AddHandler Control.Parent.Paint, AddressOf Parent_Paint
                Control.Parent.Invalidate(Rectangle.Inflate(Control.Bounds, 3, 3))
            End If
        End Sub

        Private Sub Parent_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            For Each k In Colors
                If k.Key.Parent Is sender AndAlso k.Key.Visible Then
                    Dim c As Color = Color.SteelBlue
                    Select Case k.Value
                        Case eHighlightColor.Red : c = Color.Red
                        Case eHighlightColor.Green : c = Color.Green
                        Case eHighlightColor.Orange : c = Color.Orange
                    End Select
                    Using p As New Pen(c, 2)
                        e.Graphics.DrawRectangle(p, Rectangle.Inflate(k.Key.Bounds, 1, 1))
                    End Using
                End If
            Next
        End Sub
    End Class

End Namespace
