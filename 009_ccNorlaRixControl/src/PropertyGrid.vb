''' <summary>
''' Exposes a DefaultText caption built by passing German, Italian and English wordings to
''' [To].Language, hidden from the designer so it is never serialized.
''' </summary>
Public Class PropertyGrid

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property DefaultText() As String
        Get
            Return [To].Language("Eigenschaften", "Proprietà", "Properties")
        End Get
    End Property

End Class
