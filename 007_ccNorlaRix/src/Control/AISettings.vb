' Holds the AI text control's temperature, dark mode and language settings, and copies the first
' two to and from a Bag. A dark mode change updates the shared colors and then notifies the
' context given to the constructor. The language is kept in the layout store under a fixed key.
Imports cc.NorlaRix.Data

Namespace Control
Public Class AISettings
    Private Context As AITextControlContext
    Public Sub New(ByVal Context As AITextControlContext)
        Me.Context = Context
    End Sub

    Public Temperature As Decimal = 0.5D
    ''' <summary>
    ''' Starts at -1; the setter skips equal values, so repeating an assignment causes no color
    ''' reset or notification.
    ''' </summary>
    Private mIsDarkMode As Decimal = -1
    Public Property IsDarkMode As Decimal
        Get
            Return mIsDarkMode
        End Get
        Set(Value As Decimal)
            If mIsDarkMode <> Value Then
                mIsDarkMode = Value
                ' Any nonzero value counts as dark, and colors switch before the context is
                ' notified.
                AITextControlContext.Colors.IsDarkMode = CBool(Value)
                AITextControlContext.Colors.SetViewMode()
                Context.DoAfterDarkmodeChange(New EventArgs())
            End If
        End Set
    End Property

    Public ReadOnly Property IsFirstSettingsDone As Boolean
        Get
            Return cc.My.LayoutMaster.BooleanValue("MyAIM.IsFSDone")
        End Get
    End Property

    Private IsLanguageDone As Boolean
    Public Property LanguageId As World.LanguageIds
        Get
            ' The stored language is read only on first access; a stored zero keeps the current
            ' application language.
            If Not IsLanguageDone Then
                IsLanguageDone = True
                Dim V As World.LanguageIds = cc.My.LayoutMaster.IntegerValue("MyAIM.Language")
                If V Then Application.LanguageId = V
            End If
            Return Application.LanguageId
        End Get
        Set(Value As World.LanguageIds)
            ' Zero is ignored, and the store is written only when it differs.
            If Value Then
                Application.LanguageId = Value
                Dim V As World.LanguageIds = cc.My.LayoutMaster.IntegerValue("MyAIM.Language")
                If V <> Value Then cc.My.LayoutMaster.IntegerValue("MyAIM.Language") = Value
            End If
        End Set
    End Property
    Public Sub FromBag(ByVal Bag As Bag)
        ' An empty bag keeps the current values.
        If Bag.IsEmpty Then Exit Sub
        Temperature = Bag.DecimalValue("Temperature")
        IsDarkMode = Bag.BooleanValue("IsDarkMode")
    End Sub

    Public Function ToBag() As Bag
        Dim B As New Bag

        ' A zero temperature is written as the text "0".
        If Temperature = 0 Then
            B.TextValue("Temperature") = "0"
            B.BooleanValue("IsDarkMode") = IsDarkMode
        Else
            B.DecimalValue("Temperature") = Temperature.ToString
            B.BooleanValue("IsDarkMode") = IsDarkMode
        End If
        Return B
    End Function
End Class
End Namespace
