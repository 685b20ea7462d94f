' Records undo and redo entries for objects implementing IUndoableObject. An edit is captured
' either by a SetBefore/SetAfter pair, which keeps a pending snapshot per owner and records an
' entry only when the comparer reports a change, or directly by AddUnDo. Both lists hold the
' newest entry at index 0 and are capped at MaxItems. UnDo and ReDo move the front entry between
' the lists and hand it to the owner's UnDo method. AddUnDo, UnDo, ReDo and a non-empty Clear
' raise UnDoChanged.
Imports System.Collections.Generic

Namespace UnDo
    ''' <summary>
    ''' If Objects have to check for UnDo they can use this Class
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UnDoMaster
        ''' <summary>
        ''' True only while UnDo or ReDo runs, so edits the owner records while restoring a value
        ''' add no entry and do not clear the redo list.
        ''' </summary>
        Private OnUnDo As Boolean
        ''' <summary>
        ''' Maximum length of each of the two lists; the parameterless constructor uses 100.
        ''' </summary>
        Public ReadOnly MaxItems As Integer
        Public Sub New()
            Me.New(100)
        End Sub
        Public Sub New(ByVal MaxItems As Integer)
            Me.MaxItems = MaxItems
            UnDoList = New UnDoInfoList
            ReDoList = New UnDoInfoList
            Owners = New OwnerList
        End Sub

        Public Sub SetBefore(ByVal Owner As IUndoableObject, Value As String)
            SetBefore(Owner, Value, String.Empty)
        End Sub

        ''' <summary>
        ''' String values get an UnDoStringComparer, which the change check in SetAfter later uses.
        ''' </summary>
        Public Sub SetBefore(ByVal Owner As IUndoableObject, Value As String, Text As String)
            Dim Info As New UnDoInfo(Owner, Value, New UnDoStringComparer, Text)
            ' Replaces any snapshot still pending for this owner, so only the latest SetBefore
            ' before a SetAfter counts.
            Me.BeforeInfo(Owner) = Info
        End Sub

        Public Sub SetBefore(ByVal Owner As IUndoableObject, Value As Object, Comparer As IUnDoComparer)
            SetBefore(Owner, Value, Comparer, String.Empty)
        End Sub

        Public Sub SetBefore(ByVal Owner As IUndoableObject, Value As Object, Comparer As IUnDoComparer, Text As String)
            Dim Info As New UnDoInfo(Owner, Value, Comparer, Text)
            Me.BeforeInfo(Owner) = Info
        End Sub

        ''' <summary>
        ''' The pending before-snapshot for an owner, or Nothing when none is waiting; the setter
        ''' adds the single entry per owner or overwrites it.
        ''' </summary>
        Default Public Property BeforeInfo(ByVal Owner As IUndoableObject) As IUnDoInfo
            Get
                If Owners.ContainsKey(Owner) Then
                    Return Owners(Owner)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As IUnDoInfo)
                If Owners.ContainsKey(Owner) Then
                    Owners(Owner) = Value
                Else
                    Owners.Add(Owner, Value)
                End If
            End Set
        End Property

        Public Sub SetAfter(ByVal Owner As IUndoableObject, Value As String)
            SetAfter(Owner, Value, String.Empty)
        End Sub

        Public Sub SetAfter(ByVal Owner As IUndoableObject, Value As String, Text As String)
            Dim Info As New UnDoInfo(Owner, Value, New UnDoStringComparer, Text)
            Me.AfterInfo(Owner) = Info
        End Sub

        Public Sub SetAfter(ByVal Owner As IUndoableObject, Value As Object, Comparer As IUnDoComparer)
            SetAfter(Owner, Value, Comparer, String.Empty)
        End Sub

        Public Sub SetAfter(ByVal Owner As IUndoableObject, Value As Object, Comparer As IUnDoComparer, Text As String)
            Dim Info As New UnDoInfo(Owner, Value, Comparer, Text)
            Me.AfterInfo(Owner) = Info
        End Sub

        ''' <summary>
        ''' The getter returns the same pending before-snapshot as BeforeInfo; after-values are kept
        ''' only in AfterInfos.
        ''' </summary>
        Public Property AfterInfo(ByVal Owner As IUndoableObject) As IUnDoInfo
            Get
                If Owners.ContainsKey(Owner) Then
                    Return Owners(Owner)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As IUnDoInfo)
                ' Does nothing without an earlier SetBefore. Only the Value of the new info is
                ' used, to compare against the stored snapshot. If it changed, the stored
                ' before-info goes onto the undo list; either way the pending snapshot is discarded.
                If Owners.ContainsKey(Owner) Then
                    Dim OldInfo As IUnDoInfo = Owners(Owner)
                    ' Example: SetBefore(Owner, "abc") followed by SetAfter(Owner, "abd") records
                    ' the "abc" info and keeps "abd" for ReDo, while SetAfter(Owner, "abc")
                    ' records nothing.
                    If OldInfo.IsChanged(Value.Value) Then
                        AfterInfos(OldInfo) = Value
                        AddUnDo(OldInfo)
                    End If
                    Owners.Remove(Owner)
                End If
            End Set
        End Property

        Public Sub AddUnDo(ByVal Owner As IUndoableObject, ByVal Value As Object)
            AddUnDo(New UnDoInfo(Owner, Value))
        End Sub

        Public Sub AddUnDo(ByVal Owner As IUndoableObject, ByVal Value As Object, Text As String)
            AddUnDo(New UnDoInfo(Owner, Value, Text))
        End Sub


        ''' <summary>
        ''' Every recorded entry goes to the front of the undo list, and the redo history is dropped
        ''' because it no longer follows from the current state.
        ''' </summary>
        Public Sub AddUnDo(ByVal Item As IUnDoInfo)
            If OnUnDo Then Exit Sub
            Insert(UnDoList, Item)
            ReDoList.Clear()
            RaiseEvent UnDoChanged(Me, New UnDoEventArgs(Me))
        End Sub

        ''' <summary>
        ''' Scans from index 0, the newest entry, so only the owner's most recent undo entry is
        ''' removed.
        ''' </summary>
        Private Sub RemoveLastValue(ByVal Owner As IUndoableObject)
            For Each Item As IUnDoInfo In UnDoList
                If Item.Owner Is Owner Then
                    RemoveUnDo(Item)
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the value of the owner's most recent undo entry, or Nothing if the list has none
        ''' for it.
        ''' </summary>
        Public Function LastUnDoValue(ByVal Owner As IUndoableObject) As Object
            For Each Item As IUnDoInfo In UnDoList
                If Item.Owner Is Owner Then
                    Return Item.Value
                End If
            Next
            Return Nothing
        End Function

        Public Sub Clear()
            ' Taken before clearing so the event fires only when undo or redo history is lost;
            ' dropping only pending snapshots raises nothing.
            Dim HasUnDo As Boolean = (UnDoList.Count > 0) OrElse (ReDoList.Count > 0)
            UnDoList.Clear()
            ReDoList.Clear()
            Owners.Clear()
            AfterInfos.Clear()
            If HasUnDo Then RaiseEvent UnDoChanged(Me, New UnDoEventArgs(Me))
        End Sub

        Public Sub UnDo()
            If UnDoList.Count = 0 Then Exit Sub
            OnUnDo = True
            ' Index 0 holds the newest edit; it moves to the front of the redo list, and the owner
            ' then restores the before-value it carries.
            Dim Item As IUnDoInfo = UnDoList.Item(0)
            RemoveUnDo(Item)
            Insert(ReDoList, Item)
            ' Runs with OnUnDo set, so any AddUnDo or SetAfter that the owner triggers here adds
            ' no entry.
            Item.Owner.UnDo(Item)
            RaiseEvent UnDoChanged(Me, New UnDoEventArgs(Me))
            OnUnDo = False
        End Sub

        Public Sub ReDo()
            If ReDoList.Count = 0 Then Exit Sub
            OnUnDo = True
            ' The entry goes back to the front of the undo list, so alternating UnDo and ReDo
            ' moves the same entry back and forth.
            Dim Item As IUnDoInfo = ReDoList.Item(0)
            ReDoList.Remove(Item)
            Insert(UnDoList, Item)
            ' ReDo calls the same Owner.UnDo method as UnDo, passing the value the edit left, which
            ' SetAfter recorded. An entry added by AddUnDo alone has none and passes its own value.
            Item.Owner.UnDo(If(AfterInfos.ContainsKey(Item), AfterInfos(Item), Item))
            RaiseEvent UnDoChanged(Me, New UnDoEventArgs(Me))
            OnUnDo = False
        End Sub

        ''' <summary>
        ''' Drops the oldest entry at the end when the list is full. Example: with MaxItems 100 and
        ''' 100 entries, index 99 is removed and the new entry becomes index 0, leaving 100.
        ''' </summary>
        Private Sub Insert(ByVal List As UnDoInfoList, ByVal Item As IUnDoInfo)
            If List.Count = MaxItems Then List.Remove(List.Item(MaxItems - 1))
            List.Insert(0, Item)
        End Sub

        Private Sub RemoveUnDo(ByVal Item As IUnDoInfo)
            UnDoList.Remove(Item)
        End Sub

        Public ReadOnly Property CanUnDo() As Boolean
            Get
                Return UnDoList.Count > 0
            End Get
        End Property

        Public ReadOnly Property CanReDo() As Boolean
            Get
                Return ReDoList.Count > 0
            End Get
        End Property

        Private mUnDoInfos As UnDoInfosList
        ''' <summary>
        ''' Created on first read and reused; as a wrapper over UnDoList it reflects later changes
        ''' rather than a snapshot.
        ''' </summary>
        Public ReadOnly Property UnDoInfos() As UnDoInfosList
            Get
                If mUnDoInfos Is Nothing Then mUnDoInfos = New UnDoInfosList(UnDoList)
                Return mUnDoInfos
            End Get
        End Property

        Private mReDoObjects As UnDoInfosList
        Public ReadOnly Property ReDoObjects() As UnDoInfosList
            Get
                If mReDoObjects Is Nothing Then mReDoObjects = New UnDoInfosList(ReDoList)
                Return mReDoObjects
            End Get
        End Property

        Private Class UnDoInfoList
            Inherits List(Of IUnDoInfo)
        End Class

        Private Class OwnerList
            Inherits Dictionary(Of IUndoableObject, IUnDoInfo)
        End Class

        Private UnDoList As UnDoInfoList
        Private ReDoList As UnDoInfoList
        ''' <summary>
        ''' Holds at most one pending before-snapshot per owner, filled by SetBefore and emptied by
        ''' SetAfter or Clear.
        ''' </summary>
        Private Owners As OwnerList
        ''' <summary>
        ''' The after-info of each edit recorded through SetAfter, keyed by its before-info.
        ''' </summary>
        Private AfterInfos As New Dictionary(Of IUnDoInfo, IUnDoInfo)
        Public Event UnDoChanged(sender As Object, e As UnDoEventArgs)

    End Class

    ''' <summary>
    ''' One recorded value for an owner, with optional caption text and an optional comparer that
    ''' decides whether a later value differs.
    ''' </summary>
    Public Class UnDoInfo
        Implements IUnDoInfo
        Private Comparer As IUnDoComparer
        ''' <summary>
        ''' Without a comparer, IsChanged can only detect a difference between two strings; AddUnDo
        ''' uses the constructors that take none.
        ''' </summary>
        Public Sub New(ByVal Owner As IUndoableObject, ByVal Value As Object)
            mOwner = Owner
            mValue = Value
        End Sub

        Public Sub New(ByVal Owner As IUndoableObject, ByVal Value As Object, Text As String)
            mOwner = Owner
            mValue = Value
            mText = Text
        End Sub

        Public Sub New(ByVal Owner As IUndoableObject, ByVal Value As Object, Comparer As IUnDoComparer)
            mOwner = Owner
            mValue = Value
            Me.Comparer = Comparer
        End Sub

        Public Sub New(ByVal Owner As IUndoableObject, ByVal Value As Object, Comparer As IUnDoComparer, Text As String)
            mOwner = Owner
            mValue = Value
            Me.Comparer = Comparer
            mText = Text
        End Sub
        Private mOwner As IUndoableObject
        Public ReadOnly Property Owner() As IUndoableObject Implements IUnDoInfo.Owner
            Get
                Return mOwner
            End Get
        End Property
        Private mValue As Object
        Public ReadOnly Property Value() As Object Implements IUnDoInfo.Value
            Get
                Return mValue
            End Get
        End Property
        Private mText As String
        Public ReadOnly Property Text As String Implements IUnDoInfo.Text
            Get
                Return mText
            End Get
        End Property

        ''' <summary>
        ''' Joins the owner's UnDoText and this entry's Text with ": ", and falls back to the
        ''' value's text only when both are empty. Example: "Name" and "renamed" give "Name:
        ''' renamed", "Name" alone gives "Name: ", and two empty texts with value 5 give "5".
        ''' </summary>
        Public Function GetCaption() As String Implements IUnDoInfo.GetCaption
            Dim Text As String = Owner.UnDoText
            ' In Visual Basic, Nothing compares as an empty string, so this is False both for an
            ' empty string and for Nothing.
            If Text > "" Then Text &= ": "
            If Me.Text > "" Then Text &= Me.Text
            If Text = "" AndAlso Not Value Is Nothing Then Text = Value.ToString
            Return Text
        End Function

        ''' <summary>
        ''' The comparer decides if one is present; otherwise two strings are compared with =, and
        ''' any other pair counts as unchanged.
        ''' </summary>
        Public Function IsChanged(ByVal Value As Object) As Boolean Implements IUnDoInfo.IsChanged
            If Not Comparer Is Nothing Then
                Return Comparer.IsChanged(Me.Value, Value)
            ElseIf TypeOf Me.Value Is String AndAlso TypeOf Value Is String Then
                Return Not Me.Value = Value
            Else
                Return False
            End If
        End Function

    End Class

    ''' <summary>
    ''' If the Comparer is not given default then the UnDoInfo will compare with = Operator 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UnDoStringComparer
        Implements IUnDoComparer
        Public Function IsChanged(ByVal ValueA As Object, ByVal ValueB As Object) As Boolean Implements IUnDoComparer.IsChanged
            Return Not ValueA = ValueB
        End Function
    End Class

End Namespace
