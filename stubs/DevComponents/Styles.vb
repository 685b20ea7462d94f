' Stand-in for DevComponents DotNetBar, written for this code base: style and colour-table classes.
' They only store what the code sets; the controls read a few of the values (back colours, text colour, font).
Namespace DevComponents.DotNetBar

    ''' <summary>Border, background, margin and text settings of a control or node; stored values.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ElementStyle
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BackColorGradientAngle As Integer
        Public Property BackgroundImage As Image
        Public Property BackgroundImagePosition As eStyleBackgroundImage
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderBottomColor As Color
        Public Property BorderBottomWidth As Integer
        Public Property BorderColor As Color
        Public Property BorderColor2 As Color
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderLeftColor As Color
        Public Property BorderLeftWidth As Integer
        Public Property BorderRight As eStyleBorderType
        Public Property BorderRightWidth As Integer
        Public Property BorderTop As eStyleBorderType
        Public Property BorderTopColor As Color
        Public Property BorderTopWidth As Integer
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType
        Public Property Font As Font
        Public Property MarginBottom As Integer
        Public Property MarginLeft As Integer
        Public Property MarginTop As Integer
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property PaddingTop As Integer
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextColor As Color
        Public Property TextColorSchemePart As eColorSchemePart
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BorderTopColorSchemePart As eColorSchemePart
        Public Property TextLineAlignment As eStyleTextAlignment
    End Class

    ''' <summary>A colour given either directly or as a part of the colour scheme.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ColorEx
        Public Property Color As Color
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    ''' <summary>Style of a PanelEx: colours, border, alignment.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ItemStyle
        Public ReadOnly Property BackColor1 As New ColorEx
        Public ReadOnly Property BackColor2 As New ColorEx
        Public ReadOnly Property BorderColor As New ColorEx
        Public ReadOnly Property ForeColor As New ColorEx
        Public Property Alignment As StringAlignment
        Public Property Border As eBorderType
        Public Property GradientAngle As Integer
        Public Property MarginLeft As Integer
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Rendering

    ''' <summary>Colour table of the Office 2007 renderer; the code only passes it around.</summary>
    Public Class Office2007ColorTable
    End Class

    ''' <summary>A gradient given as colours; the tab strip paints the first colour.</summary>
    Public Class SuperTabLinearGradientColorTable
        Public Property Colors As Color()
        Public Property Positions As Single()
        Public Property GradientAngle As Integer = 90
        Friend ReadOnly Property FirstColor As Color
            Get
                If Colors Is Nothing OrElse Colors.Length = 0 Then Return Color.Empty
                Return Colors(0)
            End Get
        End Property
    End Class

    Public Class SuperTabColorTable
        Public ReadOnly Property Background As New SuperTabLinearGradientColorTable
        Public Property InnerBorder As Color
    End Class

    Public Class SuperTabItemStateColorTable
        Public Property Background As New SuperTabLinearGradientColorTable
        Public Property InnerBorder As Color
        Public Property Text As Color
    End Class

    Public Class SuperTabColorStates
        Public Property Normal As New SuperTabItemStateColorTable
        Public Property Selected As New SuperTabItemStateColorTable
    End Class

    Public Class SuperTabItemColorTable
        Public Property [Default] As New SuperTabColorStates
    End Class

End Namespace
