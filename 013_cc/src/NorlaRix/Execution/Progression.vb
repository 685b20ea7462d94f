' Tracks a long operation as a value against a maximum plus a status text, raises an event for
' each step, and mirrors it onto optional bound controls: a text control, a state control and a
' break button. A click on the break button sets IsBreak, which the DoState functions return
' inverted as a continue flag. A Progression can be attached to a source Progression. Reads of
' Maximum, Value and Text then come from the source, the source's steps are replayed through this
' instance, and a Quit on either one reaches the other. State steps and text steps each reuse one
' cached args object, which Clear discards.
Imports System.Data
Imports System.Windows.Forms

Namespace NorlaRix.Execution
    Public Class Progression

        Public IsEnabled As Boolean = True
        Public IsDoEvents As Boolean = True

#Region " Maximum "

        ''' <summary>
        ''' Last value reported by DoState; Value returns it when no source is attached.
        ''' </summary>
        Private mValue As Integer


        ''' <summary>
        ''' Setting the maximum restarts the progress. Clear drops the cached args, and the Args
        ''' getter then builds fresh ones at value 0 before the maximum is stored in them. The
        ''' getter prefers an attached source's maximum.
        ''' </summary>
        Public Property Maximum() As Integer
            Get
                If HasAttachedSource Then
                    Return AttachedSource.Maximum
                Else
                    Return Args.Maximum
                End If
            End Get
            Set(ByVal Value As Integer)
                Clear()
                Args.mMaximum = Value
            End Set
        End Property
        ''' <summary>
        ''' Uses the list's count, so 250 items give a maximum of 250 with the value back at 0.
        ''' </summary>
        Public Sub SetMaximum(ByVal List As IList)
            Maximum = List.Count
        End Sub
        ''' <summary>
        ''' Same for data collections such as a DataSet's tables or a table's rows, whose common
        ''' base is InternalDataCollectionBase.
        ''' </summary>
        Public Sub SetMaximum(ByVal List As InternalDataCollectionBase)
            Maximum = List.Count
        End Sub

#End Region

#Region " Clear / Quit "

        Public ReadOnly Property Value() As Integer
            Get
                If HasAttachedSource Then
                    Return AttachedSource.Value
                Else
                    Return mValue
                End If
            End Get
        End Property
        ''' <summary>
        ''' Empty when no text has been sent since the last Clear.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                If HasAttachedSource Then
                    Return AttachedSource.Text
                ElseIf TextArgs IsNot Nothing Then
                    Return TextArgs.Text
                Else
                    Return ""
                End If
            End Get
        End Property
        ''' <summary>
        ''' Set by a break button click or through an args object's IsBreak; the DoState functions
        ''' return its inverse.
        ''' </summary>
        Public IsBreak As Boolean
        ''' <summary>
        ''' Returns everything to a fresh start: break flag off, cached args dropped, state control
        ''' at 0 and break button enabled. An attached source is cleared as well, except during
        ''' Quit, because the source's own Quit has already cleared it.
        ''' </summary>
        Public Sub Clear()
            If HasAttachedSource AndAlso Not onQuit Then
                AttachedSource.Clear()
            End If
            IsBreak = False
            mArgs = Nothing
            mValue = 0
            TextArgs = Nothing

            If StateControl IsNot Nothing Then StateControl.Value = 0
            If BreakButton IsNot Nothing Then BreakButton.Enabled = True
        End Sub

        Public TextControl As System.Windows.Forms.Control
        Public StateControl As IStateControl

        ''' <summary>
        ''' True only while Quit runs. It keeps the source's ProgressQuit handler from calling Quit
        ''' again and keeps Clear from clearing the source a second time.
        ''' </summary>
        Private onQuit As Boolean
        Public Sub Quit()
            onQuit = True
            If HasAttachedSource Then AttachedSource.Quit()
            ' IsBreak survives the Clear, so after Quit a caller can still tell whether the run
            ' was broken off.
            Dim Break As Boolean = IsBreak
            Clear()
            IsBreak = Break

            If TextControl IsNot Nothing Then
                TextControl.Visible = False
            End If
            If StateControl IsNot Nothing Then
                StateControl.Control.Visible = False
            End If
            If BreakButton IsNot Nothing Then
                ' When a state control is bound, the break button stays visible and is only
                ' re-enabled.
                If StateControl Is Nothing Then BreakButton.Visible = False
                BreakButton.Enabled = True
            End If
            RaiseEvent ProgressQuit(Me, New EventArgs)
            'fjerner flaget så processen kan tages i brug igen
            onQuit = False
        End Sub

