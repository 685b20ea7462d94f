' Runs the dialogs that add, edit and remove the default mail texts of one MailDefaultTexts
' collection, and raises events around each change through that collection's Events object. Each
' change follows the same order: show a MailTextForm, raise a Before event with a
' MailDefaultTextBeforeEventArgs, and only if no handler set Cancel apply the change, persist it,
' then raise the After event with the same args object. The Do methods of MailDefaultTextEvents
' catch handler exceptions and hand them to [Do].Msg, so a failing handler does not stop the
' calling method.
Namespace Net
Public Class MailDefaultTextEdit

    Public Sub New(MailDefaultTexts As MailDefaultTexts)
        Me.MailDefaultTexts = MailDefaultTexts
    End Sub

    ''' <summary>
    ''' Every add, edit and remove is applied to this collection and raised through its Events.
    ''' </summary>
    Private ReadOnly MailDefaultTexts As MailDefaultTexts

    ''' <summary>
    ''' Opens the form without an owner window, in MailDefaultText mode.
    ''' </summary>
    Public Sub AddNew()
        AddNew(Nothing, Control.WordMailEditorModes.MailDefaultText)
    End Sub

    ''' <summary>
    ''' The new entry is bound to the collection but only added after OK and an uncancelled Before
    ''' event; otherwise it is discarded. Quit runs on every path.
    ''' </summary>
    Public Sub AddNew(ParentForm As Form, Mode As Control.WordMailEditorModes)

        Dim Form As New Control.Net.MailTextForm
        Form.Context.Mode = Mode
        Form.Fill()

        Dim MailDefaultText As New MailDefaultText(MailDefaultTexts)

        ' The form is filled from the new entry before it is shown.
        Form.SetData(MailDefaultText)

        Form.ShowDialog(ParentForm)

        If (Form.DialogResult = DialogResult.OK) Then

            ' Form values are copied in before the Before event, so handlers judge the entered
            ' values.
            Form.GetData(MailDefaultText)

            Dim EventArgs As New MailDefaultTextBeforeEventArgs(MailDefaultText)

            MailDefaultTexts.Events.DoBeforeAddMailDefaultText(EventArgs)

            If Not EventArgs.Cancel Then
                MailDefaultTexts.Add(MailDefaultText)
                ' The entry is added to the list first and then persisted.
                MailDefaultText.ToSettings()
                MailDefaultTexts.Events.DoAfterAddMailDefaultText(EventArgs)
            End If

        End If
        Form.Quit()

    End Sub

    ''' <summary>
    ''' Unlike AddNew, the Before event is raised before GetData, so handlers see the old values,
    ''' and a cancel leaves Value unchanged. Value is not checked for membership in the collection.
    ''' </summary>
    Public Sub Edit(Value As MailDefaultText, Mode As Control.WordMailEditorModes)

        Dim Form As New Control.Net.MailTextForm
        Form.Context.Mode = Mode
        Form.Fill()
        Form.SetData(Value)
        Form.ShowDialog()

        If Form.DialogResult = DialogResult.OK Then
            Dim EventArgs As New MailDefaultTextBeforeEventArgs(Value)
            MailDefaultTexts.Events.DoBeforeEditMailDefaultText(EventArgs)
            If Not EventArgs.Cancel Then
                Form.GetData(Value)
                Value.ToSettings()
                MailDefaultTexts.Events.DoAfterEditMailDefaultText(EventArgs)
            End If
        End If
        Form.Quit()

    End Sub

    ''' <summary>
    ''' Does nothing when Value is not in the list. The Boolean result of DeleteFromSetting is not
    ''' used.
    ''' </summary>
    Public Sub Remove(Value As MailDefaultText)

        If MailDefaultTexts.Contains(Value) Then

            Dim EventArgs As New MailDefaultTextBeforeEventArgs(Value)
            MailDefaultTexts.Events.DoBeforeRemoveMailDefaultText(EventArgs)

            If Not EventArgs.Cancel Then
                MailDefaultTexts.Remove(Value)
                MailDefaultTexts.DeleteFromSetting(Value)
                MailDefaultTexts.Events.DoAfterRemoveMailDefaultText(EventArgs)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows the list form over the whole collection; Using disposes the form when it closes.
    ''' </summary>
    Public Sub EditDefaultTexts()

        Using Form As New Control.Net.MailDefaultTextsForm
            Form.Fill()
            Form.SetData(MailDefaultTexts)
            If (Form.ShowDialog = DialogResult.OK) Then

            End If
        End Using
    End Sub

End Class

''' <summary>
''' The Before events carry args with Cancel; the After events take the base args type.
''' </summary>
Public Class MailDefaultTextEvents

    Public Event BeforeAddMailDefaultText(sender As Object, e As MailDefaultTextBeforeEventArgs)
    Public Event BeforeEditMailDefaultText(sender As Object, e As MailDefaultTextBeforeEventArgs)
    Public Event BeforeRemoveMailDefaultText(sender As Object, e As MailDefaultTextBeforeEventArgs)

    ''' <summary>
    ''' If a handler throws, later handlers are skipped, and Cancel keeps whatever value it had when
    ''' the exception occurred.
    ''' </summary>
    Public Sub DoBeforeAddMailDefaultText(e As MailDefaultTextBeforeEventArgs)
        Try
            RaiseEvent BeforeAddMailDefaultText(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeAddMailDefaultText", ex)
        End Try
    End Sub

    Public Sub DoBeforeEditMailDefaultText(e As MailDefaultTextBeforeEventArgs)
        Try
            RaiseEvent BeforeEditMailDefaultText(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeEditMailDefaultText", ex)
        End Try
    End Sub

    Public Sub DoBeforeRemoveMailDefaultText(e As MailDefaultTextBeforeEventArgs)
        Try
            RaiseEvent BeforeRemoveMailDefaultText(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeRemoveMailDefaultText", ex)
        End Try
    End Sub

    Public Event AfterAddMailDefaultText(sender As Object, e As MailDefaultTextEventArgs)
    Public Event AfterEditMailDefaultText(sender As Object, e As MailDefaultTextEventArgs)
    Public Event AfterRemoveMailDefaultText(sender As Object, e As MailDefaultTextEventArgs)

    ''' <summary>
    ''' The base args type lets the Before args from MailDefaultTextEdit be passed on as they are.
    ''' </summary>
    Public Sub DoAfterAddMailDefaultText(e As MailDefaultTextEventArgs)
        Try
            RaiseEvent AfterAddMailDefaultText(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterAddMailDefaultText", ex)
        End Try
    End Sub

    Public Sub DoAfterEditMailDefaultText(e As MailDefaultTextEventArgs)
        Try
            RaiseEvent AfterEditMailDefaultText(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterEditMailDefaultText", ex)
        End Try
    End Sub

    Public Sub DoAfterRemoveMailDefaultText(e As MailDefaultTextEventArgs)
        Try
            RaiseEvent AfterRemoveMailDefaultText(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterRemoveMailDefaultText", ex)
        End Try
    End Sub
End Class

Public Class MailDefaultTextEventArgs
    Inherits EventArgs
    Public Sub New(ByVal MailDefaultText As MailDefaultText)
        Me.MailDefaultText = MailDefaultText
    End Sub

    Public ReadOnly MailDefaultText As MailDefaultText

End Class


''' <summary>
''' Cancel starts False. All handlers share one instance, so a later handler can reset a Cancel set
''' by an earlier one.
''' </summary>
Public Class MailDefaultTextBeforeEventArgs
    Inherits MailDefaultTextEventArgs

    Public Sub New(ByVal MailDefaultText As MailDefaultText)
        MyBase.New(MailDefaultText)
    End Sub

    Public Cancel As Boolean

End Class

End Namespace
