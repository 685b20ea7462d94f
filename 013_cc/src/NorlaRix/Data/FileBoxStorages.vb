' Holds three keyed collections. YearFileBoxes keeps one FileBox per year and creates it on
' demand, with its directory and file taken from BaseDir. ObjectBags maps objects, compared by
' reference, to Bag instances and creates a bag on lookup. ObjectStore is a Hashtable. Both
' ObjectBags and ObjectStore empty themselves on Dispose or Quit, and ObjectBags also disposes
' each bag.
Namespace NorlaRix.Data

  Partial Public Class YearFileBoxes
    Inherits FileBoxes

    Public ReadOnly BaseDir As Dir
    Public ReadOnly FileName As String
    Public ReadOnly BoxName As String

    Public Sub New(ByVal BaseDir As Dir, ByVal FileName As String, ByVal BoxName As String)
      MyBase.New
      Me.BaseDir = BaseDir
      Me.FileName = FileName
      Me.BoxName = BoxName
      Me.BaseDir.Create(True)
    End Sub

    ''' <summary>
    ''' Linear search that returns the first box with that year, or Nothing.
    ''' </summary>
    Public Function GetByYear(ByVal Year As Integer) As FileBox
      For Each fb As FileBox In Me
        If (fb.Year = Year) Then
          Return fb
        End If
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Get-or-create. A new box is named BoxName and gets the year's Dir, created first, then the
    ''' file FileName inside it and the collection's IsAutoRefresh setting. It is then added, so
    ''' later calls return the same box.
    ''' </summary>
    Public Function GetFileBox(ByVal Year As Integer) As FileBox
      Dim fb As FileBox = GetByYear(Year)
      If (fb Is Nothing) Then
        fb = New FileBox(Me.BoxName, Year)
        Dim d As Dir = Me.BaseDir(Year.ToString())
        d.Create(True)
        fb.File = d.File(Me.FileName)
        fb.IsAutoRefresh = Me.IsAutoRefresh
        Me.Add(fb)
      End If
      Return fb
    End Function

    Public Function GetBox(ByVal Year As Integer) As DataBox
      Dim fb As FileBox = GetFileBox(Year)
      Return fb.Box
    End Function

  End Class


  Public Class ObjectBags
    Inherits List(Of Bag)
    Implements IDisposable

    ''' <summary>
    ''' Disposes every bag before emptying the list.
    ''' </summary>
    Public Overloads Sub Clear()
      For Each bag As Bag In Me
        bag.Dispose()
      Next
      MyBase.Clear()
    End Sub

    ''' <summary>
    ''' The getter never returns Nothing: an unknown key, matched with Is, gets a new Bag that is
    ''' added to the list.
    ''' </summary>
    Default Public Overloads Property Item(ByVal KeyObject As Object) As Bag
      Get
        For Each bag As Bag In Me
          If (bag.KeyObject Is KeyObject) Then
            Return bag
          End If
        Next
        Dim bag1 As New Bag
        bag1.KeyObject = KeyObject
        Me.Add(bag1)
        Return bag1
      End Get
      Set(ByVal value As Bag)
        ' Because the getter creates a bag when one is missing, bag1 is always set here: Nothing
        ' clears and removes the key's bag, and any other value is copied into it with FromBag.
        Dim bag1 As Bag = Me(KeyObject)
        If (value Is Nothing) Then
          If (Not bag1 Is Nothing) Then
            bag1.Clear()
            Me.Remove(bag1)
          End If
        Else
          If (Not bag1 Is Nothing) Then
            bag1.FromBag(value)
          Else
            value.KeyObject = KeyObject
            Me.Add(value)
          End If
        End If
      End Set
    End Property

    Public Sub Quit()
      Me.Dispose()
    End Sub

    Private disposedValue As Boolean

    'IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' Clears, and so disposes the bags, only on the first call; later calls do nothing.
      If Not Me.disposedValue Then
        If disposing Then
          Me.Clear()
        End If
      End If
      Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class


  Public Class ObjectStore
    Inherits Hashtable
    Implements IDisposable

    Public Sub Quit()
      Me.Dispose()
    End Sub

    Private disposedValue As Boolean

    'IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' Empties the table only on the first call; the stored objects themselves are not disposed.
      If Not Me.disposedValue Then
        If disposing Then
          Me.Clear()
        End If
      End If
      Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class

End Namespace
