Imports cc.NorlaRix.Data

Public Enum ValidationTypes
    Empty
    [Error]
    Warning
    Information
    User
End Enum

''' <summary>
''' The child validations of one Validation node.
''' </summary>
Public Class Validations
    Inherits List(Of Validation)

    Public ReadOnly ParentValidation As Validation

    Public Sub New(ByVal ParentValidation As Validation)
        Me.ParentValidation = ParentValidation
    End Sub

    Public Overloads Function Add(ByVal Text As String) As Validation
        Return Add(Nothing, Text)
    End Function

    Public Overloads Function Add(ByVal Control As System.Windows.Forms.Control, ByVal Text As String) As Validation
        Dim Child As New Validation(Me, Control, Text)
        MyBase.Add(Child)
        Return Child
    End Function

    Public Function Has(ByVal Type As ValidationTypes) As Boolean
        For Each Child As Validation In Me
            If Child.Has(Type) Then Return True
        Next
        Return False
    End Function

    Public Function GetCount() As Integer
        Dim Count As Integer
        For Each Child As Validation In Me
            Count += Child.GetCount()
        Next
        Return Count
    End Function

    Public Sub ToBox(ByVal Box As DataBox)
        For Each Child As Validation In Me
            Child.ToBox(Box)
        Next
    End Sub
End Class

''' <summary>
''' A Validation as a tree item: its children are the child validations.
''' </summary>
Public Class ValidationItem
    Implements Build.ITreeItem

    Public ReadOnly Validation As Validation
    Private mImageItem As Build.ImageItem
    Private mSubItems As Build.TreeItems

    Public Sub New(ByVal Validation As Validation)
        Me.Validation = Validation
    End Sub

    Public ReadOnly Property Name As String Implements Build.ITreeItem.Name
        Get
            Return Validation.Name
        End Get
    End Property

    Public Property Text As String Implements Build.ITreeItem.Text
        Get
            Return Validation.ControlText & ": " & Validation.Text
        End Get
        Set(ByVal value As String)
            Validation.Text = value
        End Set
    End Property

    Public Property ImageItem As Build.ImageItem Implements Build.ITreeItem.ImageItem
        Get
            Return mImageItem
        End Get
        Set(ByVal value As Build.ImageItem)
            mImageItem = value
        End Set
    End Property

    Public ReadOnly Property HasSubItems As Boolean Implements Build.ITreeItem.HasSubItems
        Get
            Return Validation.HasChildValidations
        End Get
    End Property

    Public ReadOnly Property SubItems As Build.ITreeItems Implements Build.ITreeItem.SubItems
        Get
            If mSubItems Is Nothing Then
                mSubItems = New Build.TreeItems(Me)
            Else
                mSubItems.Clear()
            End If
            If Validation.HasChildValidations Then
                For Each Child As Validation In Validation.ChildValidations
                    mSubItems.Add(Child.TreeItem)
                Next
            End If
            Return mSubItems
        End Get
    End Property

    Public ReadOnly Property Item As Object Implements Build.ITreeItem.Item
        Get
            Return Validation
        End Get
    End Property

    Public ReadOnly Property ParentItem As Build.ITreeItem Implements Build.ITreeItem.ParentItem
        Get
            If Validation.ParentValidation Is Nothing Then Return Nothing
            Return Validation.ParentValidation.TreeItem
        End Get
    End Property
End Class

''' <summary>
''' Validation is the node raising the event; ChildValidation the node where the change began
''' when the event has climbed up from a child.
''' </summary>
Public Class ValidationEventArgs
    Inherits EventArgs

    Public ReadOnly Validation As Validation
    Public ReadOnly ChildValidation As Validation

    Public Sub New(ByVal Validation As Validation)
        Me.Validation = Validation
    End Sub

    Public Sub New(ByVal Validation As Validation, ByVal ChildValidation As Validation)
        Me.Validation = Validation
        Me.ChildValidation = ChildValidation
    End Sub

    ''' <summary>
    ''' The node where the change began.
    ''' </summary>
    Public Function GetChildValidationX() As Validation
        If ChildValidation IsNot Nothing Then Return ChildValidation
        Return Validation
    End Function
End Class

Public Class ValidationBeforeEventArgs
    Inherits ValidationEventArgs

    Public Cancel As Boolean

    Public Sub New(ByVal Validation As Validation)
        MyBase.New(Validation)
    End Sub

    Public Sub New(ByVal Validation As Validation, ByVal ChildValidation As Validation)
        MyBase.New(Validation, ChildValidation)
    End Sub
End Class
