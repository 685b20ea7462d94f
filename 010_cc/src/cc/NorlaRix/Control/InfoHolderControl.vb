' A button that holds help text for another control: the text is stored as lines in InfoText,
' turned into simple HTML-like markup by GetText, and shown in an InfoHolderForm when clicked.
' Angle brackets in the stored text become square brackets, so only the markup that GetText adds
' is read as tags. Mouse enter and leave raise the two field-info events so a host can show or
' hide the formatted text elsewhere, and GetInfoTextOf finds the text for a given control.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports cc.NorlaRix.Control
Imports cc.NorlaRix

Namespace cc.NorlaRix.Control
Public Class InfoHolderControl
    Inherits DevComponents.DotNetBar.ButtonX
    Implements IInfoTextControl

    Public Sub New()
        MyBase.new()
        InitializeComponent()
        ' Keeps the button at its designed size instead of growing to fit its caption.
        AutoSize = False
    End Sub
    <Browsable(True), Category("Advanced")> Public Property AttachedControl() As System.Windows.Forms.Control
    <Browsable(True), Category("Advanced")> Public Property InfoText() As String()


    Public Event AfterFieldInfo(sender As Object, e As FieldInfoEventArgs) Implements IInfoTextControl.AfterFieldInfo
    Public Event BeforeFieldInfo(sender As Object, e As FieldInfoBeforeEventArgs) Implements IInfoTextControl.BeforeFieldInfo

    Public Sub SetText(ByVal Text As String)
        Text = Text.Replace("<", "[")
        Text = Text.Replace(">", "]")
        ' Splitting on Cr only leaves the Lf of each CrLf at the start of the next line; GetText
        ' later strips these.
        InfoText = Text.Split(ControlChars.Cr)
    End Sub

    Public Function GetText() As String
        Dim temp As String = ToText(InfoText)
        ' The check reads the button's own Text, not the info text; when it already contains a
        ' bold tag, the escaped text is returned unformatted.
        If Me.Text.IndexOf("<b>") < 0 Then
            Dim NewLine As String = "<br/>"
            Dim Result As String = String.Empty
            Dim Lines As String() = temp.Split(ControlChars.Cr)
            For Each Line As String In Lines
                Dim isH4 As Boolean = False
                ' Pos is one past the first colon, or zero when there is none.
                Dim Pos As Integer = Line.IndexOf(":") + 1
                If Pos > 0 Then
                    ' Bolds the label through the colon, e.g. "Name: Max" becomes "<b>Name:</b>
                    ' Max" before the break is added.
                    Line = "<b>" & Trim(Line.Substring(0, Pos)) & "</b>" & Line.Substring(Pos)
                ElseIf Line.Length < 30 AndAlso Result.Length < 4 Then
                    Line = "<h4>" & Line & "</h4>"
                    isH4 = True
                End If
                If Not isH4 Then
                    Line = Line & NewLine
                End If
                Result = Result & Trim(Line)
            Next
            ' VB Trim removes only spaces, so the Lf left by splitting on Cr is removed here.
            temp = Result.Replace(vbLf, String.Empty)
        Else

        End If
        Return temp

    End Function


    ''' <summary>
    ''' Joins the lines with a CrLf after each one, including the last, and turns angle brackets
    ''' into square ones; Nothing gives an empty string.
    ''' </summary>
    Private Shared Function ToText(ByVal Value As String()) As String
        If Value Is Nothing Then Return String.Empty
        Dim temp As New System.Text.StringBuilder
        For Each s As String In Value
            temp.Append(s)
            temp.Replace("<", "[")
            temp.Replace(">", "]")
            temp.Append(ControlChars.CrLf)
        Next
        Return temp.ToString
    End Function

    ''' <summary>
    ''' Looks only at the direct children of the collection and matches by reference; the first
    ''' holder attached to the control wins.
    ''' </summary>
    Public Shared Function GetInfoTextOf(ByVal ParentControls As System.Windows.Forms.Control.ControlCollection, ByVal WindowsControl As System.Windows.Forms.Control, ByVal DefaultText As String) As String
        For Each Control As System.Windows.Forms.Control In ParentControls
            Dim InfoControl As InfoHolderControl = TryCast(Control, InfoHolderControl)
            If InfoControl IsNot Nothing Then
                If InfoControl.AttachedControl Is WindowsControl Then
                    Return InfoControl.GetText()
                End If
            End If
        Next
        Return DefaultText
    End Function

    ''' <summary>
    ''' Changes the InfoText array in place.
    ''' </summary>
    Public Sub ReplaceTerms(ByVal OldValue As String, ByVal NewValue As String)
        If InfoText Is Nothing Then Return
        For i As Integer = 0 To InfoText.Length - 1
            If InfoText(i).IndexOf(OldValue) >= 0 Then
                InfoText(i) = InfoText(i).Replace(OldValue, NewValue)
            End If
        Next
    End Sub


    Private Sub InfoHolderControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ShowText()
    End Sub

    Public Sub ShowText()
        ' Nothing is shown for an empty info text.
        If GetText() = String.Empty Then Return
        Dim InfoForm As New InfoHolderForm
        ' Fill runs before SetData so that a panel title can replace the default caption.
        InfoForm.Fill()
        Dim Titel As String = Nothing
        Dim PanelControl As IPanelControl = TryCast(AttachedControl, IPanelControl)
        If PanelControl IsNot Nothing Then
            Titel = PanelControl.Text
            If Titel > "" Then
                ' Strips this colour wrapper so the dialog caption shows the panel's plain text.
                Titel = Titel.Replace("<font color=" & ControlChars.Quote & "#474e70" & ControlChars.Quote & ">", "")
                Titel = Titel.Replace("</font>", "")
            End If
        End If
        Dim Text As String = GetText()
        If Tooltip.Trim > String.Empty Then
            ' A tooltip becomes a blue heading above the info text.
            Text = "<font color=" & ControlChars.Quote & "#0072BC" & ControlChars.Quote & " ><h5>" & Tooltip.Trim & "</h5></font><br/><br/>" & Text
        End If

        InfoForm.SetData(Titel, Text)
        InfoForm.ShowDialog()
        ' The dialog is disposed after it closes, because ShowDialog does not dispose it.
        InfoForm.Quit()
    End Sub

    Private Sub InfoHolderControl_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Dim InfoEventArgs As New FieldInfoBeforeEventArgs(Me.Name, GetText)
        RaiseEvent BeforeFieldInfo(Me, InfoEventArgs)
    End Sub

    Private Sub InfoHolderControl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        RaiseEvent AfterFieldInfo(Me, New FieldInfoEventArgs(Me.Name))
    End Sub

End Class
End Namespace
