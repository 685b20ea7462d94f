' Extends the combo box with list filling, case-insensitive selection by text, and undo support.
' When an UnDoMaster is assigned, gaining focus records the selected index and text as the before
' state, and losing focus records them as the after state. UnDo later restores a state read from
' the undo item's Value. Undo recording stays off until UnDoMaster is set to a non-null value.
Namespace Standard
 
 Public Class ComboBox : Inherits Windows.Forms.ComboBox : Implements UnDo.IUndoableObject
    ''' <summary>
    ''' Replaces all items, so an empty array leaves the list empty.
    ''' </summary>
    Public Sub Fill(ByVal Lines() As String)
       Me.Items.Clear()
       For Each Line As String In Lines
          Me.Items.Add(Line)
       Next
    End Sub
   ''' <summary>
   ''' Only each entry's Text is stored, so selecting by object later matches on that text alone.
   ''' </summary>
   Public Sub Fill(ByVal List() As cc.NorlaRix.Text.ITextPropertyObject)
      Me.Clear()
      For Each Entry As cc.NorlaRix.Text.ITextPropertyObject In List
         Me.Items.Add(Entry.Text)
      Next
   End Sub
   Public Shadows Sub Clear()
      Me.Items.Clear()
   End Sub

   Public ReadOnly Property Count() As Integer
      Get
         Return Me.Items.Count
      End Get
   End Property

   <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property IsEmpty() As Boolean
      Get
         Return Me.Items.Count = 0
      End Get
   End Property

   <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property IsOneSelected() As Boolean
      Get
         Return Me.SelectedIndex >= 0
      End Get
   End Property
   Public Function SelectItem(ByVal Text As String) As Boolean
      ' Empty text never matches. Otherwise the first item whose string form equals Text, ignoring
      ' case under the current culture, is selected; for example "abc" selects an item "ABC".
      If Text <> "" Then
         For Cnt As Integer = 0 To Me.Items.Count - 1
            If Me.Items(Cnt).ToString.Equals(Text, StringComparison.CurrentCultureIgnoreCase) Then
               Me.SelectedIndex = Cnt
               Return True
            End If
         Next
      End If
      ' Nothing converts to False for a Boolean result.
      Return Nothing
   End Function
   Public Function SelectItem(ByVal Item As cc.NorlaRix.Text.ITextPropertyObject) As Boolean

      ' A null item falls through and the function returns False.
      If Not Item Is Nothing Then Return Me.SelectItem(Item.Text)
   End Function
   Public Sub SelectFirst()
      If Not Me.IsEmpty Then Me.SelectedIndex = 0
   End Sub

   Public Sub UnDo(ByVal Item As UnDo.IUnDoInfo) Implements UnDo.IUndoableObject.UnDo
      Dim TempInfo As UnDoInfo = CType(Item.Value, UnDoInfo)
      ' Index is set before Text so the saved text, which may differ from the item's text, is what
      ' stays shown.
      Me.SelectedIndex = TempInfo.Index
      Me.Text = TempInfo.Text
   End Sub
   Private Class UnDoInfo : Implements UnDo.IUnDoComparer
      Public Text As String
      Public Index As Integer

      ''' <summary>
      ''' Reports a change unless both the index and the text match.
      ''' </summary>
      Public Function IsChanged(ByVal A As Object, ByVal B As Object) As Boolean Implements UnDo.IUnDoComparer.IsChanged
         Return Not (A.Index = B.Index AndAlso A.Text = B.Text)
      End Function

        
    End Class
    Public Property UnDoText() As String Implements UnDo.IUndoableObject.UnDoText
      Get
         Return Me.mUnDoText
      End Get
      Set(ByVal value As String)
         Me.mUnDoText = value
      End Set
   End Property
   Private mUnDoText As String
   Private HasUnDo As Boolean
   Private mUnDoMaster As UnDo.UnDoMaster
   Public Property UnDoMaster() As UnDo.UnDoMaster Implements UnDo.IUndoableObject.UnDoMaster
      Get
         Return Me.mUnDoMaster
      End Get
      Set(ByVal value As UnDo.UnDoMaster)
         Me.mUnDoMaster = value
         ' HasUnDo records whether a master exists so UpDateUndo can skip recording.
         Me.HasUnDo = (value IsNot Nothing)
      End Set
   End Property
   Sub New()
      MyBase.New()
   End Sub
   Private Sub ComboBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
      Me.UpDateUndo(True)
   End Sub

   Private Sub ComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
      Me.UpDateUndo(False)
   End Sub
   Private Sub ComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SelectedIndexChanged
   End Sub
   Private Sub UpDateUndo(ByVal IsGot As Boolean)
      If HasUnDo Then
         ' A new snapshot for each focus change keeps the before and after states as separate
         ' objects.
         Dim MyTempInfo As New UnDoInfo
         MyTempInfo.Index = Me.SelectedIndex
         MyTempInfo.Text = Me.Text
         If IsGot Then
            Me.UnDoMaster.SetBefore(Me, MyTempInfo, MyTempInfo)
         Else
            Me.UnDoMaster.SetAfter(Me, MyTempInfo, MyTempInfo)
         End If
      End If
    End Sub
 End Class
End Namespace
