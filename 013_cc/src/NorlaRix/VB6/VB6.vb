' Exposes a static, VB6-style printing surface in which every member forwards to one shared engine
' object. The engine is created on first use by the Printing function and held as Object, so each
' forwarded call is resolved late, at run time. Cursor, margin and text-measuring members read or
' write the engine's state directly. NoScaleSetting and PrintQ are kept as separate copies that
' are exchanged with the engine only around SetPrinter and ChoosePrinter.
Namespace NorlaRix.VB6
    Public Class VB6
#Region "Printing"
        ''' <summary>
        ''' This is a copy of the engine's setting, not a forwarder: assigning it has no effect on
        ''' the engine until the next SetPrinter or ChoosePrinter call pushes it across.
        ''' </summary>
        Public Shared NoScaleSetting As Boolean

        Public Shared PrintQ As Integer

        ''' <summary>
        ''' Declared without a return type, so the engine's printer object comes back typed as
        ''' Object.
        ''' </summary>
        Public Shared Function Printer()
            Return Printing.VB6Printer
        End Function

        ''' <summary>
        ''' Text has no declared type, so it is taken as Object and handed to the engine unchanged,
        ''' whatever value the caller passes.
        ''' </summary>
        Public Shared Sub Print(Text)
            Printing.Printx(Text)
        End Sub

        Public Shared Sub DP(Form As Object, Text As String, xPosize As Object, yPosize As Object, Attr As String, Size As Single, Optional ForeColor As Long = 0, Optional NewLine As Boolean = False)
            Printing.DP(Form, Text, xPosize, yPosize, Attr, Size, ForeColor, NewLine)
        End Sub

        ''' <summary>
        ''' mLeftMargin and LeftMargin forward to two distinct engine members, so setting one here
        ''' does not change the other.
        ''' </summary>
        Public Shared Property mLeftMargin As Single
            Get
                Return Printing.mLeftMargin
            End Get
            Set(value As Single)
                Printing.mLeftMargin = value
            End Set
        End Property

        Public Shared Property X As Single
            Get
                Return Printing.X
            End Get
            Set(value As Single)
                Printing.X = value
            End Set
        End Property

        Public Shared Property Y As Single
            Get
                Return Printing.Y
            End Get
            Set(value As Single)
                Printing.Y = value
            End Set
        End Property

        Public Shared Property CurrentX As Single
            Get
                Return Printing.CurrentX
            End Get
            Set(value As Single)
                Printing.CurrentX = value
            End Set
        End Property

        Public Shared Property CurrentY As Single
            Get
                Return Printing.CurrentY
            End Get
            Set(value As Single)
                Printing.CurrentY = value
            End Set
        End Property

        Public Shared Property LeftMargin As Single
            Get
                Return Printing.LeftMargin
            End Get
            Set(value As Single)
                Printing.LeftMargin = value
            End Set
        End Property

        Public Shared Sub P(Text As String, xPosize As Object, yPosize As Object, Attr As String, Size As Single, Optional ForeColor As Long = 0, Optional NewLine As Boolean = False)
            Printing.P(Text, xPosize, yPosize, Attr, Size, ForeColor, NewLine)
        End Sub

        Public Shared Sub pLine(x1 As Single, y1 As Single, x2 As Single, y2 As Single, Color As Long, BlF As String)
            Printing.pLine(x1, y1, x2, y2, Color, BlF)
        End Sub

        Public Shared Sub Escape(Text As String, xPosize As Object, yPosize As Object, Attr As String, Size As Single, NewLine As Boolean)
            Printing.Escape(Text, xPosize, yPosize, Attr, Size, NewLine)
        End Sub

        Public Shared Sub PrintTextBlock(t As String, Width As Integer, xPosize As Object, yPosize As Object, Attr As String, Size As Single, NewLine As Boolean, Optional mTop As Single = 0, Optional BottonOF As Single = 0, Optional Backcolor As Long = 0)
            Printing.PrintTextBlock(t, Width, xPosize, yPosize, Attr, Size, NewLine, mTop, BottonOF, Backcolor)
        End Sub

        ''' <summary>
        ''' Pushes the local NoScaleSetting and PrintQ into the engine before selecting the device,
        ''' then reads both back afterwards. Any value the engine changes while choosing a printer
        ''' is therefore reflected in the shared fields. An omitted DeviceName is passed on as an
        ''' empty string.
        ''' </summary>
        Public Shared Sub SetPrinter(Optional DeviceName As String = "")
            Printing.NoScaleSetting = NoScaleSetting
            Printing.PrintQ = PrintQ

            Printing.SetPrinter(DeviceName)

            NoScaleSetting = Printing.NoScaleSetting
            PrintQ = Printing.PrintQ
        End Sub

        ''' <summary>
        ''' Follows the same push, call and read-back sequence as SetPrinter. The result is captured
        ''' first so that the fields are refreshed before it is returned.
        ''' </summary>
        Public Shared Function ChoosePrinter(hWnd As Long) As Boolean
            Printing.NoScaleSetting = NoScaleSetting
            Printing.PrintQ = PrintQ

            Dim R As Boolean
            R = Printing.ChoosePrinter(hWnd)

            NoScaleSetting = Printing.NoScaleSetting
            PrintQ = Printing.PrintQ

            Return R
        End Function

        ''' <summary>
        ''' Parameterised read-only properties let callers write TextWidth(s) as in VB6. Measurement
        ''' uses whatever font and printer state the engine holds at the time of the call.
        ''' </summary>
        Public Shared ReadOnly Property TextWidth(Text As String) As Single
            Get
                Return Printing.TextWidth(Text)
            End Get
        End Property

        Public Shared ReadOnly Property TextHeight(Text As String) As Single
            Get
                Return Printing.TextHeight(Text)
            End Get
        End Property
#End Region
    End Class

    Friend Module SharedMembers
        Private mPrinting As Object

        ''' <summary>
        ''' Creates the engine on the first call and returns that same instance afterwards, so every
        ''' member of the VB6 class shares one cursor, margin and printer state.
        ''' </summary>
        Friend Function Printing() As Object
            If mPrinting Is Nothing Then mPrinting = New PrintEngine
            Return mPrinting
        End Function
    End Module
End Namespace
