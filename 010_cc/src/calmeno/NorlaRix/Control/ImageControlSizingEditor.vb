' Shows a compression slider next to three labels for compression, image size and file size. The
' quality value is stored as the width of the slider's range, Max minus Min. SetData fills that
' range from code, and an OnSet flag stops this from raising AfterValueChange, so the event only
' follows slider changes made outside SetData. SetResizingText formats the labels from that
' factor. Resize lays the labels out from the right edge, and Paint draws the caption.
Namespace cc.NorlaRix.Control
''' <summary>
''' Ermöglicht die Bestimmung des ImageResizing über die Compressionsate
''' </summary>
Public Class ImageControlSizingEditor
    Public Shared DefaultText As String = [To].Language("Qualität", "Qualità", "Quality")

    ''' <summary>
    ''' Fügt den Standarttext in den Slider ein
    ''' </summary>
    Public Sub Fill()
        SliderCompression.Text = "  " & DefaultText
        Clear()
    End Sub

    ''' <summary>
    ''' Setzt die Textfelder zurück
    ''' </summary>
    Public Sub Clear()
        lbCompress.Text = String.Empty
        lbKB.Text = String.Empty
        lbSize.Text = String.Empty
        Dim RangeValue As New DevComponents.DotNetBar.RangeValue
        RangeValue.Min = 0
        RangeValue.Max = 100
        Me.SliderCompression.Value = RangeValue
    End Sub

    ''' <summary>
    ''' True only while SetData runs, so that ValueChanged fired by the programmatic update is not
    ''' passed on as AfterValueChange.
    ''' </summary>
    Dim OnSet As Boolean

    ''' <summary>
    ''' Setzt den aktuellen Datenstand
    ''' </summary>
    Public Sub SetData(ByVal Value As Integer)
        OnSet = True
        Dim RangeValue As New DevComponents.DotNetBar.RangeValue
        RangeValue.Min = 0
        RangeValue.Max = Value
        SliderCompression.Value = RangeValue
        OnSet = False
    End Sub

    ''' <summary>
    ''' Bestimmt den CompressionFactor im Slider
    ''' </summary>
    Public ReadOnly Property CompressionFactor() As Integer
        Get
            ' For example, SetData(75) sets the range to 0..75, so the factor is 75, while Clear
            ' sets 0..100, so the factor is 100.
            Return Me.SliderCompression.Value.Max - SliderCompression.Value.Min
        End Get
    End Property

    ''' <summary>
    ''' Zeigt Compression, Bildgrösse und Dateigrösse in den Textfeldern an.
    ''' </summary>
    Friend Sub SetResizingText(ByVal Size As System.Drawing.Size, ByVal LengthText As String)
        ' A full range of 100 shows a dash instead of "100%"; a factor of 80 shows "80%".
        If CompressionFactor = 100 Then
            lbCompress.Text = "-"
        Else
            lbCompress.Text = CompressionFactor & "%"
        End If

        Me.SliderCompression.RangeTooltipFormat = DefaultText & " " & lbCompress.Text
        lbSize.Text = Size.Width & " x " & Size.Height
        ' "1024 x 768" has 10 characters and is kept as it is, while "1920 x 1080" has 11 and
        ' becomes "1920x1080".
        If lbSize.Text.Length > 10 Then lbSize.Text = lbSize.Text.Replace(" ", String.Empty)
        lbKB.Text = LengthText
    End Sub

    Public Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs)

    Private Sub SliderCompression_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SliderCompression.ValueChanged
        If OnSet Then Exit Sub
        RaiseEvent AfterValueChange(Me, e)
    End Sub

    Private Sub ImageControlSizingEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Each label is placed one pixel left of the one before it, so this order matters, and the
        ' slider takes all the width left of lbCompress.
        lbKB.Left = Me.ClientSize.Width - lbKB.Width - 1
        lbSize.Left = lbKB.Left - lbSize.Width - 1
        lbCompress.Left = lbSize.Left - lbCompress.Width - 1
        SliderCompression.Width = lbCompress.Left - 1
    End Sub


    Private Sub SliderCompression_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SliderCompression.Paint
        Dim grY As New SolidBrush(Color.Gray)
        Dim formatP As New StringFormat()
        formatP.Alignment = StringAlignment.Center
        formatP.LineAlignment = StringAlignment.Far
        Dim Rec As Rectangle = SliderCompression.ClientRectangle
        ' Together these raise the bottom edge by two pixels, so the caption, aligned to the
        ' bottom, sits just above the slider's lower border.
        Rec.Y -= 1
        Rec.Height -= 1
        e.Graphics.DrawString(DefaultText, Me.Font, grY, Rec, formatP)
        formatP.Dispose()
        grY.Dispose()
    End Sub
End Class
End Namespace
