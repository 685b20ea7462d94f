' Exposes a caption panel to the tree editor by forwarding its text to the inner Label. It hands
' itself back as the control that the editor hosts and docks.
Option Explicit On
Imports cc.NorlaRix.Control.TreeCln

Namespace TreeCln
Public Class CaptionPanel : Implements ITreeClnEditorCaptionPanel

    ''' <summary>
    ''' Reads and writes go straight to Label.Text, so the Label must exist before this property is
    ''' used.
    ''' </summary>
    Public Property Text As String Implements ITreeClnEditorCaptionPanel.Text
        Get
            Return Label.Text
        End Get
        Set(value As String)
            Label.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the panel itself, so the editor adds and docks this very instance.
    ''' </summary>
    Public ReadOnly Property Control As System.Windows.Forms.Control Implements ITreeClnEditorCaptionPanel.Control
        Get
            Return Me
        End Get
    End Property

    Private Sub Label_VisibleChanged(sender As Object, e As EventArgs) Handles Label.VisibleChanged
    End Sub

    Private Sub CaptionPanel_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub
End Class
End Namespace
