Imports cc.NorlaRix.Class.Dynamic

Namespace NorlaRix.Class.Dynamic
Public Class DynamicClassesForm
    Private mArgs As Object
    Public Sub Fill()
        Text = [To].Language("Dynamische Programm Erweiterungen", "Estensioni dinamiche del programma", "Dynamic Program Extentions")
        DynamicClassesEditor1.Fill()
    End Sub
    Public Sub Fill(FormText As String, EditorText As String, Description As String)
        Text = FormText
        DynamicClassesEditor1.Fill(EditorText, Description)
    End Sub
    Public Sub SetData(DynamicClasses As DynamicClasses, DynamicInterface As Type)
        DynamicClassesEditor1.SetData(DynamicClasses, DynamicInterface)
    End Sub
    Public Sub SetData(Box As Data.DataBox, DynamicInterface As Type)
        DynamicClassesEditor1.SetData(Box, DynamicInterface)
    End Sub
    Public Sub SetData(DynamicInterface As Type)
        DynamicClassesEditor1.SetData(DynamicInterface)
    End Sub
    Public Sub SetData(DynamicInterface As Type, Args As Object)
        DynamicClassesEditor1.SetData(DynamicInterface, Args)
    End Sub
    Public Sub SetData(SetDataArgs As DynamicClassArgs)
        DynamicClassesEditor1.SetData(SetDataArgs)
    End Sub
    Public Sub SetData(DynamicClasses As DynamicClasses, SetDataArgs As DynamicClassArgs)
        DynamicClassesEditor1.SetData(DynamicClasses, SetDataArgs)
    End Sub
    Public Function GetData() As DynamicClasses
        Return DynamicClassesEditor1.Save()
    End Function
    Public Sub GetData(Box As Data.DataBox)
        DynamicClassesEditor1.GetData(Box)
    End Sub
    Public ReadOnly Property DynamicClassesEditor As DynamicClassesEditor
        Get
            Return DynamicClassesEditor1
        End Get
    End Property
    Public Function SelectClass(ClassName As String) As Boolean
        Return DynamicClassesEditor1.SelectClass(ClassName) IsNot Nothing
    End Function
    Public Property Args As Object
        Get
            Return mArgs
        End Get
        Set(value As Object)
            mArgs = value
        End Set
    End Property
#Region "Checked Class"
    Private Sub Ok()
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub DynamicClassesEditor1_DynamicClassSaveClicked(sender As System.Object, e As DynamicClassEventArgs) Handles DynamicClassesEditor1.DynamicClassSaveClicked
        Ok()
    End Sub
    Public ReadOnly Property SelectedClass As DynamicClass
        Get
            Return DynamicClassesEditor1.SelectedClass
        End Get
    End Property
    Public ReadOnly Property CheckedClasses As DynamicClasses
        Get
            Return DynamicClassesEditor1.CheckedClasses
        End Get
    End Property

    Private Sub DynamicClassesEditor1_DynamicClassCheckChanged(sender As System.Object, e As DynamicClassEventArgs) Handles DynamicClassesEditor1.DynamicClassCheckChanged

    End Sub

#End Region
    Public ReadOnly Property CheckedClass As DynamicClass
        Get
            Return DynamicClassesEditor1.CheckedClass
        End Get
    End Property

End Class
End Namespace
