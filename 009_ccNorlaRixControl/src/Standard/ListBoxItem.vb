' Wraps a display string and an optional object so either can be put into a ListBox. ToString
' returns the text, so the list shows it, and Index finds the item's position in its owning list.
Namespace Standard
Public Class ListBoxItem
    ''' <summary>
    ''' Owning list, assignable only within the assembly; while unset, Index is -1.
    ''' </summary>
    Friend mListBox As ListBox
    Public Text As String
    Public Tag As Object
    Public Sub New()
    End Sub
    Public Sub New(ByVal Text As String)
        Me.Text = Text
    End Sub
    ''' <summary>
    ''' Tag keeps the object and Text holds its ToString.
    ''' </summary>
    Public Sub New(ByVal Type As Object)
        Me.Text = Type.ToString
        Me.Tag = Type
    End Sub
    Public Sub New(ByVal Text As String, ByVal Tag As Object)
        Me.Text = Text
        Me.Tag = Tag
    End Sub
    Public Overloads ReadOnly Property ListBox() As ListBox
        Get
            Return mListBox
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return Text
    End Function
    ''' <summary>
    ''' Linear scan by reference identity, so an equal but distinct item is not found; -1 when there
    ''' is no owner or no match.
    ''' </summary>
    Public Overloads ReadOnly Property Index() As Integer
        Get
            If ListBox IsNot Nothing Then
                For i As Integer = 0 To ListBox.Items.Count - 1
                    If ListBox.Items(i) Is Me Then
                        Return i
                    End If
                Next
            End If
            Return -1
        End Get
    End Property
End Class
End Namespace
