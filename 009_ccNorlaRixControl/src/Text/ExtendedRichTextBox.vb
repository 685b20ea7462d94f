Imports System.Drawing.Printing

Namespace Text
''' <summary>
''' The RichTextBox of RtfText: it sets one font attribute (bold, italic, underline, name, size)
''' of the selection and keeps the others, and prints, previews and sets up the page of its text.
''' </summary>
Public Class ExtendedRichTextBox
    Inherits System.Windows.Forms.RichTextBox

    Private WithEvents Document As New PrintDocument
    Private PrintLines As String()
    Private PrintLine As Integer

    Public Sub SetSelectionBold(ByVal Value As Boolean)
        SetSelectionStyle(FontStyle.Bold, Value)
    End Sub

    Public Sub SetSelectionItalic(ByVal Value As Boolean)
        SetSelectionStyle(FontStyle.Italic, Value)
    End Sub

    Public Sub SetSelectionUnderlined(ByVal Value As Boolean)
        SetSelectionStyle(FontStyle.Underline, Value)
    End Sub

    Public Sub SetSelectionFont(ByVal FontName As String)
        Dim Font As Font = If(SelectionFont, Me.Font)
        SelectionFont = New Font(FontName, Font.Size, Font.Style)
    End Sub

    Public Sub SetSelectionSize(ByVal Size As Integer)
        Dim Font As Font = If(SelectionFont, Me.Font)
        SelectionFont = New Font(Font.FontFamily, Size, Font.Style)
    End Sub

    Private Sub SetSelectionStyle(ByVal Style As FontStyle, ByVal Value As Boolean)
        Dim Font As Font = If(SelectionFont, Me.Font)
        If Value Then
            SelectionFont = New Font(Font, Font.Style Or Style)
        Else
            SelectionFont = New Font(Font, Font.Style And Not Style)
        End If
    End Sub

    ''' <summary>
    ''' Finds Text from Start and selects the hit, as the Windows RichTextBox does; Mono's Find only
    ''' returns the index.
    ''' </summary>
    Public Shadows Function Find(ByVal Text As String, ByVal Start As Integer, ByVal Options As System.Windows.Forms.RichTextBoxFinds) As Integer
        Dim Index As Integer = MyBase.Find(Text, Start, Options)
        If Index >= 0 Then [Select](Index, Text.Length)
        Return Index
    End Function

    ''' <summary>
    ''' In an emptied box the font at the caret is the box's font, as on Windows; Mono's getter
    ''' throws there.
    ''' </summary>
    Public Shadows Property SelectionFont As Font
        Get
            Try
                Return MyBase.SelectionFont
            Catch ex As NullReferenceException
                Return Font
            End Try
        End Get
        Set(ByVal Value As Font)
            MyBase.SelectionFont = Value
        End Set
    End Property

    Public Sub Print()
        Using Dialog As New System.Windows.Forms.PrintDialog With {.Document = Document, .UseEXDialog = True}
            If Dialog.ShowDialog(FindForm) = System.Windows.Forms.DialogResult.OK Then Document.Print()
        End Using
    End Sub

    Public Sub Preview()
        Using Dialog As New System.Windows.Forms.PrintPreviewDialog With {.Document = Document}
            Dialog.ShowDialog(FindForm)
        End Using
    End Sub

    Public Sub PageSetup()
        Using Dialog As New System.Windows.Forms.PageSetupDialog With {.Document = Document}
            Dialog.ShowDialog(FindForm)
        End Using
    End Sub

    Private Sub Document_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles Document.BeginPrint
        PrintLines = Lines
        PrintLine = 0
    End Sub

    ''' <summary>
    ''' Prints the text line by line in the box's font within the page margins.
    ''' </summary>
    Private Sub Document_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles Document.PrintPage
        Dim Y As Single = e.MarginBounds.Top
        Do While PrintLine < PrintLines.Length
            Dim Height As Single = e.Graphics.MeasureString(PrintLines(PrintLine) & " ", Font, e.MarginBounds.Width).Height
            If Y + Height > e.MarginBounds.Bottom AndAlso Y > e.MarginBounds.Top Then Exit Do
            e.Graphics.DrawString(PrintLines(PrintLine), Font, Brushes.Black, New RectangleF(e.MarginBounds.Left, Y, e.MarginBounds.Width, Height))
            Y += Height
            PrintLine += 1
        Loop
        e.HasMorePages = PrintLine < PrintLines.Length
    End Sub
End Class
End Namespace
