Imports System.ComponentModel
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.ObjectModel

Namespace NorlaRix.Cln

#Region "Interfaces"

   ''' <summary>
   ''' Hidden from IntelliSense by EditorBrowsable Never; the members stay callable from code.
   ''' </summary>
   Public Interface IBoxListItem
      <EditorBrowsable(EditorBrowsableState.Never)>
      ReadOnly Property NamePrefix() As String
      <EditorBrowsable(EditorBrowsableState.Never)>
      Property Box() As Data.DataBox
   End Interface

   ''' <summary>
   ''' Inheriting IEnumerator(Of T) adds Current, MoveNext, Reset and Dispose to what implementers
   ''' must provide.
   ''' </summary>
   Public Interface IBoxList(Of T)
      Inherits IEnumerator(Of T)

      ''' <summary>
      ''' Shadows hides any inherited member of the same name; these members mirror List(Of T).
      ''' </summary>
      Shadows Sub Add(Item As T)
      Shadows Function AsReadOnly() As ReadOnlyCollection(Of T)
      Shadows Sub Clear()
#Disable Warning BC42123 ' 'Contains' muss mit dem Schlüsselwort 'Shadows' markiert werden, da es einen überladbaren Member überschattet, der im übergeordneten Typ definiert ist.
      Shadows Function Contains(Item As T) As Boolean
#Enable Warning BC42123 ' 'Contains' muss mit dem Schlüsselwort 'Shadows' markiert werden, da es einen überladbaren Member überschattet, der im übergeordneten Typ definiert ist.
      ''' <summary>
      ''' Returning List(Of T).Enumerator ties implementations to a List(Of T) underneath.
      ''' </summary>
      Shadows Function GetEnumerator() As List(Of T).Enumerator
      Shadows Function IndexOf(Item As T) As Integer
      Shadows Function Remove(Item As T) As Boolean
      Shadows Sub RemoveAt(Index As Integer)
      Shadows Function ToArray() As T()
      ''' <summary>
      ''' Save has a parameterless form and one that takes a FileName.
      ''' </summary>
      Function Save() As Boolean
      Function Save(FileName As String) As Boolean
   End Interface

   ''' <summary>
   ''' Like IBoxListItem, plus KeyName and a settable String Key.
   ''' </summary>
   Public Interface IKeyedBoxListItem
      <EditorBrowsable(EditorBrowsableState.Never)>
      ReadOnly Property NamePrefix As String
      <EditorBrowsable(EditorBrowsableState.Never)>
      ReadOnly Property KeyName As String
      <EditorBrowsable(EditorBrowsableState.Never)>
      Property Key As String
      <EditorBrowsable(EditorBrowsableState.Never)>
      Property Box As Data.DataBox
   End Interface

   Public Interface IKeyedBoxList(Of T)
      Inherits IEnumerator(Of T)

      Shadows Sub Add(Item As T)
      Shadows Function AsReadOnly() As ReadOnlyCollection(Of T)
      Shadows Sub Clear()
#Disable Warning BC42123 ' 'Contains' muss mit dem Schlüsselwort 'Shadows' markiert werden, da es einen überladbaren Member überschattet, der im übergeordneten Typ definiert ist.
      Shadows Function Contains(Item As T) As Boolean
#Enable Warning BC42123 ' 'Contains' muss mit dem Schlüsselwort 'Shadows' markiert werden, da es einen überladbaren Member überschattet, der im übergeordneten Typ definiert ist.
      ''' <summary>
      ''' Looks items up by their String key.
      ''' </summary>
      Function ContainsKey(Key As String) As Boolean
      Shadows Function GetEnumerator() As List(Of T).Enumerator
      Shadows Function IndexOf(Item As T) As Integer
      Shadows Function Remove(Item As T) As Boolean
      Shadows Sub RemoveAt(Index As Integer)
      Shadows Function ToArray() As T()
      Function Save() As Boolean
      Function Save(FileName As String) As Boolean
   End Interface


   ''' <summary>
   ''' Raises events on add, assign, remove, clear and sort, besides a general Changed event.
   ''' </summary>
   Public Interface IGenericList(Of T)
      Inherits IEnumerator(Of T)

      Event Sorted(sender As Object, e As EventArgs)
      Event ItemAdded(sender As Object, e As GenericListEventArgs(Of T))
      Event ItemAssigned(sender As Object, e As GenericListEventArgs(Of T))
      Event ItemRemoved(sender As Object, e As GenericListEventArgs(Of T))
      Event Cleared(sender As Object, e As EventArgs)
      Event Changed(sender As Object, e As EventArgs)

      Shadows Sub Add(Item As T)
      ''' <summary>
      ''' Of these lists, only this one offers Insert.
      ''' </summary>
      Shadows Sub Insert(Index As Integer, Item As T)
      Shadows Function AsReadOnly() As ReadOnlyCollection(Of T)
      Shadows Sub Clear()
#Disable Warning BC42123 ' 'Contains' muss mit dem Schlüsselwort 'Shadows' markiert werden, da es einen überladbaren Member überschattet, der im übergeordneten Typ definiert ist.
      Shadows Function Contains(Item As T) As Boolean
#Enable Warning BC42123 ' 'Contains' muss mit dem Schlüsselwort 'Shadows' markiert werden, da es einen überladbaren Member überschattet, der im übergeordneten Typ definiert ist.
      Shadows Function GetEnumerator() As List(Of T).Enumerator
      Shadows Function IndexOf(Item As T) As Integer
      Shadows Function Remove(Item As T) As Boolean
      Shadows Sub RemoveAt(Index As Integer)
      Shadows Function ToArray() As T()
      ''' <summary>
      ''' Sort without a comparer or with an IComparer(Of T).
      ''' </summary>
      Shadows Sub Sort()
      Shadows Sub Sort(Comparer As IComparer(Of T))
   End Interface

#End Region

End Namespace
