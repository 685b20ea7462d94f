Imports System.Drawing
Imports cc.NorlaRix.Build
Imports cc.NorlaRix.Data

''' <summary>013: tree and image models, DirTreeItem/FileTreeItem over a real folder.</summary>
Public Class Core013TreeTests

    <Fact>
    Sub FolderTreeWithFiles()
        Dim Root = NewDir("tree")
        Root("Beta").Create()
        Root("alpha\\deep").Create()
        Root("alpha\\deep").File("note.txt").Content = "n"
        Root.File("top.txt").Content = "t"

        Dim Item = CType(Root.TreeItem, DirTreeItem)
        Assert.Same(Item, Root.TreeItem)
        Assert.Equal(Root.Name, Item.Text)
        Assert.True(Item.HasSubItems)
        Assert.Equal(2, Item.SubItems.Count)
        Item.IsAddFiles = True
        Dim Subs = CType(Item.SubItems, TreeItems)
        Assert.Equal(3, Subs.Count)
        Subs.Sort()
        Assert.Equal({"alpha", "Beta", "top.txt"}, Subs.Select(Function(i) i.Text))
        Assert.IsType(Of FileTreeItem)(Subs(2))
        Assert.Same(Item, Subs(2).ParentItem)
        Assert.Equal("t", CType(Subs(2).Item, File).Content)

        Dim Deep = Subs.GetItemInTree(Root("alpha\\deep").LongName)
        Assert.NotNull(Deep)
        Assert.Equal("deep", Deep.Text)
        Assert.False(Deep.SubItems.Any)
        Assert.Equal("alpha", Deep.ParentItem.Text)
        Dim Note = Root("alpha\\deep").File("note.txt").TreeItem
        Assert.False(Note.HasSubItems)
        Assert.Equal("deep", Note.ParentItem.Text)
        Assert.Null(Subs.GetItemInTree("nothing"))
        Assert.NotNull(Subs("Beta".Insert(0, Root.FileDir)))
    End Sub

    <Fact>
    Sub ImageItemSizesAndImageFolder()
        Dim Picture As New Bitmap(100, 80)
        Using G = Graphics.FromImage(Picture)
            G.Clear(Color.Red)
        End Using
        Dim Item As New ImageItem With {.Name = "Star"}
        Item.FromImage(Picture)
        Assert.Equal(New Size(64, 51), Item.Image64.Size)
        Assert.Equal(New Size(16, 13), Item(ImageSizes.x16).Size)
        Assert.Equal(New Size(64, 51), Item.Image128.Size)
        Dim Sparse As New ImageItem("Sparse", New Bitmap(16, 16), Nothing, Nothing, New Bitmap(48, 48), Nothing, Nothing, Nothing)
        Assert.Null(Sparse.Image32)
        Assert.Equal(48, Sparse.NearImage(ImageSizes.x32).Width)
        Assert.Equal(16, Sparse.NearImage(ImageSizes.x24).Width)
        Assert.False(Item.IsEmpty)
        Assert.True(New ImageItem().IsEmpty)
        Dim Scaled As New ImageItem("Scaled", Picture)
        Assert.Equal(New Size(24, 19), Scaled.Image24.Size)

        Dim Dir = NewDir("images")
        Dim Images As New ImageDir(Dir, Item)
        Assert.True(Images.Save(Item))
        Assert.Equal({"star16.bmp", "star24.bmp", "star32.bmp", "star48.bmp", "star64.bmp", "star128.bmp", "star256.bmp"},
                     Images.Files.Select(Function(f) f.Name.ToLower).OrderBy(Function(n) n.Length).ThenBy(Function(n) n))
        Dim Back As New ImageDir(Dir("Star"))
        Assert.Equal(7, Back.ImageFiles.Count)
        Assert.Equal(New Size(48, 38), Back.ImageItem.Image48.Size)
        Assert.Equal(Color.Red.ToArgb, CType(Back.ImageItem.Image32, Bitmap).GetPixel(5, 5).ToArgb)
        Assert.True(Back(ImageSizes.x256).Delete)
        Assert.Equal(6, Back.ImageFiles.Count)
        Assert.False(Back(ImageSizes.x256).Exists)
        Assert.Equal("star256.bmp", Back(ImageSizes.x256).Name)

        Dim Items As New ImageItems
        Items.Add(Item)
        Assert.Equal(New Size(32, 26), Items("Star", ImageSizes.x32).Size)
    End Sub
End Class
