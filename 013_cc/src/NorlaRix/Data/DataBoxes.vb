Namespace NorlaRix.Data
    ''' <summary>
    ''' A plain list of boxes, not tied to a parent's XML like DataBoxBoxes.
    ''' </summary>
    Public Class DataBoxes
        Inherits List(Of DataBox)
    End Class
End Namespace