#End Region

#Region " AttachedSource "

        Private HasAttachedSource As Boolean
        Private WithEvents mAttachedSource As Progression
        Public Property AttachedSource() As Progression
            Get
                Return mAttachedSource
            End Get
            Set(ByVal Value As Progression)
                mAttachedSource = Value
                HasAttachedSource = (Value IsNot Nothing)
            End Set
        End Property
        ''' <summary>
        ''' If the source quits on its own, this instance quits too. If this instance's Quit set off
        ''' the source's Quit, onQuit is set and the call is skipped.
        ''' </summary>
        Private Sub mAttachedSource_ProgressQuit(ByVal sender As Object, ByVal e As System.EventArgs) Handles mAttachedSource.ProgressQuit
            If Not onQuit Then Quit()
        End Sub
        ''' <summary>
        ''' The source's args object is passed through unchanged. A break set here, or by this
        ''' instance's handlers, is therefore seen by the source once its event returns.
        ''' </summary>
        Private Sub mAttachedSource_ProgressState(ByVal sender As Object, ByVal e As ProgressStateBeforeEventArgs) Handles mAttachedSource.ProgressState
            DoState(e)
        End Sub
        Private Sub mAttachedSource_ProgressText(ByVal sender As Object, ByVal e As ProgressTextBeforeEventArgs) Handles mAttachedSource.ProgressText
            DoText(e)
        End Sub

#End Region

#Region " BreakButton "

        Public WithEvents BreakButton As System.Windows.Forms.Control
        ''' <summary>
        ''' The ProgressBar overloads wrap the bar in a ProgressBarStateControl, while the last
        ''' overload accepts any IStateControl as it is.
        ''' </summary>
        Public Sub Bind(ByVal StateControl As ProgressBar)
            Me.StateControl = New ProgressBarStateControl(StateControl)
        End Sub

        Public Sub Bind(ByVal StateControl As ProgressBar, ByVal BreakButton As System.Windows.Forms.Control)
            Me.StateControl = New ProgressBarStateControl(StateControl)
            Me.BreakButton = BreakButton
        End Sub
        Public Sub Bind(ByVal TextControl As System.Windows.Forms.Control, ByVal StateControl As ProgressBar, ByVal BreakButton As System.Windows.Forms.Control)
            Me.TextControl = TextControl
            Me.StateControl = New ProgressBarStateControl(StateControl)
            Me.BreakButton = BreakButton
        End Sub
        Public Sub Bind(ByVal StateControl As IStateControl, ByVal BreakButton As System.Windows.Forms.Control, ByVal TextControl As System.Windows.Forms.Control)
            Me.StateControl = StateControl
            Me.BreakButton = BreakButton
            Me.TextControl = TextControl
        End Sub

        ''' <summary>
        ''' Disabling the button stops a second click, and the flag takes effect in the next DoState
        ''' or DoText.
        ''' </summary>
        Private Sub BreakButton_Click(sender As Object, e As System.EventArgs) Handles BreakButton.Click
            BreakButton.Enabled = False
            Me.IsBreak = True
        End Sub

#End Region

