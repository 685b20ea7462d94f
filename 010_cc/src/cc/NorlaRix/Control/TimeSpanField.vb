' A text field that holds a TimeSpan typed as digits and separators, read as seconds or as minutes
' depending on IsSeconds. KeyPress filters keystrokes, TextChanged turns any stray character into
' Separator, and GetData splits the text back into a TimeSpan. SetData and SetFormat write text
' through cc.To.ToSeconds or cc.To.ToMinutes. The OnSet flag marks writes made by code, so
' AfterChange fires only for user edits while AfterValueChange fires on every change.
Imports System.ComponentModel
Imports cc.NorlaRix.Time
Namespace cc.NorlaRix.Control
Public Class TimeSpanField

  ''' <summary>
  ''' OnSet is raised around the clear so that emptying the field does not raise AfterChange.
  ''' </summary>
  Public Overloads Sub Clear()
    OnSet = True
    MyBase.Clear()
    OnSet = False
  End Sub

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
  Public Property Value() As TimeSpan
    Get
      Dim TS As New TimeSpan()
      GetData(TS)
      Return TS
    End Get
    Set(ByVal value As TimeSpan)
      OnSet = True
      SetData(value)
      OnSet = False
    End Set
  End Property


  Public Sub SetData(ByVal TS As TimeSpan)
    Clear()
    ' OnSet is raised again here because Clear resets it to False.
    OnSet = True
    ' A zero or negative span leaves the field empty.
    If TS.TotalSeconds > 0 Then
      If IsSeconds Then
        Text = cc.To.ToSeconds(TS)
      Else
        Text = cc.To.ToMinutes(TS)
      End If
    End If
    OnSet = False
  End Sub

  Public Sub GetData(ByRef TS As TimeSpan)
    If IsEmpty Then
      TS = New TimeSpan()
      Return
    End If
    Dim S As String = Text.Trim()
    ' A leading separator gets a zero in front, so ":30" is read as "0:30".
    If S.StartsWith(Separator) Then S = "0" & S
    Dim A() As String = S.Split(Separator)
    If IsSeconds Then
      ' In seconds mode the parts fill the span from the right: "1:30" gives 1 minute 30 seconds.
      ' Parts past the third are ignored, and Val turns non-numeric parts into 0.
      If 1 = A.Length Then
        TS = New TimeSpan(0, 0, Val(A(0)))
      ElseIf 2 = A.Length Then
        TS = New TimeSpan(0, Val(A(0)), Val(A(1)))
      Else
        TS = New TimeSpan(Val(A(0)), Val(A(1)), Val(A(2)))
      End If
    Else
      ' In minutes mode the same text "1:30" gives 1 hour 30 minutes.
      If 1 = A.Length Then
        TS = New TimeSpan(0, Val(A(0)), 0)
      ElseIf 2 = A.Length Then
        TS = New TimeSpan(Val(A(0)), Val(A(1)), 0)
      Else
        TS = New TimeSpan(Val(A(0)), Val(A(1)), Val(A(2)))
      End If
    End If
  End Sub

  Public ReadOnly Property IsEmpty() As Boolean
    Get
      Return Text.Trim() = ""
    End Get
  End Property

  Private mIsSeconds As Boolean
  <Browsable(True), Category("Advanced")>
  Public Property IsSeconds() As Boolean
    Get
      Return mIsSeconds
    End Get
    Set(ByVal value As Boolean)
      mIsSeconds = value
      If value Then
        WatermarkText = cc.To.Language("Sekunden", "seconti", "seconds")
      Else
        WatermarkText = cc.To.Language("Minuten", "minuti", "minutes")
      End If
    End Set
  End Property


  <Browsable(True), Category("Advanced")>
  Public Property Separator() As String
    Get
      ' An empty separator falls back to Time.Hour.Separator when it is read.
      If mSeparator = "" Then mSeparator = Time.Hour.Separator
      Return mSeparator
    End Get
    Set(ByVal value As String)
      mSeparator = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the same parsed span as Value.
  ''' </summary>
  Public ReadOnly Property TimeSpan() As TimeSpan
    Get
      Dim ts As New TimeSpan()
      GetData(ts)
      Return ts
    End Get
  End Property


  Dim mSeparator As String
  Dim IsSpecial, OnSet As Boolean
  ''' <summary>
  ''' Marks editing keys and Ctrl+C/V/X so KeyPress lets them through until KeyUp.
  ''' </summary>
  Private Sub TimeSpanField_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    Select Case e.KeyCode
      Case Keys.Back, Keys.Left, Keys.Right, Keys.Delete : IsSpecial = True
      Case Keys.C, Keys.V, Keys.X
        IsSpecial = e.Modifiers = Keys.Control
    End Select
  End Sub

  Private Sub TimeSpanField_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
    IsSpecial = False
  End Sub

  Private Sub TimeSpanField_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
    If IsSpecial Then Return
    Select Case e.KeyChar
      Case "0"c To "9"c
      ' Any accepted separator character is replaced by the configured Separator.
      Case "."c, ","c, "'"c, ":"c
        If e.KeyChar <> Separator Then e.KeyChar = Separator
      Case Else
        e.Handled = True
    End Select
  End Sub

  Public Event AfterChange(ByVal sender As Object, ByVal e As EventArgs)
  Public Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs)

  Private Sub TimeSpanField_TextChanged(sender As Object, e As EventArgs) Handles MyBase.TextChanged
    Dim IsChange As Boolean
    Dim S As String = ""
    For Each c As Char In Text
      Select Case c
        Case "0"c To "9"c : S &= c
        Case "."c, ","c, "'"c, ":"c
          If c <> Separator Then
            S &= Separator
            IsChange = True
          Else
            S &= c
          End If
        ' Any non-digit becomes a separator. Writing the normalized text raises TextChanged again,
        ' where nothing is left to change.
        Case Else : S &= Separator : IsChange = True
      End Select
    Next
    If IsChange Then
      Text = S
      SetFormat()
    End If
    RaiseEvent AfterValueChange(Me, New EventArgs())
    If Not OnSet Then RaiseEvent AfterChange(Me, New EventArgs())
  End Sub

  ''' <summary>
  ''' Leaving the field rewrites its text in the standard format.
  ''' </summary>
  Private Sub TimeSpanField_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
    SetFormat()
  End Sub

  Private Sub SetFormat()
    Dim TS As New TimeSpan()
    GetData(TS)
    If IsSeconds Then
      Text = cc.To.ToSeconds(TS)
    Else
      Text = cc.To.ToMinutes(TS)
    End If
  End Sub

End Class
End Namespace
