' Holds one named text of an AI template, splitting it at the first ">" into a label and a prompt,
' and copies name and text to and from a DataBox.
Imports cc.NorlaRix.Data
Namespace AI
    Public Class AITemplateElement
        Public ReadOnly Parent As AITemplateElements
        Private mName As String
        Public Text As String
        Public Sub New(Parent As AITemplateElements)
            Me.Parent = Parent
        End Sub
        Public Sub New(Parent As AITemplateElements, Name As String, Text As String)
            Me.Parent = Parent
            mName = Name
            Me.Text = Text
        End Sub
        Public ReadOnly Property Name As String
            Get
                ' In VB, Nothing equals String.Empty, so an element built with only a Parent, or
                ' loaded with an empty name, gets a new id on the first read and then keeps it.
                If mName = String.Empty Then mName = My.AIMaster.GetNewId()
                Return mName
            End Get
        End Property
        Public ReadOnly Property LabelText As String
            Get
                ' Given "Topic > Write about X", LabelText is "Topic" and PromptText is "Write
                ' about X". Without ">", both return the whole cleaned text.
                If Me.Text.IndexOf(">") < 0 Then Return GetCleanText()
                Dim i As Integer = GetCleanText().IndexOf(">")
                Return GetCleanText().Substring(0, i).Trim()
            End Get
        End Property
        Public ReadOnly Property PromptText As String
            Get
                ' Only the first ">" splits, so any later ones stay in the prompt.
                If Me.Text.IndexOf(">") < 0 Then Return GetCleanText()
                Dim i As Integer = GetCleanText().IndexOf(">")
                Return GetCleanText().Substring(i + 1).Trim()
            End Get
        End Property
        Private Function GetCleanText() As String
            ' Strips leading CR and LF characters and removes an underscore that comes just before
            ' a line break.
            Return Me.Text.TrimStart(ControlChars.Cr, ControlChars.Lf).Replace("_" & vbCrLf, vbCrLf)
        End Function
        Public Sub FromBox(Box As DataBox)
            mName = Box.TextValue("Name")
            Me.Text = Box.TextValue("Text")
        End Sub
        Public Sub ToBox(Box As DataBox)
            Box.TextValue("Name") = Me.Name
            Box.TextValue("Text") = Me.Text
        End Sub
    End Class
    Public Class AITemplateElementEventArgs
        Inherits EventArgs
        Public ReadOnly AITemplateElement As AITemplateElement
        Public Sub New(AITemplateElement As AITemplateElement)
            Me.AITemplateElement = AITemplateElement
        End Sub
    End Class
End Namespace