#Region " DoText "

        Private TextArgs As ProgressTextBeforeEventArgs

        ''' <summary>
        ''' Keeps one args object for all text steps until Clear drops it, and changes only its
        ''' text.
        ''' </summary>
        Public Sub DoText(ByVal Value As String)
            If TextArgs Is Nothing Then
                TextArgs = New ProgressTextBeforeEventArgs(Value)
            Else
                TextArgs.mText = Value
            End If
            DoText(TextArgs)
        End Sub

        ''' <summary>
        ''' Handlers and the break button can both request a break. The final assignment also lets a
        ''' handler clear a pending break, whereas DoState only ever sets IsBreak. When IsEnabled is
        ''' False, nothing is raised or shown, but the args' IsBreak is still copied. Errors go to
        ''' [Do].Msg and are not rethrown.
        ''' </summary>
        Public Sub DoText(ByVal e As ProgressTextBeforeEventArgs)
            Try
                If IsEnabled Then
                    e.IsBreak = IsBreak
                    RaiseEvent ProgressText(Me, e)
                    If TextControl IsNot Nothing Then
                        TextControl.Visible = True
                        TextControl.Text = e.Text
                        TextControl.Refresh()
                        If StateControl IsNot Nothing Then StateControl.Control.Visible = True
                        If BreakButton IsNot Nothing Then BreakButton.Visible = True
                        If IsDoEvents Then [Do].Events()
                        ' A click on the cancel button during these events is kept.
                        If IsBreak Then e.IsBreak = True
                    End If
                End If
                IsBreak = e.IsBreak
            Catch ex As Exception
                [Do].Msg("Progression.DoText", ex)
            End Try
        End Sub

#End Region

#Region " DoState "

        Private mArgs As ProgressStateBeforeEventArgs
        ''' <summary>
        ''' Created on first use with value and maximum 0; Clear sets it back to Nothing.
        ''' </summary>
        Private ReadOnly Property Args() As ProgressStateBeforeEventArgs
            Get
                If mArgs Is Nothing Then mArgs = New ProgressStateBeforeEventArgs(0)
                Return mArgs
            End Get
        End Property

        ''' <summary>
        ''' Steps by one and returns True while no break is pending, so a loop can run While
        ''' DoState(). After SetMaximum with 3 items, three calls report 1, 2 and 3.
        ''' </summary>
        Public Function DoState() As Boolean
            Args.Value += 1
            DoState(Args)
            Return Not IsBreak
        End Function
        ''' <summary>
        ''' Keeps the current maximum. The Maximum getter first raises it to Value if Value is
        ''' larger.
        ''' </summary>
        Public Function DoState(ByVal Value As Integer) As Boolean
            Return DoState(Value, Args.Maximum)
        End Function
        Public Function DoState(ByVal Value As Integer, ByVal Maximum As Integer) As Boolean
            Args.SetData(Value, Maximum)
            DoState(Args)
            Return Not IsBreak
        End Function

        Private LastEvents As Date
        ''' <summary>
        ''' The args carry the current break flag into the ProgressState handlers, which may set it.
        ''' Showing the control and calling [Do].Events happen at most once every 200 ms, tracked by
        ''' LastEvents. LastEvents starts at Date.MinValue, so the first step always does both. The
        ''' bar itself updates on every step, and the value is stored even when disabled or after an
        ''' error.
        ''' </summary>
        Public Sub DoState(ByVal e As ProgressStateBeforeEventArgs)
            Try
                If IsEnabled Then
                    e.IsBreak = IsBreak

                    RaiseEvent ProgressState(Me, e)

                    If StateControl IsNot Nothing Then
                        If LastEvents < Now Then
                            StateControl.Control.Visible = True
                            If IsDoEvents Then [Do].Events()
                            LastEvents = Now.AddMilliseconds(200)
                        End If
                        ' Maximum is set before Value, and e.Maximum already grows to at least
                        ' e.Value. A value of 12 with a stored maximum of 10 therefore sends 12
                        ' and 12, and the control never gets a value above its range.
                        StateControl.Maximum = e.Maximum
                        StateControl.Value = e.Value
                    End If
                    If e.IsBreak Then IsBreak = True
                    If BreakButton IsNot Nothing Then
                        If Not BreakButton.Visible Then BreakButton.Visible = True
                    End If
                End If
                mValue = e.Value
            Catch ex As Exception
                mValue = e.Value
                [Do].Msg("Progression.DoState", ex)
            End Try
        End Sub

