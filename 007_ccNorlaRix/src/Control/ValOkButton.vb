Namespace Control
''' <summary>
''' The OK button of a dialog that shows the errors of the dialog's validation as its tooltip.
''' </summary>
Public Class ValOkButton
    Inherits DCButtonX

    Public Sub SetData(Validation As Validation)
        Dim Lines As New List(Of String)
        AddErrors(Validation, Lines)
        Tooltip = String.Join(vbCrLf, Lines)
    End Sub

    Private Sub AddErrors(Validation As Validation, Lines As List(Of String))
        If Validation Is Nothing Then Return
        If Validation.Type = ValidationTypes.Error Then Lines.Add(Validation.ControlText & ": " & Validation.Text)
        If Validation.HasChildValidations Then
            For Each Child As Validation In Validation.ChildValidations
                AddErrors(Child, Lines)
            Next
        End If
    End Sub
End Class
End Namespace
