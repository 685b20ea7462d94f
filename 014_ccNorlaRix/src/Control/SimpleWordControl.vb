' Hosts a rich-text editor inside a user control. When IsAIEnabled is set, Fill asks event
' handlers for an external control and editor through the info event; otherwise it creates an
' editor locally. Fill must run before the editor exists, so a toolbar setting made earlier is
' buffered and applied at the end of Fill. Change tracking and change events pass through from the
' inner editor, and Quit tears down the hosted controls before disposing.
Imports NorlaRix.Controls
Imports TXTextControl
Namespace Control
Public Class SimpleWordControl
    Inherits UserControl
    Implements IChangeableControl

#Region "propriétés"

    ''' <summary>
    ''' Set only when a handler supplies a control in Fill; Quit detaches it and calls Quit on it.
    ''' </summary>
    Private AIControl As System.Windows.Forms.Control

    ''' <summary>
    ''' Stays False until Fill runs, and until then the SimpleWordEditor property returns Nothing
    ''' instead of creating an editor.
    ''' </summary>
    Private IsFilled As Boolean


    <ComponentModel.Browsable(True),
        ComponentModel.Category("Advanced")>
    Public Property IsAIEnabled As Boolean = False

#Region "Toolbar"

    Private mIsHideToolbar As Boolean

    ''' <summary>
    ''' Records that a value arrived before any editor existed, so Fill can apply mIsHideToolbar
    ''' only in that case.
    ''' </summary>
    Private IsHideToolbarSet As Boolean

    <ComponentModel.Browsable(False),
        System.ComponentModel.DesignerSerializationVisibilityAttribute(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property IsHideToolBar As Boolean
        Get
            ' Before Fill the property returns Nothing, so reads and writes use the buffered
            ' field.
            If SimpleWordEditor Is Nothing Then
                Return mIsHideToolbar
            Else
                Return SimpleWordEditor.IsHideToolBar
            End If
        End Get
        Set(value As Boolean)
            If SimpleWordEditor Is Nothing Then
                mIsHideToolbar = value
                IsHideToolbarSet = True
            Else
                SimpleWordEditor.IsHideToolBar = value
            End If
        End Set
    End Property

#End Region

#Region "SimpleWordEditor"

    Private WithEvents mSimpleWordEditor As SimpleWordEditor


    Public ReadOnly Property SimpleWordEditor As SimpleWordEditor
        Get
            ' The editor is created lazily, only after Fill has set IsFilled and only if a handler
            ' did not already supply one.
            If mSimpleWordEditor Is Nothing AndAlso IsFilled Then
                mSimpleWordEditor = New SimpleWordEditor()
                '
                'SimpleWordEditor
                '
                mSimpleWordEditor.Dock = System.Windows.Forms.DockStyle.Fill
                mSimpleWordEditor.Name = "SimpleWordEditor"
                mSimpleWordEditor.TabIndex = 0
                mSimpleWordEditor.ViewMode = TXTextControl.ViewMode.Normal
                Controls.Add(mSimpleWordEditor)
            End If
            Return mSimpleWordEditor
        End Get
    End Property

#End Region

#End Region

#Region "Fill/Quit"

    Sub New()
        InitializeComponent()
    End Sub
    Public Sub Fill()
        If IsAIEnabled Then
            Dim Args As New SimpleWordControlAIArgs
            Dim e As New InfoBeforeEventArgs("GetAIEditor", Args)
            ' Handlers may cancel the before-info call, which skips the after-info call; either
            ' way e.Value is read next.
            cc.My.SystemMaster.Events.DoBeforeInfo(e)
            If Not e.Cancel Then
                cc.My.SystemMaster.Events.DoAfterInfo(e)
            End If
            Args = TryCast(e.Value, SimpleWordControlAIArgs)
            If Args IsNot Nothing Then
                If Args.AIControl IsNot Nothing Then
                    AIControl = Args.AIControl
                    ' Assigning the WithEvents field hooks the supplied editor's change events to
                    ' the handlers below.
                    mSimpleWordEditor = Args.SimpleWordEditor
                    AIControl.Dock = DockStyle.Fill
                    AIControl.Parent = Me
                    ' Clears the args fields so the args object no longer holds the controls.
                    Args.AIControl = Nothing
                    Args.SimpleWordEditor = Nothing
                    Args = Nothing
                End If
            End If
        End If
        ' Must be set before the property is read so the getter creates the editor.
        IsFilled = True
        ' Fill is called only on a locally created editor, not on one supplied by a handler.
        If mSimpleWordEditor Is Nothing Then
            SimpleWordEditor.Fill()
        End If


        If IsHideToolbarSet Then
            SimpleWordEditor.IsHideToolBar = mIsHideToolbar
        End If
    End Sub


    Public Sub Quit()

        If AIControl IsNot Nothing Then
            Try
                AIControl.Parent = Nothing
                Dim aiObject As Object = AIControl
                ' Late-bound call; any exception, such as a missing Quit method, is swallowed so
                ' teardown continues.
                aiObject.Quit()
            Catch ex As Exception

            End Try
            AIControl = Nothing
        End If
        
        If mSimpleWordEditor IsNot Nothing Then
            mSimpleWordEditor.Quit()
            mSimpleWordEditor = Nothing
        End If
        ' Dispose runs only after the hosted controls have been quit and released.
        MyBase.Dispose()
    End Sub


#End Region

#Region "Control WordEditor et Changed control"

    Public Sub SetSaved() Implements IChangeableControl.SetSaved
        ' Does nothing if Fill has not created or received an editor.
        If mSimpleWordEditor IsNot Nothing Then
            mSimpleWordEditor.SetSaved()
        End If
    End Sub

#Region "changed Control"

    Private Sub mSimpleWordEditor_AfterValueChange(sender As Object, e As EventArgs) Handles mSimpleWordEditor.AfterValueChange
        ' Re-raised with this control as sender.
        RaiseEvent AfterValueChange(Me, e)
    End Sub

    Private Sub mSimpleWordEditor_AfterChange(sender As Object, e As ChangeEventArgs) Handles mSimpleWordEditor.AfterChange
        RaiseEvent AfterChange(Me, e)
    End Sub
    Public Event AfterValueChange(sender As Object, e As EventArgs) Implements IChangeableControl.AfterValueChange

    Public ReadOnly Property IsChanged As Boolean Implements IChangeableControl.IsChanged
        Get
            If mSimpleWordEditor IsNot Nothing Then
                Return mSimpleWordEditor.IsChanged
            End If
            ' Before an editor exists the control reports no changes.
            Return False
        End Get
    End Property
    Public Sub DoAfterChange() Implements IChangeableControl.DoAfterChange
        RaiseEvent AfterChange(Me, New ChangeEventArgs(IsChanged))
    End Sub
    Public Event AfterChange(sender As Object, e As ChangeEventArgs) Implements IChangeableControl.AfterChange

#End Region

#End Region
End Class

''' <summary>
''' Passed to the "GetAIEditor" handlers, which fill in both fields for Fill to take over.
''' </summary>
Public Class SimpleWordControlAIArgs
    Public AIControl As System.Windows.Forms.Control
    Public SimpleWordEditor As SimpleWordEditor
End Class
End Namespace
