Imports cc.NorlaRix.AI

Namespace Control
''' <summary>
''' The fields of a template: its text ("Label > Prompt") and its elements, one a line; a line
''' that ends with "_" goes on in the next one.
''' </summary>
Public Class AITemplateEditor
    Inherits UserControl

    Friend WithEvents txText As New TextControl With {.Dock = DockStyle.Top, .LabelWidth = 120}
    Friend WithEvents txElements As New MultiLineControl With {.Dock = DockStyle.Fill, .LabelWidth = 120, .Scrollbars = ScrollBars.Both}

    Public Event AfterValueChange(sender As Object, e As EventArgs)

    Public Sub New()
        Controls.Add(txElements)
        Controls.Add(txText)
    End Sub

    Public Sub Fill(Context As AITextControlContext)
        txText.LabelText = AITemplate.DefaultText
        txElements.LabelText = [To].Language("Elemente", "Elementi", "Elements")
    End Sub

    Public Sub SetData(AITemplate As AITemplate)
        txText.Value = AITemplate.Text
        txElements.Value = String.Join(vbCrLf, AITemplate.Elements.Select(Function(E) E.Text))
        txText.SetSaved()
        txElements.SetSaved()
    End Sub

    Public Sub GetData(AITemplate As AITemplate)
        AITemplate.Text = txText.Value.Trim
        AITemplate.Elements.Clear()
        For Each Text As String In GetElementTexts(txElements.Value)
            AITemplate.Elements.Add(New AITemplateElement(AITemplate.Elements, Nothing, Text))
        Next
    End Sub

    ''' <summary>
    ''' The elements of the lines: a line ending with "_" and the next one are one element (the
    ''' "_" stays: the element drops it when it is read); empty lines give none.
    ''' </summary>
    Friend Shared Function GetElementTexts(Lines As String) As List(Of String)
        Dim Result As New List(Of String)
        Dim Current As String = Nothing
        For Each Line As String In Lines.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
            Current = If(Current Is Nothing, Line, Current & vbCrLf & Line)
            If Not Line.EndsWith("_") Then
                If Current.Trim > String.Empty Then Result.Add(Current)
                Current = Nothing
            End If
        Next
        If Current IsNot Nothing AndAlso Current.Trim > String.Empty Then Result.Add(Current)
        Return Result
    End Function

    Public ReadOnly Property IsChanged As Boolean
        Get
            Return txText.IsChanged OrElse txElements.IsChanged
        End Get
    End Property

    ''' <summary>
    ''' A template needs its text.
    ''' </summary>
    Public Function AddErrors(Parent As Validation) As Validation
        Dim V As Validation = If(Parent Is Nothing, New Validation(AITemplate.DefaultText), Parent.AddChild(AITemplate.DefaultText))
        If txText.IsEmpty Then V.AddChild(txText, txText.LabelText).SetEmptyField()
        Return V
    End Function

    Public Sub Quit()
        Dispose()
    End Sub

    Private Sub Field_AfterValueChange(sender As Object, e As EventArgs) Handles txText.AfterValueChange, txElements.AfterValueChange
        RaiseEvent AfterValueChange(Me, e)
    End Sub
End Class
End Namespace