#End Region

#Region " Events "

        Public Event ProgressState(ByVal sender As Object, ByVal e As ProgressStateBeforeEventArgs)
        Public Event ProgressText(ByVal sender As Object, ByVal e As ProgressTextBeforeEventArgs)
        Public Event ProgressQuit(ByVal sender As Object, ByVal e As EventArgs)

#End Region

    End Class

    Public Class ProgressionEventArgs
        Inherits EventArgs
        Public Progression As Progression

        Public Sub New()
        End Sub
        Public Sub New(ByVal Progression As Progression)
            Me.Progression = Progression
        End Sub

    End Class

#Region " Before "

    Public Class ProgressionBeforeEventArgs
        Inherits ProgressionEventArgs
        Public Cancel As Boolean

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal Progression As Progression)
            MyBase.New(Progression)
        End Sub
    End Class

#End Region

#Region " State / Text "

    Public Class ProgressStateEventArgs
        Inherits EventArgs
        Public Sub New(ByVal Maximum As Integer)
            mMaximum = Maximum
        End Sub
        Public Sub New(ByVal Value As Integer, ByVal Maximum As Integer)
            Me.Value = Value
            mMaximum = Maximum
        End Sub
        Public Value As Integer
        ''' <summary>
        ''' Returns the same instance, so the step can be chained or passed on.
        ''' </summary>
        Public Function Increment() As ProgressStateEventArgs
            Value += 1
            Return Me
        End Function
        ''' <summary>
        ''' Protected Friend, so Progression can set it directly without going through the growing
        ''' getter.
        ''' </summary>
        Protected Friend mMaximum As Integer
        ''' <summary>
        ''' Never reports less than Value and keeps the raised figure: with Value 7 and mMaximum 5,
        ''' it returns 7 and stores 7.
        ''' </summary>
        Public ReadOnly Property Maximum() As Integer
            Get
                If mMaximum < Value Then mMaximum = Value
                Return mMaximum
            End Get
        End Property
        Public Sub SetData(ByVal Value As Integer, ByVal Maximum As Integer)
            Me.Value = Value
            mMaximum = Maximum
        End Sub
    End Class

    Public Class ProgressStateBeforeEventArgs
        Inherits ProgressStateEventArgs
        ''' <summary>
        ''' A ProgressState handler sets this to request a break. Progression loads its own flag
        ''' into it before raising the event.
        ''' </summary>
        Public IsBreak As Boolean
        Public Sub New(ByVal Maximum As Integer)
            MyBase.New(Maximum)
        End Sub
        Public Sub New(ByVal Value As Integer, ByVal Maximum As Integer)
            MyBase.New(Value, Maximum)
        End Sub
    End Class

    Public Class ProgressTextEventArgs
        Inherits EventArgs
        Public Sub New(ByVal Text As String)
            mText = Text
        End Sub

        ''' <summary>
        ''' Friend, so Progression can reuse one instance and change only its text.
        ''' </summary>
        Friend mText As String
        Public ReadOnly Property Text As String
            Get
                Return mText
            End Get
        End Property
    End Class

    Public Class ProgressTextBeforeEventArgs
        Inherits ProgressTextEventArgs
        ''' <summary>
        ''' A ProgressText handler sets this to request a break, and it arrives preloaded with the
        ''' Progression's current flag.
        ''' </summary>
        Public IsBreak As Boolean
        Public Sub New(ByVal Text As String)
            MyBase.New(Text)
        End Sub
    End Class

#End Region


End Namespace
