' A Windows Forms editor that lists dynamic component classes, lets the user add them from a file
' or a folder, remove, reorder and check them, and shows details of the current one. Every SetData
' overload ends in SetDataLW, which stores the DynamicClassArgs and the DynamicClasses collection
' and fills ListView1, tagging each item with its DynamicClass. The button and check handlers work
' on those items and on the stored collection. Save and GetData rebuild the collection from the
' items in their current order. SetData must run before the add, browse and check handlers,
' because they read SetDataArgs; the three events report clicks, check changes and the save
' button. With Option Compare Text, the =, > and < string comparisons in this file ignore case.
Option Compare Text

Namespace NorlaRix.Class.Dynamic
Public Class DynamicClassesEditor
    ''' <summary>
    ''' Stays False until SetDataLW first runs; SelectedIndexChanged raises DynamicClassClicked only
    ''' once it is True.
    ''' </summary>
    Dim Initialized As Boolean
    ''' <summary>
    ''' Args from the last SetDataLW call: interface, file pattern, constructor Args, default folder
    ''' and MultiSelect, read later by the add, browse and check handlers.
    ''' </summary>
    Dim SetDataArgs As DynamicClassArgs
    Public IsInlcudeNorlaRix As Boolean

    Dim mLoader As DynamicClassLoader
    ''' <summary>
    ''' Collection behind the list. SetDataLW replaces it with the caller's object, add, browse and
    ''' delete change it, and Save replaces it with a freshly built collection.
    ''' </summary>
    Dim Classes As DynamicClasses
    ''' <summary>
    ''' Picks which placeholder picture EmptyImage returns.
    ''' </summary>
    Private mDynamicComponentColor As DynamicComponentColors

    ''' <summary>
    ''' Default captions: each text is chosen among German, Italian and English by [To].Language,
    ''' and the description is prefixed with Application.Text.
    ''' </summary>
    Overloads Sub Fill()
        Dim s As String = [To].Language("Dynamische Erweiterungen", "Estensioni dinamiche", "Dynamic Extentions")
        Fill(s, Application.Text + [To].Language(" kann durch dynamische Komponenten erweitert werden, welche mit einer .NET Programmiersprache programmiert sind und die IDynamicComponent-Schnittstelle ihrer Anwendung implementieren.", " può essere estesto con componenti dinamiche, le quali sono programmati in un linguaggio .NET ed implementano l'interfaccia IDynamicComponent della sua applicazione. ", " application can be extended by dynamic components developed in a .NET programming language and implementing the IDynamicComponent Interface of your application. You may include one or more dynamic extentions"))
    End Sub
    ''' <summary>
    ''' Sets the header texts and localized captions and clears the detail labels; bSettings starts
    ''' disabled until a selection change enables it.
    ''' </summary>
    Overloads Sub Fill(ByVal Text As String, ByVal Description As String)
        Me.lbText.Text = Text
        Me.lbDescription.Text = Description
        bAdd.Text = [To].Language("Aus Datei öffnen", "Aggiungi da file", "Add from file")
        bSave.Text = My.Texts.Save
        ToolTip1.SetToolTip(bBrowse, [To].Language("Den angegebenen Ordner automatisch nach Erweiterungen durchsuchen", "Trovare automaticamente estensioni nella cartella indicata", "Find automatically extentions in the selected folder"))
        ToolTip1.SetToolTip(Me.bDelete, [To].Language("Ausgewählte Komponente entfernen", "Rimuovere la componente selezionata", "Remove the selected component"))
        ToolTip1.SetToolTip(Me.bSettings, [To].Language("Einstellungen der Komponente", "Impostazioni della componente", "Component settings"))
        bSettings.Enabled = False
        FirstColumn.Text = [To].Language("Komponente", "Componente", "Component")
        ColumnHeader2.Text = [To].Language("Entwickler", "Sviluppato da", "Manufacturer")
        ColumnHeader3.Text = My.Texts.Description
        ColumnHeader4.Text = [To].Language("Pfad", "Percorso", "Path")
        LabelClassText.Text = ""
        lbClassDescription.Text = ""
    End Sub

    ''' <summary>
    ''' Builds args from the interface alone and copies MultiSelect from the collection; nothing is
    ''' loaded from disk.
    ''' </summary>
    Sub SetData(ByVal DynamicClasses As DynamicClasses, ByVal DynamicInterface As Type)
        Dim SetDataArgs As New DynamicClassArgs(DynamicInterface)
        SetDataArgs.MultiSelect = DynamicClasses.MultiSelect
        SetDataLW(SetDataArgs, DynamicClasses)
    End Sub
    ''' <summary>
    ''' Wraps the DataBox in a DynamicClasses and shows it without scanning any files.
    ''' </summary>
    Sub SetData(ByVal Box As Data.DataBox, ByVal DynamicInterface As Type)
        Dim Classes As New DynamicClasses(Box)
        If SetDataArgs IsNot Nothing Then SetDataArgs.MultiSelect = Classes.MultiSelect
        SetData(Classes, DynamicInterface)
    End Sub
    ''' <summary>
    ''' Starts with an empty list; classes can then come only from the add or browse buttons.
    ''' </summary>
    Sub SetData(ByVal DynamicInterface As Type)
        Dim Classes As New DynamicClasses
        SetData(Classes, DynamicInterface)
    End Sub
    ''' <summary>
    ''' Scans with the pattern "*.dll" and passes Args to the loader as a one-element array.
    ''' </summary>
    Sub SetData(ByVal DynamicInterface As Type, ByVal Args As Object)
        Dim SetDataArgs As New DynamicClassArgs("*.dll", DynamicInterface, Args)
        Dim Classes As DynamicClasses = LoadDynamicClasses(SetDataArgs)
        SetDataLW(SetDataArgs, Classes)
    End Sub

    ''' <summary>
    ''' With no DefaultDir, uses BinDir("DynamicClasses"), which is also where the browse button
    ''' starts; the chosen files are then scanned and listed.
    ''' </summary>
    Sub SetData(ByVal SetDataArgs As DynamicClassArgs)
        If SetDataArgs.DefaultDir Is Nothing Then
            SetDataArgs.DefaultDir = Application.BinDir("DynamicClasses")
        End If

        Dim Classes As DynamicClasses = LoadDynamicClasses(SetDataArgs)
        SetDataLW(SetDataArgs, Classes)
    End Sub
    ''' <summary>
    ''' Shows the given collection with the given args, with no scanning.
    ''' </summary>
    Sub SetData(ByVal DynamicClasses As DynamicClasses, ByVal SetDataArgs As DynamicClassArgs)
        SetDataLW(SetDataArgs, DynamicClasses)
    End Sub

    ''' <summary>
    ''' Writes the collection rebuilt by Save into the box, so list order and check marks are
    ''' stored.
    ''' </summary>
    Sub GetData(ByVal Box As Data.DataBox)
        Save.ToBox(Box)
    End Sub

    ''' <summary>
    ''' Returns the first selected item's class. With no selection it returns the first checked item
    ''' in list order, and Nothing when neither exists.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property SelectedClass As DynamicClass
        Get
            If ListView1.SelectedItems.Count = 0 Then
                For Each dItem As ListViewItem In ListView1.Items
                    If dItem.Checked = True Then Return dItem.Tag
                Next
                Return Nothing
            Else

                Return ListView1.SelectedItems(0).Tag
            End If
        End Get
    End Property
    ''' <summary>
    ''' First checked class in list order, or Nothing; Save uses it as the default class name and
    ''' the events pass it on.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property CheckedClass As DynamicClass
        Get
            If CheckedClasses.Count = 0 Then
                Return Nothing
            Else
                Return CheckedClasses(0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection on each read, holding the checked classes in list order.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property CheckedClasses As DynamicClasses
        Get
            Dim cs As New DynamicClasses
            For Each dItem As ListViewItem In ListView1.Items
                If dItem.Checked = True Then cs.Add(dItem.Tag)
            Next
            Return cs
        End Get
    End Property

    ''' <summary>
    ''' Shadows the control's Text so that it reads and writes the header label.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Appearance")> Public Overloads Property Text As String
        Get
            Return Me.lbText.Text
        End Get
        Set(ByVal value As String)
            Me.lbText.Text = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property DescriptionLabel As System.Windows.Forms.Label
        Get
            Return Me.lbDescription
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property TextLabel As System.Windows.Forms.Label
        Get
            Return Me.lbText
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property ListView As System.Windows.Forms.ListView
        Get
            Return ListView1
        End Get
    End Property
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property ClassTextLabel As System.Windows.Forms.Label
        Get
            Return LabelClassText
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property ImageLabel As System.Windows.Forms.Label
        Get
            Return LabelImage
        End Get
    End Property
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public ReadOnly Property ClassDescriptionLabel As System.Windows.Forms.Label
        Get
            Return Me.lbClassDescription
        End Get
    End Property

    ''' <summary>
    ''' Created on first use. IsInlcudeNorlaRix is read only at that moment, so changing it later
    ''' does not reach the loader.
    ''' </summary>
    Private Function Loader() As DynamicClassLoader
        If mLoader Is Nothing Then
            mLoader = New DynamicClassLoader
            mLoader.InlcudeNorlaRix = IsInlcudeNorlaRix
        End If
        Return mLoader
    End Function
    ''' <summary>
    ''' Rebuilds the collection in the current list order, so moves with Up and Down are kept;
    ''' IsSelected mirrors each checkbox. Example: A unchecked, B checked, C checked gives A, B, C
    ''' with IsSelected False, True, True and B's ClassName as DefaultClassName; with no checks it
    ''' is "". The field Classes then points to this new collection.
    ''' </summary>
    Function Save() As DynamicClasses
        Classes = New DynamicClasses

        Dim DynClass As DynamicClass
        For Each l As ListViewItem In ListView1.Items
            DynClass = l.Tag
            DynClass.IsSelected = l.Checked
            Classes.Add(DynClass)
        Next

        DynClass = CheckedClass
        If DynClass Is Nothing Then
            Classes.DefaultClassName = ""
        Else
            Classes.DefaultClassName = DynClass.ClassName
        End If

        Return Classes
    End Function

    ''' <summary>
    ''' Shows the wait cursor while the loader searches files matching FilePattern for types
    ''' implementing DynamicInterface; Args goes in as a one-element array.
    ''' </summary>
    Private Function LoadDynamicClasses(ByVal SetDataArgs As DynamicClassArgs) As DynamicClasses
        Application.WaitCursor = True
        Dim DynClasses As DynamicClasses = Loader.GetClassesByInterface(SetDataArgs.FilePattern, SetDataArgs.DynamicInterface, {SetDataArgs.Args})
        Application.WaitCursor = False
        Return DynClasses
    End Function

    ''' <summary>
    ''' Clears both the items and the images, so image indices start again at zero and match the new
    ''' items.
    ''' </summary>
    Private Sub SetDataLW(ByVal SetDataArgs As DynamicClassArgs, ByVal Classes As DynamicClasses)
        Me.SetDataArgs = SetDataArgs
        ListView1.MultiSelect = Me.SetDataArgs.MultiSelect

        ListView1.Items.Clear()
        ImageList1.Images.Clear()

        Dim SelectDC As DynamicClass = Nothing
        Me.Classes = Classes
        If Classes.Count <> 0 Then
            For Each DynClass As DynamicClass In Classes
                Add(DynClass)
                ' Only in single-select mode is an item preselected; when several classes have
                ' IsSelected set, the last one wins because SelectDC is overwritten in each pass.
                If Not Me.SetDataArgs.MultiSelect Then
                    If DynClass.IsSelected Then SelectDC = DynClass
                End If
            Next

        End If

        ' Set before the preselection below, so restoring the selection already raises
        ' DynamicClassClicked.
        Initialized = True
        If Not SelectDC Is Nothing Then
            For Each dItem As ListViewItem In ListView1.Items
                ' Matches by reference, so it finds the very object that Add stored in the item's
                ' Tag.
                If dItem.Tag Is SelectDC Then
                    dItem.Selected = True
                    dItem.EnsureVisible()
                    Exit For
                End If
            Next
        End If
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Appends one row: name, company, description and file path. The checkbox comes from
    ''' IsSelected, and the text is gray when the file is missing.
    ''' </summary>
    Sub Add(ByVal DynamicClass As DynamicClass)
        With DynamicClass
            Dim Item As New ListViewItem(.Text)
            Item.SubItems.Add(.CompanyName)
            Item.SubItems.Add(.Description)
            Item.SubItems.Add(.File.LongName)
            Item.Checked = .IsSelected
            If Not .File.Exists Then Item.ForeColor = Color.DarkGray

            ' Every other member reads the DynamicClass back from Tag, so each item must carry
            ' one.
            Item.Tag = DynamicClass
            ListView1.Items.Add(Item)

            ' Each icon is appended to ImageList1 and its index is the last slot; for example the
            ' third icon added gets index 2. Items without an icon get no image.
            If Not .Icon Is Nothing Then
                ImageList1.Images.Add(.Icon.ToBitmap)
                Item.ImageIndex = ImageList1.Images.Count - 1
            End If
        End With
        EnableButtons()
    End Sub


    ''' <summary>
    ''' Rewrites an existing row's four columns in place. Unlike Add, it also resets the color to
    ''' the list's color when the file exists; the icon is left as it was.
    ''' </summary>
    Private Sub Update(ByVal Item As ListViewItem, ByVal DynamicClass As DynamicClass)
        With DynamicClass
            Item.Text = .Text
            Item.SubItems(1).Text = .CompanyName
            Item.SubItems(2).Text = .Description
            Item.SubItems(3).Text = .File.LongName
            Item.Checked = .IsSelected
            If Not .File.Exists Then Item.ForeColor = Color.DarkGray Else Item.ForeColor = ListView1.ForeColor
            Item.Tag = DynamicClass
        End With
    End Sub
    Friend Function SelectClass(ByVal ClassName As String) As ListViewItem
        ' Under Option Compare Text, an empty ClassName, or Nothing, which VB compares as an empty
        ' string, skips the search and returns Nothing.
        If ClassName > "" Then
            For Each dItem As ListViewItem In ListView1.Items
                ' Both names are lowered, so the match ignores case. The first match is checked,
                ' selected and scrolled into view, and in single-select mode checking it unchecks
                ' the other item through ItemCheck.
                If DirectCast(dItem.Tag, DynamicClass).ClassName.ToLower = ClassName.ToLower Then
                    dItem.Checked = True
                    dItem.Selected = True
                    dItem.EnsureVisible()
                    Return dItem
                End If
            Next
        End If
        Return Nothing
    End Function

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes. In single-select mode, a new check unchecks the
    ''' first other checked item found and stops there. That uncheck raises ItemCheck again with
    ''' Unchecked, which does nothing here.
    ''' </summary>
    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
        If Not SetDataArgs.MultiSelect Then
            If e.NewValue = CheckState.Checked Then
                For Each dItem As ListViewItem In ListView1.Items
                    If dItem.Index <> e.Index AndAlso dItem.Checked Then
                        dItem.Checked = False
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        ' The detail panel follows a check only when nothing is selected, since otherwise the
        ' selection drives the panel.
        If ListView1.SelectedItems.Count = 0 Then
            If e.Item.Checked Then
                ShowInfo(e.Item)
                RaiseEvent DynamicClassClicked(Me, New DynamicClassEventArgs(e.Item.Tag))
            Else
                ShowInfo(Nothing)
            End If
        End If
        ' Raised on every check change, with the first checked class, which is Nothing once all
        ' are unchecked.
        RaiseEvent DynamicClassCheckChanged(Me, New DynamicClassEventArgs(CheckedClass))
    End Sub

    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        ' Enter toggles the check of the first selected item, which runs the same check handlers
        ' as a mouse click.
        If e.KeyCode = Keys.Enter AndAlso ListView1.SelectedItems.Count <> 0 Then
            ListView1.SelectedItems(0).Checked = Not ListView1.SelectedItems(0).Checked
        End If
    End Sub
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            bDelete.Enabled = True
            ' Settings are offered only when the selected class has settings and its item is
            ' checked.
            bSettings.Enabled = SelectedClass.HasSettings AndAlso ListView1.SelectedItems(0).Checked
            ShowInfo(ListView1.SelectedItems(0))
        Else
            bDelete.Enabled = False
            bSettings.Enabled = False
            ShowInfo(Nothing)
        End If
        ' Once initialized, each selection change raises DynamicClassClicked, with Nothing when
        ' the selection becomes empty.
        If Initialized Then
            If ListView1.SelectedIndices.Count > 0 Then
                RaiseEvent DynamicClassClicked(Me, New DynamicClassEventArgs(ListView1.SelectedItems(0).Tag))
            Else
                RaiseEvent DynamicClassClicked(Me, New DynamicClassEventArgs(Nothing))
            End If
        End If

        EnableButtons()
    End Sub

    Private Function EmptyImage() As Image
        ' Any color other than Yellow or Green, the default value included, gives the blue
        ' picture.
        Select Case DynamicComponentColor
            Case DynamicComponentColors.Yellow
                Return My.Resources.CompanentYellow48
            Case DynamicComponentColors.Green
                Return My.Resources.ComponentGreen48
            Case Else
                Return My.Resources.ComponentBlue48
        End Select
    End Function
    ''' <summary>
    ''' Fills the detail panel from the item's class. A class without an icon shows the placeholder,
    ''' and Nothing clears the texts.
    ''' </summary>
    Private Sub ShowInfo(ByVal Item As ListViewItem)
        If Not Item Is Nothing Then
            Dim DynClass As DynamicClass = Item.Tag
            If DynClass.Icon Is Nothing Then
                LabelImage.Image = EmptyImage()
            Else
                LabelImage.Image = DynClass.Icon.ToBitmap
            End If

            LabelClassText.Text = DynClass.Text
            lbClassDescription.Text = DynClass.Description
        Else
            LabelImage.Image = EmptyImage()
            LabelClassText.Text = ""
            lbClassDescription.Text = ""
        End If

    End Sub
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        ' Starts in the folder remembered under "DCofDir", falling back to
        ' BinDir("DynamicClasses"); the chosen file's folder is stored back for the next time.
        Dim DefaultDir As Data.Dir = My.LayoutMaster.DirValue("DCofDir")
        If DefaultDir Is Nothing Then DefaultDir = Application.BinDir("DynamicClasses")

        Dim f As Data.File
        Dim Filter As New Data.FileFilter
        Filter.Add(New Data.FilterItem("Dynamic link library", "dll"))
        Filter.Add(New Data.FilterItem("Dynamic extention executable", "exe"))
        f = Data.File.OpenFile(DefaultDir, "*.dll", "dll", Filter)
        If Not f Is Nothing Then My.LayoutMaster.DirValue("DCofDir") = f.Dir
        ' When local copies are on, the file goes into BinDir("DynamicComponents") under the same
        ' name and is copied only when Verify does not match. If the copy fails, a message appears
        ' and the original file is used.
        If DynamicClassLoader.IsCopyLocally And Not f Is Nothing Then
            Dim fileLocally As Data.File = Application.BinDir("DynamicComponents").File(f.Name)
            If Not fileLocally.Verify(f) Then
                fileLocally = f.Copy(fileLocally).File
            End If
            If fileLocally Is Nothing Then
                [Do].Msg([To].Language("Fehler beim Kopieren in das lokale Komponentenverzeichnis", "Errore durante la copia nella cartella locale dei componenti", "Error on copy the file to the local component directory"), f.LastErr)
            Else
                f = fileLocally
            End If
        End If
        If Not f Is Nothing Then
            ' Checks that the file holds the interface before any instance is created, so a wrong
            ' file only gives a warning.
            Dim ClassType = Loader.GetInterface(f, SetDataArgs.DynamicInterface)
            If ClassType Is Nothing Then
                [Do].Msg([To].Language("Die ausgewählte Datei ist nicht vom Typ", "Il file selezionato non è del tipo", "The selected file is not of type"), SetDataArgs.DynamicInterface.Name, MsgBoxStyle.Exclamation)
            Else
                Try
                    ' One file can give several instances; each is handled on its own, and a
                    ' Nothing instance gets a message instead of a row.
                    Dim Ss As DynamicClasses = Loader.CreateInstances(f, SetDataArgs.DynamicInterface, {SetDataArgs.Args})

                    For Each Instance As IDynamicClass In Ss
                        If Instance Is Nothing Then
                            [Do].Msg([To].Language("Die Komponente kann nicht erstellt werden", "La componente non può essere creata", "The component can not be created"))
                        Else
                            Dim DynamicClass As New DynamicClass(Instance)
                            DynamicClass.File.LongName = f.LongName

                            ' Classes are matched by ClassName. An existing row is refreshed and
                            ' checked, and the stored entry takes the new path; a new class is
                            ' checked, added to the collection and list, and written back with
                            ' ToBox.
                            If Classes.Contains(DynamicClass.ClassName) Then
                                Dim Item As ListViewItem = SelectClass(DynamicClass.ClassName)
                                If Not Item Is Nothing Then Update(Item, DynamicClass) : Item.Checked = True
                                Dim dc As DynamicClass = Classes(DynamicClass.ClassName)
                                If Not dc Is Nothing Then dc.File.LongName = DynamicClass.File.LongName
                            Else
                                DynamicClass.IsSelected = True
                                Classes.Add(DynamicClass)
                                Add(DynamicClass)
                                Classes.ToBox()
                            End If
                        End If
                    Next


                Catch ex As Exception
                    [Do].Msg(ex.Message, MsgBoxStyle.Critical)
                End Try
            End If
            EnableButtons()
        End If
    End Sub

    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bBrowse.Click
        ' Starts in the args' DefaultDir, or in BinDir when it is missing or does not exist; the
        ' header text is passed to ChooseDirName.
        Dim DefaultDir As Data.Dir = SetDataArgs.DefaultDir
        If DefaultDir Is Nothing OrElse Not DefaultDir.Exists Then DefaultDir = Application.BinDir
        Dim s As String = DefaultDir.ChooseDirName(lbText.Text, False)
        ' An empty result means no folder was chosen, and nothing else happens.
        If s > "" Then
            DefaultDir = New Data.Dir(s)
            ' Works on a copy of the args with the chosen folder, so the stored SetDataArgs keeps
            ' its own DefaultDir.
            Dim SetDataArgs As New DynamicClassArgs(Me.SetDataArgs.FilePattern, Me.SetDataArgs.DynamicInterface, Me.SetDataArgs.Args)
            SetDataArgs.DefaultDir = DefaultDir
            Application.WaitCursor = True
            Dim Classes As DynamicClasses = Loader.GetClassesByInterface(SetDataArgs)
            If Classes.Count <> 0 Then
                For Each DynamicClass As DynamicClass In Classes

                    ' Same local-copy rule as adding from a file, except that the class's path is
                    ' rewritten to the copy, or to the original when the copy fails.
                    If DynamicClassLoader.IsCopyLocally Then
                        Dim f As Data.File = DynamicClass.File
                        Dim fileLocally As Data.File = Application.BinDir("DynamicComponents").File(f.Name)
                        If Not fileLocally.Verify(f) Then
                            fileLocally = f.Copy(fileLocally).File
                        End If
                        If fileLocally Is Nothing Then
                            [Do].Msg([To].Language("Fehler beim Kopieren in das lokale Komponentenverzeichnis", "Errore durante la copia nella cartella locale dei componenti", "Error on copy the file to the local component directory"), f.LastErr)
                        Else
                            f = fileLocally
                        End If
                        DynamicClass.File.LongName = f.LongName
                    End If
                    ' Same merge by ClassName as adding from a file, but each new class is
                    ' announced in a message box, and no ToBox call follows.
                    If Me.Classes.Contains(DynamicClass.ClassName) Then
                        Dim Item As ListViewItem = SelectClass(DynamicClass.ClassName)
                        If Not Item Is Nothing Then Update(Item, DynamicClass) : Item.Checked = True
                        Dim dc As DynamicClass = Me.Classes(DynamicClass.ClassName)
                        If Not dc Is Nothing Then dc.File.LongName = DynamicClass.File.LongName
                    Else
                        DynamicClass.IsSelected = True
                        Me.Classes.Add(DynamicClass)
                        Add(DynamicClass)
                        [Do].Msg([To].Language("Hingefügt:", "Aggiunto:", "Added:"), DynamicClass.Text + vbCrLf + vbCrLf + DynamicClass.Description, MsgBoxStyle.Information)
                    End If
                Next
            End If
            Application.WaitCursor = False
            EnableButtons()
        End If
    End Sub
    Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDelete.Click
        Delete()
    End Sub
    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSave.Click
        ' Only raises the event with the first checked class; reading or saving the data is left
        ' to the handler.
        RaiseEvent DynamicClassSaveClicked(Me, New DynamicClassEventArgs(CheckedClass))
    End Sub

    Private Sub bSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSettings.Click
        ' Uses the selected item, or else the first checked one, and opens its settings through
        ' EditSettings.
        Dim SelectedClass As DynamicClass = Me.SelectedClass
        If Not SelectedClass Is Nothing Then SelectedClass.EditSettings()
    End Sub
    Private Sub Delete()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim Item As ListViewItem = ListView1.SelectedItems(0)
        ' Unchecking first raises the check events, so listeners see the change before the row
        ' disappears.
        Item.Checked = False
        Dim DC As DynamicClass = Item.Tag
        Classes.Remove(DC)
        ListView1.Items.Remove(Item)
        bDelete.Enabled = False
        EnableButtons()
    End Sub
    Private Sub blUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bUp.Click
        MoveItem(True)
    End Sub

    Private Sub bDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDown.Click
        MoveItem(False)
    End Sub

    Private Sub MoveItem(ByVal IsUp As Boolean)
        ' Removes the row and puts it back one place up or down. Example: the row at index 2 moved
        ' up is removed and inserted at 1. EnableButtons turns Up off at index 0 and Down off at
        ' the last row.
        Dim Item As ListViewItem = ListView1.SelectedItems(0)
        Dim Index As Integer = ListView1.Items.IndexOf(Item)
        ListView1.Items.Remove(Item)
        If IsUp Then
            ListView1.Items.Insert(Index - 1, Item)
        Else
            ListView1.Items.Insert(Index + 1, Item)

        End If
        ' Selecting the moved row again raises SelectedIndexChanged, which refreshes the details
        ' and the button states.
        ListView1.SelectedItems.Clear()
        Item.Selected = True

    End Sub
    ''' <summary>
    ''' Only Up and Down are handled here. With three rows, index 0 gives Up off and Down on, index
    ''' 2 gives Up on and Down off, and with no selection both are off.
    ''' </summary>
    Private Sub EnableButtons()
        If ListView1.SelectedItems.Count > 0 Then
            Dim Item As ListViewItem = ListView1.SelectedItems(0)
            Dim Index As Integer = ListView1.Items.IndexOf(Item)
            bUp.Enabled = Index > 0
            bDown.Enabled = Index < ListView1.Items.Count - 1
        Else
            bUp.Enabled = False
            bDown.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Raised by the save button with the first checked class, or Nothing.
    ''' </summary>
    Public Event DynamicClassSaveClicked(ByVal sender As Object, ByVal e As DynamicClassEventArgs)
    ''' <summary>
    ''' Raised when the selection changes after initialization, or when an item is checked while
    ''' nothing is selected.
    ''' </summary>
    Public Event DynamicClassClicked(ByVal sender As Object, ByVal e As DynamicClassEventArgs)
    Public Event DynamicClassCheckChanged(ByVal sender As Object, ByVal e As DynamicClassEventArgs)
    ''' <summary>
    ''' Chooses the placeholder picture shown for classes without an icon and for an empty
    ''' selection.
    ''' </summary>
    Public Property DynamicComponentColor As DynamicComponentColors
        Get
            Return mDynamicComponentColor
        End Get
        Set(ByVal value As DynamicComponentColors)
            mDynamicComponentColor = value
        End Set
    End Property

End Class
End Namespace
