' Keeps a list of named texts, each with German, Italian and English strings, and looks them up by
' Name with the case-insensitive comparison of Option Compare Text. Lookups scan in list order and
' return the first match, and Add does not reject duplicate names. FromBox and ToBox copy the list
' to and from a DataBox with one child box per entry. TreeItem exposes the list as a
' LanguageTextsItem node that is created lazily.
Option Compare Text

Namespace Country

    <Serializable()> Public Class LanguageTexts
        Inherits List(Of LanguageText)

        ''' <summary>
        ''' This caption becomes the title of ToTextValues and feeds LanguageTextsItem's Name and
        ''' default Text.
        ''' </summary>
        Public DefaultText As String = [To].Language("Texte", "Testi", "Texts")


        Public Function Add(ByVal Name As String, ByVal DE As String, ByVal IT As String, _
                            ByVal EN As String) As LanguageText
            ' The new item gets this list as its owner.
            Dim Item As New LanguageText(Me)

            Item.Name = Name
            Item.DE = DE
            Item.IT = IT
            Item.EN = EN

            MyBase.Add(Item)

            Return Item
        End Function

        Public Overloads Function Contains(ByVal Name As String) As Boolean
            For Each Item As LanguageText In Me
                If Item.Name = Name Then Return True
            Next

            Return False
        End Function

        Public Function ContainsActiveText(ByVal Text As String) As Boolean
            For Each Item As LanguageText In Me
                If Item.ActiveText = Text Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' Returns Nothing when no name matches, unlike GetActiveText and GetText, which fall back
        ''' to a default.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As LanguageText
            Get
                For Each LT As LanguageText In Me
                    If LT.Name = Name Then Return LT
                Next

                Return Nothing
            End Get
        End Property

        Public Function GetActiveText(ByVal Name As String) As String
            Return GetActiveText(Name, String.Empty)
        End Function

        Public Function GetActiveText(ByVal Name As String, ByVal DefaultText As String) As String
            For Each Item As LanguageText In Me
                If Item.Name = Name Then Return Item.ActiveText
            Next

            Return DefaultText
        End Function

        Public Function GetText(ByVal Name As String, ByVal LanguageId As World.LanguageIds) As String
            Return GetText(Name, LanguageId, String.Empty)
        End Function

        Public Function GetText(ByVal Name As String, ByVal LanguageId As World.LanguageIds, ByVal DefaultText As String) As String
            For Each Item As LanguageText In Me
                If Item.Name = Name Then Return Item.Item(LanguageId)
            Next

            Return DefaultText
        End Function

        Public Function ToTextValues() As NorlaRix.Text.TextValues
            ' Uses the application-wide language.
            Return ToTextValues(NorlaRix.Application.LanguageId)
        End Function

        Public Function ToTextValues(ByVal Language As World.LanguageIds) As NorlaRix.Text.TextValues
            Dim V As New NorlaRix.Text.TextValues()

            V.Text = DefaultText

            For Each LT As LanguageText In Me
                V.Add(LT.Name, LT.Item(Language))
            Next


            Return V
        End Function

        ''' <summary>
        ''' Not serialized, so a deserialized list builds a new node on first access to TreeItem.
        ''' </summary>
        <NonSerialized()> _
        Private mTreeItem As LanguageTextsItem

        Public ReadOnly Property TreeItem() As NorlaRix.Build.ITreeItem
            Get
                If mTreeItem Is Nothing Then mTreeItem = New LanguageTextsItem(Me)

                Return mTreeItem
            End Get
        End Property

        Public Sub FromBox(ByVal Box As NorlaRix.Data.DataBox)
            ' Replaces all entries. Child box names are not read, only their Name, DE, IT and EN
            ' values.
            Clear()

            For Each LT As NorlaRix.Data.DataBox In Box.Boxes
                Add(LT.TextValue("Name"), LT.TextValue("DE"), LT.TextValue("IT"), LT.TextValue("EN"))
            Next
        End Sub

        Public Sub ToBox(ByVal Box As NorlaRix.Data.DataBox)
            Box.Clear()

            Dim I As Integer

            For Each LT As LanguageText In Me
                With Box.Box("Value" & I)
                    .TextValue("Name") = LT.Name
                    .TextValue("DE") = LT.DE
                    .TextValue("IT") = LT.IT
                    .TextValue("EN") = LT.EN
                End With

                I += 1
            Next
        End Sub
    End Class

End Namespace
