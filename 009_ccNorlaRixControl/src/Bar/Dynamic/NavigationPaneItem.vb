' Holds the data for one navigation pane entry: a name, caption text, image, checked flag and the
' control hosted in the pane. Each value lives in a private field and is exposed through a
' property that satisfies the pane-item interface and the base menu item interface it builds on.
' The name can only be supplied through a constructor and is read-only afterward. The other values
' can be replaced at any time through their setters.
Imports System
Imports System.Drawing
Imports System.Diagnostics.Debug

Namespace Bar.Dynamic
    Public Class NavigationPaneItem
        Implements INavigationPaneItem

        Private mChecked As Boolean
        Private mImage As Image
        Private mName As String
        ''' <summary>
        ''' The control shown for this entry. No constructor sets it, so it stays Nothing until
        ''' PaneControl is assigned.
        ''' </summary>
        Private mPaneControl As Global.System.Windows.Forms.Control
        Private mText As String

        ''' <summary>
        ''' Only the name is supplied, so Text and Image stay Nothing and Checked stays False until
        ''' their setters run.
        ''' </summary>
        Public Sub New(ByVal Name As String)
            mName = Name
        End Sub

        Public Sub New(ByVal Name As String, ByVal Text As String)
            mName = Name
            mText = Text
        End Sub

        ''' <summary>
        ''' This is the fullest constructor, but PaneControl and Checked still start unset here.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal Text As String, ByVal Image As Image)
            mName = Name
            mText = Text
            mImage = Image
        End Sub

        'IBaseMenuControlItem: Implementation
        Public Property Checked As Boolean Implements IBaseMenuControlItem.Checked
            Get
                Return mChecked
            End Get
            Set
                mChecked = Value
            End Set
        End Property

        'IBaseMenuControlItem: Implementation
        Public Property Image As Image Implements IBaseMenuControlItem.Image
            Get
                Return mImage
            End Get
            Set
                mImage = Value
            End Set
        End Property

        'IBaseMenuControlItem: Implementation
        Public ReadOnly Property Name As String Implements IBaseMenuControlItem.Name
            Get
                Return mName
            End Get
        End Property

        'INavigationPaneItem: Implementation
        Public Property PaneControl As Global.System.Windows.Forms.Control Implements INavigationPaneItem.PaneControl
            Get
                Return mPaneControl
            End Get
            Set
                mPaneControl = Value
            End Set
        End Property

        'IBaseMenuControlItem: Implementation
        Public Property Text As String Implements IBaseMenuControlItem.Text
            Get
                Return mText
            End Get
            Set
                mText = Value
            End Set
        End Property
    End Class
End Namespace
