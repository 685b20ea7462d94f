' Shows an image in a dialog set up entirely by an InputImageFormArgs. SetData copies the args'
' options into ImageControl and loads its value, the user edits and confirms with OK, and GetData
' copies the control's value back into an args object. SetData must run before the form is shown,
' since Fill also sets the caption, size and layout name. The OK button's enabled state follows
' ImageControl.IsChanged through AfterChange, and a read-only form hides both buttons.
Imports System.Windows.Forms
Namespace cc.NorlaRix.Control
    Public Class InputImageForm


        Private Args As InputImageFormArgs

        Public Sub Fill()

        End Sub

        Private Sub Fill(ByVal Args As InputImageFormArgs)
            ' Step_ records the stage reached, so the error message names where Fill failed: a
            ' failure in ImageControl.Fill reports "InputImageForm.Fill.Step3". The error is shown
            ' and not rethrown.
            Dim Step_ As Integer
            Try
                Step_ = 1
                Cancel_Button.Text = cc.My.Texts.Cancel
                Me.Args = Args
                ' An unset Size of (0,0) is empty, so the designer size stays unless the caller
                ' gives one.
                If Not Args.DefaultFormSize.IsEmpty Then Me.Size = Args.DefaultFormSize

                Step_ = 2
                ' Context keeps a separate stored layout for each use: Name "InputImageForm" with
                ' Context "Customer" gives "InputImageForm.Customer".
                LayoutName = Name & "." & Args.Context
                Text = Args.FormText
                If Text = String.Empty Then Text = cc.My.Texts.Image

                Step_ = 3
                ImageControl.Fill()

                Step_ = 4
                ImageControl.IsAnnotations = Args.IsAnnotations
                ImageControl.IsAutoSelect = Args.IsAutoSelect
                ImageControl.IsLabelVisible = Args.IsLabelVisible
                ' Some options are inverted here: IsEditable False makes the control read-only and
                ' IsMultiImage False makes it single-image. Because IsEditable defaults to False,
                ' an args object left at its defaults gives a read-only viewer.
                ImageControl.IsReadOnly = Not Args.IsEditable
                ImageControl.IsImageSizing = Args.IsImageSizing
                ImageControl.IsSingleImage = Not Args.IsMultiImage
                ImageControl.IsZoom = Args.IsZoom
                ImageControl.Text = Args.LabelText
                ImageControl.IsSetChangedOnFileSelect = Args.IsSetChangedOnFileSelect

                Step_ = 5
                If Not Args.IsEditable Then
                    OK_Button.Visible = False
                    Cancel_Button.Visible = False
                    ImageControl.Dock = DockStyle.Fill
                End If

            Catch ex As Exception
                cc.Do.Msg("InputImageForm.Fill.Step" & Step_, ex)
            End Try
        End Sub
        Public Sub SetData(ByVal Args As InputImageFormArgs)
            Try
                ' Fill catches its own errors, so the value is still loaded even if configuring
                ' stopped part-way.
                Fill(Args)
                ImageControl.ControlValue = Args.ControlValue
                ImageControl.SetSaved()
            Catch ex As Exception
                cc.Do.Msg("InputImageForm.SetData", ex)
            End Try
        End Sub
        Public Sub GetData(ByVal Args As InputImageFormArgs)
            Args.ControlValue = ImageControl.ControlValue
        End Sub


        Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
            DialogResult = DialogResult.Cancel
            Close()
        End Sub

        Private Sub ImageControl_AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs) Handles ImageControl.AfterChange
            OK_Button.Enabled = ImageControl.IsChanged
        End Sub

        Private Sub ImageControl_AfterValueChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageControl.AfterValueChange

        End Sub
    End Class
    Public Class InputImageFormArgs
        Implements IDisposable

        Public Context As String
        Public FormText As String
        Public LabelText As String
        Public DefaultFormSize As Drawing.Size
        Public IsAutoSelect As Boolean = True
        Public IsLabelVisible As Boolean = True
        Public IsImageSizing As Boolean = False
        Public IsMultiImage As Boolean
        Public IsSetChangedOnFileSelect As Boolean
        Public IsAnnotations As Boolean
        Public IsZoom As Boolean
        Public IsEditable As Boolean

        Public ControlValue As ImageControlValue

        Public Sub Quit()
            Dispose()
        End Sub

        Private disposedValue As Boolean = False        ' So ermitteln Sie überflüssige Aufrufe

        ''' <summary>
        ''' ControlValue is cleared only on the first disposing call; later calls just leave the
        ''' flag set.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ControlValue = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in "Dispose(ByVal disposing As Boolean)" ein.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
