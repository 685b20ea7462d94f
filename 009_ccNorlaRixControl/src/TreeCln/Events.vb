' Event data for tree item events: one type carries the affected item, another the editor, and a
' derived type adds a Cancel flag.
Namespace TreeCln
    Public Class TreeClnItemEventArgs
        Inherits EventArgs
        Public ReadOnly Item As NorlaRix.Control.TreeCln.ITreeClnItem
        Public Sub New(Item As ITreeClnItem)
            Me.Item = Item
        End Sub
    End Class

    Public Class TreeClnEventArgs
        Inherits EventArgs
        Public Sub New(Editor As ITreeClnEditor)
            mEditor = Editor
        End Sub
        Private mEditor As NorlaRix.Control.TreeCln.ITreeClnEditor
        Public ReadOnly Property Editor As ITreeClnEditor
            Get
                Return mEditor
            End Get
        End Property
    End Class

    Public Class TreeClnCancelEventArgs
        Inherits TreeClnEventArgs
        Public Sub New(Editor As ITreeClnEditor)
            MyBase.New(Editor)
        End Sub
        ''' <summary>
        ''' Starts False; a handler sets it to True so that the code raising the event can read it
        ''' once the handlers return.
        ''' </summary>
        Public Cancel As Boolean
    End Class

End Namespace
