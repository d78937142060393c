Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test ends in CloseSaved, which clears the shared Unsaved flag so that closing opens no
''' prompt and the next test starts with the flag off.
''' </summary>
Public Class MainFormTests

    <Fact>
    Public Sub StartShowsWindowReadyToOpen()
        Dim form As Main = ShowMain()
        Assert.Equal(ProgramName, form.Text)
        Assert.False(form.txtEdit.Enabled)
        Assert.False(form.butOK.Enabled)
        Assert.True(form.ClientRectangle.Contains(form.grpOptions.Bounds), form.grpOptions.Bounds.ToString() & " " & form.ClientRectangle.ToString())
        Assert.True(form.chkComplex.Visible And form.butOpen.Visible)
        CloseSaved(form)
    End Sub

    <Fact>
    Public Sub OpenDrawsFirstDataBankSimple()
        Dim form As Main = OpenSample()
        Assert.Equal(4, PackageOf(form).Container.Count)
        ' The simple view lists entries such as Bazooka and Health = 100 at the top, with no type
        ' names.
        Assert.Equal({"Bazooka", "Health = 100", "Spawn (3)", "Title = Island"}, NodeTexts(form.treCont.Nodes))
        Assert.Equal({"Damage = 50"}, NodeTexts(FindNode(form.treCont.Nodes, "Bazooka").Nodes))
        Assert.True(form.butSave.Enabled)
        CloseSaved(form)
    End Sub

    <Fact>
    Public Sub ComplexViewShowsContainerNames()
        Dim form As Main = OpenSample(True)
        ' Assert.Single fails unless the complex view has exactly one root, the data bank, and it
        ' returns that node.
        Dim bank As TreeNode = Assert.Single(form.treCont.Nodes.Cast(Of TreeNode)())
        Assert.Equal("XDataBank (Bank)", bank.Text)
        ' Containers read as their type followed by the id in brackets, while plain values keep
        ' the name = value form.
        Assert.Equal({"IntResourceDetails (Health)", "Spawn (3)", "Title = Island", "WeaponResourceDetails (Weapon)"}, NodeTexts(bank.Nodes))
        Assert.Equal({"Name = Bazooka", "WeaponData (BazookaData)"}, NodeTexts(FindNode(bank.Nodes, "WeaponResourceDetails (Weapon)").Nodes))
        CloseSaved(form)
    End Sub

    <Fact>
    Public Sub SubmitWritesTextValueAndAttribute()
        Dim form As Main = OpenSample()
        form.treCont.SelectedNode = FindNode(form.treCont.Nodes, "Health = 100")
        Assert.Equal("100", form.txtEdit.Text)
        Assert.True(form.butOK.Enabled)
        ' Spawn (3) holds attributes rather than one value, so OK and the edit box are both
        ' disabled.
        form.treCont.SelectedNode = FindNode(form.treCont.Nodes, "Spawn (3)")
        Assert.False(form.butOK.Enabled Or form.txtEdit.Enabled)
        form.treCont.SelectedNode = FindNode(form.treCont.Nodes, "Health = 100")
        form.txtEdit.Text = "250"
        form.butOK.PerformClick()
        ' Submitting rewrites the Value element in the package text, sets the global Unsaved flag
        ' and relabels the selected node.
        Assert.Contains("<Value>250</Value>", PackageOf(form).Data)
        Assert.True(Unsaved)
        Assert.Equal("Health = 250", form.treCont.SelectedNode.Text)
        ' An attribute of a self-closing tag, made shorter so the rewrite must not skip the next one.
        form.treCont.SelectedNode = FindNode(form.treCont.Nodes, "x = 10")
        Assert.Equal("10", form.txtEdit.Text)
        form.txtEdit.Text = "7"
        form.butOK.PerformClick()
        Assert.Contains("<Spawn x='7' y='20' z='30'/>", PackageOf(form).Data)
        Assert.Equal("x = 7", form.treCont.SelectedNode.Text)
        ' Opening another package must not look the old nested selection up in the new one.
        Dim other As String = Path.Combine(Path.GetDirectoryName(SamplePackage()), "other.xml")
        ' A package with a single container, whose only variable becomes the only root node.
        File.WriteAllText(other, "<?xml version='1.0'?><xomArchive><xomObjects><XDataBank id='Sea'><Depth>9</Depth></XDataBank></xomObjects></xomArchive>")
        PackageOf(form).Load(other)
        form.Redraw()
        Assert.Equal({"Depth = 9"}, NodeTexts(form.treCont.Nodes))
        ' Both edit controls are disabled again once the new package is drawn.
        Assert.False(form.butOK.Enabled Or form.txtEdit.Enabled)
        CloseSaved(form)
    End Sub

    <Fact>
    Public Sub SaveKeepsOldFile()
        Dim form As Main = OpenSample()
        Dim package As clsW3DPackage = PackageOf(form)
        Dim original As String = File.ReadAllText(package.Filename)
        form.treCont.SelectedNode = FindNode(form.treCont.Nodes, "Title = Island")
        ' A non-ASCII value checks that saving and reloading keep the text in Windows-1252.
        form.txtEdit.Text = "Tür"
        form.butOK.PerformClick()
        form.butSave.PerformClick()
        Assert.False(Unsaved)
        ' The .old copy holds the text as it was before the save.
        Assert.Equal(original, File.ReadAllText(Path.ChangeExtension(package.Filename, "old")))
        Dim saved As String = File.ReadAllText(package.Filename, Text.Encoding.GetEncoding(1252))
        Assert.Equal(original.Replace("Island", "Tür"), saved)
        ' Reloading the saved file must give back exactly the written text, ü included.
        package.Load(package.Filename)
        Assert.Equal(saved, package.Data)
        CloseSaved(form)
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveChanges()
        Dim form As Main = OpenSample()
        form.treCont.SelectedNode = FindNode(form.treCont.Nodes, "Title = Island")
        ' Pressing OK without changing the text still sets Unsaved, which makes Close ask.
        form.butOK.PerformClick()
        ' Cancel keeps the form open, while Yes saves before closing, clears Unsaved and leaves a
        ' .old file.
        Assert.Equal("Unsaved Data", AnswerMsgBox(AddressOf form.Close, DialogResult.Cancel))
        Assert.True(form.Visible)
        Assert.Equal("Unsaved Data", AnswerMsgBox(AddressOf form.Close, DialogResult.Yes))
        Assert.False(Unsaved)
        Assert.True(File.Exists(Path.ChangeExtension(PackageOf(form).Filename, "old")))
        ' The form is already closed and Unsaved is false, so only Dispose remains and CloseSaved
        ' is not needed.
        form.Dispose()
    End Sub

End Class
