Imports cc.NorlaRix.Control

''' <summary>009: the validation tree that forms fill and show.</summary>
Public Class Controls009ValidationTests

    <Fact>
    Sub ErrorsAreAddedCountedAndReported()
        Licensed()
        Dim Root As New Validation("Customer")
        Dim Raised As New List(Of String)
        AddHandler Root.AfterValidation, Sub(s, e) Raised.Add(e.Validation.ControlText & "<" & e.GetChildValidationX.ControlText)
        Dim Name = Root.AddChild(New TextBox With {.Name = "txName"}, "Name")
        Dim Address = Root.AddChild("Address")
        Name.SetEmptyField()
        Address.AddError("Zip", "Missing value")
        Root.AddInformation("Note", "Looks fine")

        Assert.True(Root.HasError)
        Assert.False(Root.IsValid)
        Assert.Equal("txName", Name.Name)
        Assert.Equal(2, Root.GetErrorsCount)
        Assert.Equal(3, Root.GetCount)
        Assert.True(Root.Has(ValidationTypes.Information))
        Assert.Contains("Name<Name", Raised)
        Assert.Contains("Address<Zip", Raised)

        Dim Box As New cc.NorlaRix.Data.DataBox("Validation")
        Root.ToBox(Box)
        Assert.Equal("Missing value", Box.TextValue("Text"))
        Assert.Equal(3, Root.TreeItem.SubItems.Count)
        Assert.Same(Root.TreeItem, Name.TreeItem.ParentItem)

        Name.Clear()
        Address.Clear()
        Assert.False(Root.HasError)
        Assert.Equal(0, Root.GetErrorsCount)
    End Sub

    ''' <summary>The type changes only once per kind, so setting the same error twice raises one event.</summary>
    <Fact>
    Sub SameTypeRaisesOneEvent()
        Licensed()
        Dim Field As New Validation("Field")
        Dim After As Integer, Before As Integer
        AddHandler Field.AfterValidation, Sub(s, e) After += 1
        AddHandler Field.BeforeValidation, Sub(s, e) Before += 1
        Field.SetError("a")
        Field.SetError("b")
        Assert.Equal("b", Field.Text)
        Field.SetWarning("c")
        Field.Clear()
        Assert.Equal(2, After)
        Assert.Equal(1, Before)
        Assert.Equal("", Field.TypeText)
    End Sub

End Class
