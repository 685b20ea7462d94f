' A tool strip with an OK button that raises ItemBarEditAction when clicked, but only while the
' stored editor states allow saving. DoStates and EnableSave keep the button's Enabled flag in
' step with CanSave. Language relabels the button, ImageSize picks its icon and the strip's
' scaling, and ShowText switches buttons between image-only and image-with-text. Defaults are
' applied once after InitializeComponent, unless designer code has already set ImageSize.
Namespace Bars
Public Class ItemBar
    Inherits ToolStrip

    Public Sub New()
        MyBase.New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Initialize()
    End Sub
    ''' <summary>
    ''' Set only by the ImageSize setter, so a designer assignment of ImageSize inside
    ''' InitializeComponent stops Initialize from overwriting it with the defaults.
    ''' </summary>
    Private Initialized As Boolean

    Private Sub Initialize()

        If Not Initialized Then
            ImageSize = BarImageSizes.i24
            ShowText = True
        End If
    End Sub
    Private mLanguage As World.LanguageIds
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.Category("Advanced")>
    Public Property Language As World.LanguageIds
        Get
            ' An unset value of 0 falls back to the application-wide language and is then cached,
            ' so later changes to the application language are not picked up.
            If mLanguage = 0 Then mLanguage = NorlaRix.Application.LanguageId
            Return mLanguage
        End Get
        Set(value As World.LanguageIds)
            mLanguage = value
            ' The setter stores the language and relabels bOk for it; reading the property alone
            ' never touches the button text.
            Select Case value
                Case World.LanguageIds.German
                    bOk.Text = ("Ok")


                Case World.LanguageIds.English
                    bOk.Text = ("Ok")

                Case Else
                    bOk.Text = ("Ok")
            End Select

        End Set
    End Property

    Private mStates As ItemEditorStates
    ''' <summary>
    ''' Stores the states for later checks in DoEditAction and mirrors CanSave onto the OK button's
    ''' Enabled flag.
    ''' </summary>
    Sub DoStates(ByVal States As ItemEditorStates)
        mStates = States
        bOk.Enabled = States.CanSave
    End Sub
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    ReadOnly Property States As ItemEditorStates
        Get
            Return mStates
        End Get
    End Property

    Private mShowText As Boolean = True
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.Category("Advanced")>
    Public Shadows Property ShowText As Boolean
        Get
            Return mShowText
        End Get
        Set(value As Boolean)
            mShowText = value
            ' Only items present when the property is set are restyled, and only ToolStripButton
            ' items; items added later keep their own DisplayStyle.
            For Each item As ToolStripItem In Items
                If TypeOf item Is ToolStripButton Then
                    If value Then
                        item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    Else
                        item.DisplayStyle = ToolStripItemDisplayStyle.Image
                    End If
                End If
            Next
        End Set
    End Property
    Private mImageSize As BarImageSizes = BarImageSizes.i24

    <System.ComponentModel.Browsable(True)>
    <ComponentModel.Category("Advanced")>
    Public Shadows Property ImageSize As BarImageSizes
        Get
            Return mImageSize
        End Get
        Set(value As BarImageSizes)
            mImageSize = value
            ' i16 gives 16x16 scaling with the 16 px icon, i32 gives 32x32, and any other value,
            ' including i24, falls to 24x24.
            Select Case value
                Case BarImageSizes.i16
                    ImageScalingSize = New Size(16, 16)
                    bOk.Image = My.Resources.Ok16

                Case BarImageSizes.i32
                    ImageScalingSize = New Size(32, 32)
                    bOk.Image = My.Resources.Ok32

                Case Else
                    ImageScalingSize = New Size(24, 24)
                    bOk.Image = My.Resources.ok24


            End Select
            Initialized = True
        End Set
    End Property
    ''' <summary>
    ''' Changes CanSave on the stored states, then re-applies them through DoStates so the OK
    ''' button's Enabled flag follows.
    ''' </summary>
    Sub EnableSave(ByVal Value As Boolean)
        mStates.CanSave = Value
        DoStates(States)
    End Sub
    Protected Overrides Sub OnItemClicked(ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' The base call runs first, so ordinary ItemClicked subscribers are notified before the
        ' edit action is raised; items are matched by Name, not by reference.
        MyBase.OnItemClicked(e)
        Select Case e.ClickedItem.Name
            Case "bOk" : DoEditAction(EditItemActions.Save)

        End Select
    End Sub

    Sub DoEditAction(ByVal Action As EditItemActions)
        ' AcceptReject is always raised; every other action is dropped unless CanSave is set, so
        ' Save with CanSave False raises nothing.
        Select Case Action
            Case EditItemActions.AcceptReject
            Case Else
                If Not States.CanSave Then Exit Sub
        End Select
        RaiseEvent ItemBarEditAction(Me, New ItemEditorActionEventArgs(Action))
    End Sub
    Event ItemBarEditAction(ByVal sender As Object, ByVal e As ItemEditorActionEventArgs)

End Class
End Namespace
