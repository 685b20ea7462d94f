Imports cc.NorlaRix.Build
Imports cc.NorlaRix.Data

Namespace AI
    ''' <summary>
    ''' A version of the edited text: what made it (Creation: compose, improve, translate, save
    ''' version), from which prompt (CreationText), and when. It is its own tree item.
    ''' </summary>
    Public Class AIHistoryEntry
        Implements ITreeItem

        Public Class Texts
            Public Shared Creation As String = [To].Language("Erstellung", "Creazione", "Creation")
            Public Shared History As String = [To].Language("Verlauf", "Cronologia", "History")
        End Class

        Public ReadOnly Parent As AIHistoryEntrys
        Private mName As String
        Public Creation As String
        Public CreationText As String
        Public Text As String
        Public Time As Date

        Public Sub New(Parent As AIHistoryEntrys)
            Me.Parent = Parent
        End Sub

        Public ReadOnly Property Name As String Implements ITreeItem.Name
            Get
                If mName = String.Empty Then mName = My.AIMaster.GetNewId()
                Return mName
            End Get
        End Property

        ''' <summary>
        ''' Takes the entry out of its history and saves the history.
        ''' </summary>
        Public Sub Delete()
            Parent.Remove(Me)
            Parent.IsChanged = True
            Parent.Save()
        End Sub

        Public ReadOnly Property TreeItem As ITreeItem
            Get
                Return Me
            End Get
        End Property

        Private Property TreeText As String Implements ITreeItem.Text
            Get
                Return Creation & "  " & Time.ToString("dd.MM. HH:mm")
            End Get
            Set(value As String)
            End Set
        End Property

        Private Property ImageItem As ImageItem Implements ITreeItem.ImageItem
        Private ReadOnly Property HasSubItems As Boolean Implements ITreeItem.HasSubItems
            Get
                Return False
            End Get
        End Property
        Private ReadOnly Property SubItems As ITreeItems Implements ITreeItem.SubItems
            Get
                Return New TreeItems(Me)
            End Get
        End Property
        Private ReadOnly Property Item As Object Implements ITreeItem.Item
            Get
                Return Me
            End Get
        End Property
        Private ReadOnly Property ParentItem As ITreeItem Implements ITreeItem.ParentItem
            Get
                Return Parent.TreeItem
            End Get
        End Property

        Public Sub FromBox(Box As DataBox)
            mName = Box.TextValue("Name")
            Creation = Box.TextValue("Creation")
            CreationText = Box.TextValue("CreationText")
            Text = Box.TextValue("Text")
            Time = Box.DateValue("Time")
        End Sub

        Public Sub ToBox(Box As DataBox)
            Box.TextValue("Name") = Name
            Box.TextValue("Creation") = Creation
            Box.TextValue("CreationText") = CreationText
            Box.TextValue("Text") = Text
            Box.DateValue("Time") = Time
        End Sub
    End Class

    ''' <summary>
    ''' The history of a profile for the context's document, kept in its own file.
    ''' </summary>
    Public Class AIHistoryEntrys
        Inherits List(Of AIHistoryEntry)

        Public ReadOnly Profile As AIProfile
        Public IsChanged As Boolean

        Public Sub New(Profile As AIProfile)
            Me.Profile = Profile
        End Sub

        Default Public Overloads ReadOnly Property Item(Name As String) As AIHistoryEntry
            Get
                If Name = String.Empty Then Return Nothing
                Return Find(Function(E) E.Name = Name)
            End Get
        End Property

        Private mTreeItem As AIHistoryEntrysItem
        Public ReadOnly Property TreeItem As ITreeItem
            Get
                If mTreeItem Is Nothing Then mTreeItem = New AIHistoryEntrysItem(Me)
                Return mTreeItem
            End Get
        End Property

        ''' <summary>
        ''' Writes a changed history; an empty one removes its file.
        ''' </summary>
        Public Function Save() As Boolean
            If Not IsChanged Then Return False
            Dim File As Data.File = Profile.GetHistoryFile()
            If Count > 0 Then
                Dim Box As DataBox = File.NewBox("AIHistory")
                Box.Boxes.Clear()
                For Each E As AIHistoryEntry In Me
                    E.ToBox(Box.NewBox("AIHistoryEntry"))
                Next
                Save = Box.SaveToFile
                Box.Dispose()
            Else
                Save = File.Delete()
            End If
            IsChanged = False
            Profile.Parent.Context.DoAfterHistorySave(New EventArgs)
        End Function

        Public Sub Load()
            Clear()
            Dim File As Data.File = Profile.GetHistoryFile()
            If File.Exists Then
                Dim Box As DataBox = File.NewBox("AIHistory")
                For Each B As DataBox In Box.Boxes
                    Dim E As New AIHistoryEntry(Me)
                    E.FromBox(B)
                    Add(E)
                Next
                Box.Dispose()
            End If
            IsChanged = False
        End Sub

        ''' <summary>
        ''' The root of the history tree: its entries are the sub-items.
        ''' </summary>
        Private Class AIHistoryEntrysItem
            Implements ITreeItem

            Private ReadOnly Entrys As AIHistoryEntrys
            Private mSubItems As TreeItems

            Public Sub New(Entrys As AIHistoryEntrys)
                Me.Entrys = Entrys
            End Sub

            Public ReadOnly Property Name As String Implements ITreeItem.Name
                Get
                    Return "AIHistory"
                End Get
            End Property
            Public Property Text As String = AIHistoryEntry.Texts.History Implements ITreeItem.Text
            Public Property ImageItem As ImageItem Implements ITreeItem.ImageItem
            Public ReadOnly Property HasSubItems As Boolean Implements ITreeItem.HasSubItems
                Get
                    Return Entrys.Count > 0
                End Get
            End Property
            Public ReadOnly Property SubItems As ITreeItems Implements ITreeItem.SubItems
                Get
                    If mSubItems Is Nothing Then mSubItems = New TreeItems(Me) Else mSubItems.Clear()
                    mSubItems.AddRange(Entrys)
                    Return mSubItems
                End Get
            End Property
            Public ReadOnly Property Item As Object Implements ITreeItem.Item
                Get
                    Return Entrys
                End Get
            End Property
            Public ReadOnly Property ParentItem As ITreeItem Implements ITreeItem.ParentItem
                Get
                    Return Nothing
                End Get
            End Property
        End Class
    End Class
End Namespace
