' A node in a tree of validation results that holds a type, a message Text, the ControlText of its
' field, an optional control and a lazily created collection of child validations. The Set methods
' write Text first and then the type. A real change of type raises BeforeValidation when the type
' becomes Empty and AfterValidation otherwise. These events and AfterNavigationClick are raised on
' the node and then forwarded to the validation that owns its parent collection, so handlers on
' any ancestor hear about them.
Imports cc.NorlaRix.Data

Public Class Validation

    Public ReadOnly Parent As Validations
    Public ReadOnly ParentValidation As Validation
    Public ReadOnly Name As String
    Public ControlText As String
    Public ReadOnly Control As System.Windows.Forms.Control
    Public Text As String
    Public Description As String
    ''' <summary>
    ''' Written only through the private mType property, so every change of type raises its event.
    ''' </summary>
    Private mmType As ValidationTypes
    Private mChildValidations As Validations
    Private mValues As Bag
    Private mTreeItem As Build.ITreeItem

    Public Event BeforeValidation(sender As Object, e As ValidationBeforeEventArgs)
    Public Event AfterValidation(sender As Object, e As ValidationEventArgs)
    Public Event AfterNavigationClick(sender As Object, e As ValidationEventArgs)

    Public Shared DefaultText As String = [To].Language("Validierung", "Validazione", "Validation")

    Public Sub New(ByVal Text As String)
        Me.New(Nothing, Nothing, Text)
    End Sub

    Public Sub New(ByVal Parent As Validations, ByVal Text As String)
        Me.New(Parent, Nothing, Text)
    End Sub

    Public Sub New(ByVal Parent As Validations, ByVal Control As System.Windows.Forms.Control, ByVal ControlText As String)
        Me.Parent = Parent
        If Parent IsNot Nothing Then
            ' This is the validation that the Do methods forward events to; it stays Nothing when
            ' no collection is given.
            ParentValidation = Parent.ParentValidation
        End If
        Me.Control = Control
        If Control IsNot Nothing Then
            Name = Control.Name
        End If
        ' Also true when no control is given, because Name is then Nothing, which Visual Basic
        ' compares equal to an empty string; a generated id is used in both cases.
        If Name = String.Empty Then
            Name = [Get].NewId()
        End If
        ' Text starts as the field caption and is replaced by a message once a Set method runs.
        Me.Text = ControlText
        Me.ControlText = ControlText
    End Sub

    Private Property mType As ValidationTypes
        Get
            Return mmType
        End Get
        Set(ByVal value As ValidationTypes)
            ' Fires only on an actual change, so calling SetError twice raises AfterValidation
            ' only once, even when the message differs.
            If mmType <> value Then
                mmType = value
                If value = ValidationTypes.Empty Then
                    DoBeforeValidation(New ValidationBeforeEventArgs(Me))
                Else
                    DoAfterValidation(New ValidationEventArgs(Me))
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property Type As ValidationTypes
        Get
            Return mmType
        End Get
    End Property

    Public Sub Clear()
        ' Reset before Text and Description are emptied, so BeforeValidation handlers still see
        ' the old message.
        mType = ValidationTypes.Empty
        Me.Text = ""
        Description = ""
        If mChildValidations IsNot Nothing Then
            mChildValidations.Clear()
        End If
    End Sub

    Public Sub SetError(ByVal Text As String)
        ' Text is set before the type so that AfterValidation handlers already read the new
        ' message; every Set method keeps this order.
        Me.Text = Text
        mType = ValidationTypes.Error
    End Sub

    Public Sub SetEmptyField()
        Me.Text = [To].Language("Das Feld darf nicht leer sein", "Il campo non può essere vuoto", "The field must be filled")
        mType = ValidationTypes.Error
    End Sub

    Public Sub SetMustBeEmpty()
        Me.Text = [To].Language("Das Feld muss leer sein", "Il campo deve essere vuoto", "The field must be empty")
        mType = ValidationTypes.Error
    End Sub

    Public Sub SetMissingValue()
        Me.Text = [To].Language("Fehlender Wert", "Valore mancante", "Missing value")
        mType = ValidationTypes.Error
    End Sub

    Public Sub SetMustSelect()
        Me.Text = [To].Language("Ein Wert muss ausgewählt werden", "Bisogna selezionare un valore", "A value must be selected")
        mType = ValidationTypes.Error
    End Sub

    Public Sub SetInvalidSelection()
        Me.Text = [To].Language("Der ausgewählte Wert ist ungültig", "Il valore selezionato non è valido", "The selected value is not valid")
        mType = ValidationTypes.Error
    End Sub

    Public Sub SetInvalidValue()
        Me.Text = [To].Language("Der Wert ist ungültig", "Il valore non è valido", "The value is not valid")
        mType = ValidationTypes.Error
    End Sub

    Public Sub SetNotComplete()
        Me.Text = [To].Language("Die Daten sind unvollständig", "I dati non sono completi", "The data is not complete")
        mType = ValidationTypes.Error
    End Sub

    Public Sub SetNotValidOrEmpty()
        Me.Text = [To].Language("Der Wert ist ungültig oder leer", "Il valore non è valido o vuoto", "The value is not valid or empty")
        mType = ValidationTypes.Error
    End Sub

    Public Sub AddError(ByVal ControlText As String, ByVal ErrorText As String)
        ' Creates a child for the field and marks it as an error in one call, creating the child
        ' collection on first use.
        ChildValidations.Add(ControlText).SetError(ErrorText)
    End Sub

    Public Function AddChild(ByVal ControlText As String) As Validation
        Return ChildValidations.Add(ControlText)
    End Function

    Public Function AddChild(ByVal Control As System.Windows.Forms.Control, ByVal ControlText As String) As Validation
        Return ChildValidations.Add(Control, ControlText)
    End Function

    Public Sub SetWarning(ByVal Text As String)
        Me.Text = Text
        mType = ValidationTypes.Warning
    End Sub

    Public Sub SetInformation(ByVal Text As String)
        Me.Text = Text
        mType = ValidationTypes.Information
    End Sub

    Public Function AddInformation(ByVal FieldText As String, ByVal Text As String) As Validation
        Dim Child As Validation = AddChild(FieldText)
        Child.SetInformation(Text)
        Return Child
    End Function

    Public Sub SetUser(ByVal Text As String)
        Me.Text = Text
        mType = ValidationTypes.User
    End Sub

    Public Function TypeText() As String
        ' User and Empty have no caption and return an empty string.
        Select Case Type
            Case ValidationTypes.Error
                Return cc.My.Texts.Error
            Case ValidationTypes.Warning
                Return [To].Language("Warnung", "Avvertimento", "Warning")
            Case ValidationTypes.Information
                Return [To].Language("Information", "Informazione", "Information")
            Case Else
                Return ""
        End Select
    End Function

    Public Function GetErrorsCount() As Integer
        Dim Count As Integer
        ' Counts each node whose own type is Error. Example: a Warning node with two Error
        ' children and one Information child returns 0 + 1 + 1 + 0 = 2.
        If HasError() Then
            If Type = ValidationTypes.Error Then Count = 1
            If HasChildValidations Then
                For Each Child As Validation In ChildValidations
                    Count += Child.GetErrorsCount()
                Next
            End If
        End If
        Return Count
    End Function

    Public Function IsValid() As Boolean
        Return Not HasError()
    End Function

    Public Function HasError() As Boolean
        Return Has(ValidationTypes.Error)
    End Function

    Public Function Has(ByVal Type As ValidationTypes) As Boolean
        Return Has(Type, True)
    End Function

    ''' <summary>
    ''' The node's own type is checked first; the child collection is asked only when it has
    ''' entries, so no empty collection is created.
    ''' </summary>
    Public Function Has(ByVal Type As ValidationTypes, ByVal Deep As Boolean) As Boolean
        If Me.Type = Type Then
            Return True
        ElseIf HasChildValidations Then
            Return ChildValidations.Has(Type)
        End If
        Return False
    End Function

    Public Function GetCount() As Integer
        Dim Count As Integer
        ' Counts this node if it holds any result, then adds the count that the child collection
        ' reports.
        If Type <> ValidationTypes.Empty Then Count += 1
        If HasChildValidations Then Count += ChildValidations.GetCount()
        Return Count
    End Function

    Public ReadOnly Property HasChildValidations As Boolean
        Get
            ' Reads the field directly, so unlike ChildValidations it never creates the
            ' collection.
            Return mChildValidations IsNot Nothing AndAlso mChildValidations.Count > 0
        End Get
    End Property

    Public ReadOnly Property ChildValidations As Validations
        Get
            ' Created on first read with this validation passed in, so reading the property alone
            ' leaves an empty child collection behind.
            If mChildValidations Is Nothing Then mChildValidations = New Validations(Me)
            Return mChildValidations
        End Get
    End Property

    Public ReadOnly Property Values As Bag
        Get
            If mValues Is Nothing Then mValues = New Bag
            Return mValues
        End Get
    End Property

    Public Sub ToBox(ByVal Box As DataBox)
        ' Writes nothing unless there is an error; otherwise the ControlText and Text entries are
        ' set before the children write to the same box.
        If HasError() Then
            Box.TextValue("ControlText") = ControlText
            Box.TextValue("Text") = Me.Text
            If HasChildValidations Then ChildValidations.ToBox(Box)
        End If
    End Sub

    Public ReadOnly Property TreeItem As Build.ITreeItem
        Get
            If mTreeItem Is Nothing Then mTreeItem = New ValidationItem(Me)
            Return mTreeItem
        End Get
    End Property

    Public Sub DoBeforeValidation(ByVal e As ValidationBeforeEventArgs)
        Try
            ' Raised here first, then forwarded upward with new arguments built from this node and
            ' the incoming arguments.
            RaiseEvent BeforeValidation(Me, e)
            If ParentValidation IsNot Nothing Then
                ParentValidation.DoBeforeValidation(New ValidationBeforeEventArgs(Me, e.GetChildValidationX()))
            End If
        Catch ex As Exception
            ' A handler exception stops here, so the parent is not notified for this call.
            [Do].Msg("DoBeforeValidation", ex)
        End Try
    End Sub

    Public Sub DoAfterValidation(ByVal e As ValidationEventArgs)
        Try
            RaiseEvent AfterValidation(Me, e)
            If ParentValidation IsNot Nothing Then
                ParentValidation.DoAfterValidation(New ValidationEventArgs(Me, e.GetChildValidationX()))
            End If
        Catch ex As Exception
            [Do].Msg("DoAfterValidation", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same raise-then-forward pattern as DoAfterValidation.
    ''' </summary>
    Public Sub DoAfterNavigationClick(ByVal e As ValidationEventArgs)
        Try
            RaiseEvent AfterNavigationClick(Me, e)
            If ParentValidation IsNot Nothing Then
                ParentValidation.DoAfterNavigationClick(New ValidationEventArgs(Me, e.GetChildValidationX()))
            End If
        Catch ex As Exception
            [Do].Msg("DoAfterNavigationClick", ex)
        End Try
    End Sub

End Class
