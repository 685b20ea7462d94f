Namespace My
    ''' <summary>
    ''' Shared state of the DotNetBar controls: the ribbon style and tint last set through
    ''' DCControlEvents, and the highlighter that frames a focused read-only field.
    ''' </summary>
    Friend Module DCControlMaster
        Friend mRibbonStyle As DevComponents.DotNetBar.eStyle
        Friend mColorTint As System.Drawing.Color

        Private mHighlighter As DevComponents.DotNetBar.Validator.Highlighter
        Public ReadOnly Property Highlighter() As DevComponents.DotNetBar.Validator.Highlighter
            Get
                If mHighlighter Is Nothing Then mHighlighter = New DevComponents.DotNetBar.Validator.Highlighter
                Return mHighlighter
            End Get
        End Property

        Public Sub SetReadOnlyHighlight(ByVal Control As System.Windows.Forms.Control)
            Highlighter.SetHighlightColor(Control, DevComponents.DotNetBar.Validator.eHighlightColor.Blue)
        End Sub
    End Module
End Namespace
