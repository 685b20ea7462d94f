' Event data built from an UnDoMaster whenever its lists change; UnDoInfosList exposes its undo
' and redo lists to callers as read-only collections.
Imports System.Collections.ObjectModel
Imports System.Collections.Generic

Namespace UnDo
    ''' <summary>
    ''' Encapsulation of the UnDoInfosList (for external not writeable)
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UnDoInfosList
        Inherits ReadOnlyCollection(Of IUnDoInfo)
        Friend Sub New(ByVal List As List(Of IUnDoInfo))
            MyBase.New(List)
        End Sub
    End Class

    Public Class UnDoEventArgs
        Inherits EventArgs
        Public Sub New(ByVal UnDoMaster As UnDoMaster)
            ' CanUnDo and CanReDo are copied here, but UnDoInfos and ReDoObjects are wrappers over
            ' the master's lists, so they also show later changes.
            CanUnDo = UnDoMaster.CanUnDo
            CanReDo = UnDoMaster.CanReDo
            Me.UnDoMaster = UnDoMaster
            Me.UnDoInfos = UnDoMaster.UnDoInfos
            Me.ReDoObjects = UnDoMaster.ReDoObjects
        End Sub
        Public ReadOnly CanUnDo As Boolean
        Public ReadOnly CanReDo As Boolean
        Public ReadOnly UnDoMaster As UnDoMaster
        Public ReadOnly UnDoInfos As UnDoInfosList
        Public ReadOnly ReDoObjects As UnDoInfosList
    End Class
End Namespace
