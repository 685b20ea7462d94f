Imports System.Drawing.Printing

Namespace NorlaRix.VB6
    ''' <summary>
    ''' The engine behind VB6: a printer in the way of VB6's Printer object, on System.Drawing.Printing.
    ''' Text, lines and blocks are put on the current page at CurrentX/CurrentY, in millimetres (in the
    ''' device's own units with NoScaleSetting: hundredths of an inch on a printer, pixels on a form);
    ''' EndDoc sends the pages to Document's printer, NewPage starts the next one. Millimetres are
    ''' turned into the device's units here, since libgdiplus (Mono) places text without the page unit. A position given as Nothing or "" keeps the current one. Attr holds
    ''' letters: B bold, I italic, U underline, S strikeout, R right-aligned at x, C centred at x.
    ''' Colours are VB6 colours (&amp;HBBGGRR).
    ''' </summary>
    Public Class PrintEngine

        ''' <summary>
        ''' The printer, its page settings and print controller.
        ''' </summary>
        Public ReadOnly Document As New PrintDocument
        Public NoScaleSetting As Boolean
        ''' <summary>
        ''' The print quality as VB6 gives it: -1 draft, -2 low, -3 medium, -4 high, 0 the printer's.
        ''' </summary>
        Public PrintQ As Integer
        Public FontName As String = "Arial"
        Public FontSize As Single = 10
        ''' <summary>
        ''' Where the next text goes.
        ''' </summary>
        Public CurrentX, CurrentY As Single
        ''' <summary>
        ''' Where the last text, line or block began.
        ''' </summary>
        Public X, Y As Single
        ''' <summary>
        ''' Where a new line begins.
        ''' </summary>
        Public LeftMargin As Single
        ''' <summary>
        ''' Moves everything drawn to the right, e.g. to make up for a printer's offset.
        ''' </summary>
        Public mLeftMargin As Single

        Private Pages As New List(Of List(Of Action(Of Graphics, Single))) From {New List(Of Action(Of Graphics, Single))}
        Private CurrentFont As New Font("Arial", 10)

        Public Sub New()
            AddHandler Document.PrintPage, AddressOf Document_PrintPage
        End Sub

        ''' <summary>
        ''' The engine is its own printer, as VB6's Printer object.
        ''' </summary>
        Public ReadOnly Property VB6Printer As PrintEngine
            Get
                Return Me
            End Get
        End Property

        Public Sub Printx(Text As Object)
            P(CStr(Text), Nothing, Nothing, "", 0, 0, True)
        End Sub

        Public Sub P(Text As String, xPosize As Object, yPosize As Object, Attr As String, Size As Single, Optional ForeColor As Long = 0, Optional NewLine As Boolean = False)
            DP(Nothing, Text, xPosize, yPosize, Attr, Size, ForeColor, NewLine)
        End Sub

        ''' <summary>
        ''' Prints on Form when it is a control (a form or a picture), else on the page.
        ''' </summary>
        Public Sub DP(Form As Object, Text As String, xPosize As Object, yPosize As Object, Attr As String, Size As Single, Optional ForeColor As Long = 0, Optional NewLine As Boolean = False)
            Dim TextFont As Font = NewFont(Attr, Size)
            Dim Measured As SizeF = Measure(Text, TextFont, 0)
            Dim Px As Single = Position(xPosize, CurrentX), Py As Single = Position(yPosize, CurrentY)
            If Attr IsNot Nothing AndAlso Attr.ToUpper.Contains("R") Then Px -= Measured.Width
            If Attr IsNot Nothing AndAlso Attr.ToUpper.Contains("C") Then Px -= Measured.Width / 2
            Dim Left As Single = Px + mLeftMargin
            Put(Form, Sub(g, k)
                          Using Brush As New SolidBrush(ColorTranslator.FromOle(CInt(ForeColor)))
                              g.DrawString(Text, TextFont, Brush, Left * k, Py * k)
                          End Using
                      End Sub)
            Moved(Px, Py, Px + Measured.Width, Measured.Height, NewLine)
        End Sub

        Public Sub Escape(Text As String, xPosize As Object, yPosize As Object, Attr As String, Size As Single, NewLine As Boolean)
            P(Text, xPosize, yPosize, Attr, Size, 0, NewLine)
        End Sub

        ''' <summary>
        ''' As VB6's Line (x1, y1)-(x2, y2), Color, BlF: "" a line, "B" a box, "BF" a filled box.
        ''' </summary>
        Public Sub pLine(x1 As Single, y1 As Single, x2 As Single, y2 As Single, Color As Long, BlF As String)
            Dim Shift As Single = mLeftMargin
            Dim Box As String = If(BlF, "").ToUpper
            Put(Nothing, Sub(g, k)
                             Dim LineColor As Color = ColorTranslator.FromOle(CInt(Color))
                             Dim Area As New RectangleF((Math.Min(x1, x2) + Shift) * k, Math.Min(y1, y2) * k, Math.Abs(x2 - x1) * k, Math.Abs(y2 - y1) * k)
                             If Box.Contains("F") Then
                                 Using Brush As New SolidBrush(LineColor)
                                     g.FillRectangle(Brush, Area)
                                 End Using
                             ElseIf Box.Contains("B") Then
                                 Using Pen As New Pen(LineColor, 0)
                                     g.DrawRectangle(Pen, Area.X, Area.Y, Area.Width, Area.Height)
                                 End Using
                             Else
                                 Using Pen As New Pen(LineColor, 0)
                                     g.DrawLine(Pen, (x1 + Shift) * k, y1 * k, (x2 + Shift) * k, y2 * k)
                                 End Using
                             End If
                         End Sub)
            X = x1 : Y = y1
            CurrentX = x2 : CurrentY = y2
        End Sub

        ''' <summary>
        ''' Prints t wrapped into Width, mTop below y and with BottonOF below it; a Backcolor other than
        ''' 0 (black) fills the block first.
        ''' </summary>
        Public Sub PrintTextBlock(t As String, Width As Integer, xPosize As Object, yPosize As Object, Attr As String, Size As Single, NewLine As Boolean, Optional mTop As Single = 0, Optional BottonOF As Single = 0, Optional Backcolor As Long = 0)
            Dim TextFont As Font = NewFont(Attr, Size)
            Dim Measured As SizeF = Measure(t, TextFont, Width)
            Dim Px As Single = Position(xPosize, CurrentX), Py As Single = Position(yPosize, CurrentY)
            Dim Block As New RectangleF(Px + mLeftMargin, Py, Width, mTop + Measured.Height + BottonOF)
            Put(Nothing, Sub(g, k)
                             If Backcolor <> 0 Then
                                 Using Brush As New SolidBrush(ColorTranslator.FromOle(CInt(Backcolor)))
                                     g.FillRectangle(Brush, Block.X * k, Block.Y * k, Block.Width * k, Block.Height * k)
                                 End Using
                             End If
                             g.DrawString(t, TextFont, Brushes.Black, New RectangleF(Block.X * k, (Block.Y + mTop) * k, Width * k, Measured.Height * k))
                         End Sub)
            Moved(Px, Py, Px + Width, Block.Height, NewLine)
        End Sub

        Public Sub SetPrinter(Optional DeviceName As String = "")
            If DeviceName > "" Then Document.PrinterSettings.PrinterName = DeviceName
            SetQuality()
        End Sub

        ''' <summary>
        ''' The print dialog, owned by the window hWnd; True when a printer was chosen.
        ''' </summary>
        Public Function ChoosePrinter(hWnd As Long) As Boolean
            Using Dialog As New PrintDialog With {.Document = Document, .UseEXDialog = True}
                If Dialog.ShowDialog(System.Windows.Forms.Control.FromHandle(New IntPtr(hWnd))) <> DialogResult.OK Then Return False
            End Using
            SetQuality()
            Return True
        End Function

        Public Function TextWidth(Text As String) As Single
            Return Measure(Text, CurrentFont, 0).Width
        End Function

        Public Function TextHeight(Text As String) As Single
            Return Measure(Text, CurrentFont, 0).Height
        End Function

        Public Sub NewPage()
            Pages.Add(New List(Of Action(Of Graphics, Single)))
            CurrentX = LeftMargin : CurrentY = 0
        End Sub

        ''' <summary>
        ''' Prints the pages and starts a new document.
        ''' </summary>
        Public Sub EndDoc()
            PageIndex = 0
            Try
                Document.Print()
            Finally
                Pages = New List(Of List(Of Action(Of Graphics, Single))) From {New List(Of Action(Of Graphics, Single))}
                CurrentX = LeftMargin : CurrentY = 0
            End Try
        End Sub

        Private PageIndex As Integer
        Private Sub Document_PrintPage(sender As Object, e As PrintPageEventArgs)
            ' A printer's page unit is the hundredth of an inch.
            For Each Draw In Pages(PageIndex)
                Draw(e.Graphics, If(NoScaleSetting, 1, 100 / 25.4F))
            Next
            PageIndex += 1
            e.HasMorePages = PageIndex < Pages.Count
        End Sub

        Private Sub SetQuality()
            If PrintQ = 0 Then Exit Sub
            For Each Resolution As PrinterResolution In Document.PrinterSettings.PrinterResolutions
                If Resolution.Kind = CType(PrintQ, PrinterResolutionKind) Then Document.DefaultPageSettings.PrinterResolution = Resolution
            Next
        End Sub

        ''' <summary>
        ''' Draws at once on a form, in pixels, or keeps the drawing for the current page.
        ''' </summary>
        Private Sub Put(Form As Object, Draw As Action(Of Graphics, Single))
            If TypeOf Form Is System.Windows.Forms.Control Then
                Using g As Graphics = CType(Form, System.Windows.Forms.Control).CreateGraphics
                    Draw(g, If(NoScaleSetting, 1, g.DpiX / 25.4F))
                End Using
            Else
                Pages(Pages.Count - 1).Add(Draw)
            End If
        End Sub

        Private Sub Moved(Px As Single, Py As Single, RightX As Single, Height As Single, NewLine As Boolean)
            X = Px : Y = Py
            If NewLine Then
                CurrentX = LeftMargin : CurrentY = Py + Height
            Else
                CurrentX = RightX : CurrentY = Py
            End If
        End Sub

        Private Function NewFont(Attr As String, Size As Single) As Font
            Dim Style As FontStyle = FontStyle.Regular
            Attr = If(Attr, "").ToUpper
            If Attr.Contains("B") Then Style = Style Or FontStyle.Bold
            If Attr.Contains("I") Then Style = Style Or FontStyle.Italic
            If Attr.Contains("U") Then Style = Style Or FontStyle.Underline
            If Attr.Contains("S") Then Style = Style Or FontStyle.Strikeout
            CurrentFont = New Font(FontName, If(Size > 0, Size, FontSize), Style)
            Return CurrentFont
        End Function

        ''' <summary>
        ''' Measured in pixels and turned into page units, since libgdiplus (Mono) measures in pixels
        ''' whatever the page unit.
        ''' </summary>
        Private Function Measure(Text As String, TextFont As Font, Width As Single) As SizeF
            Using Bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(Bmp)
                ' Millimetres, or the printer's hundredths of an inch with NoScaleSetting.
                Dim PerPixel As Single = If(NoScaleSetting, 100.0F, 25.4F) / g.DpiX
                Dim Size As SizeF
                If Width > 0 Then Size = g.MeasureString(Text, TextFont, New SizeF(Width / PerPixel, Single.MaxValue)) Else Size = g.MeasureString(Text, TextFont)
                Return New SizeF(Size.Width * PerPixel, Size.Height * PerPixel)
            End Using
        End Function

        Private Shared Function Position(Value As Object, Current As Single) As Single
            If Value Is Nothing OrElse TypeOf Value Is DBNull OrElse Not IsNumeric(Value) Then Return Current
            Return CSng(Value)
        End Function

    End Class
End Namespace
