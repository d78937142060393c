Imports System.Drawing
Imports System.IO

''' <summary>The rules that opening and editing a package rest on.</summary>
Public Class PackageTests

    <Fact>
    Public Sub TagReadsNameAttributesAndKind()
        ' Spawn closes itself and has one filled and one empty attribute, and a Title element with
        ' text follows it.
        Dim text As String = "<Spawn x='10' y=''/><Title>Island</Title>"
        Dim tag As New clsW3DTag(text, 1)
        Assert.Equal("Spawn", tag.Name)
        Assert.True(tag.isTerminated)
        Assert.False(tag.isTerminator)
        Assert.Equal({"x=10", "y="}, tag.Vars.Cast(Of aValueS)().Select(Function(v) v.Name & "=" & v.Value).ToArray())
        ' Content is everything between the angle brackets, without the closing slash.
        Assert.Equal("Spawn x='10' y=''", tag.Content)
        ' NextTag(True) moves this object on, while NextTag() below returns the following tag,
        ' here Title's closing one, counted as tag 3.
        tag.NextTag(True)
        Assert.Equal({"Title", "False", "0"}, {tag.Name, CStr(tag.isTerminated), CStr(tag.Vars.Count)})
        Dim closing As clsW3DTag = tag.NextTag()
        Assert.True(closing.isTerminator)
        Assert.Equal("Title", closing.Name)
        Assert.Equal(3, closing.TagNum)
        closing.NextTag(True)
        ' Past the last tag the object is unloaded, and LoadByPos from position 1 reads Spawn
        ' again.
        Assert.False(closing.isLoaded)
        Assert.True(closing.LoadByPos(text, 1))
        Assert.Equal("Spawn", closing.Name)
        ' Save rewrites name and attributes; a shorter value must not shift the next attribute.
        Dim spawn As New clsW3DTag("<a/><Spawn x='10' y='20' z='30'/><b/>", 2)
        spawn.Name = "Spot"
        ' Vars counts from 1, so Vars(1) is x.
        spawn.Vars(1).SetValue("7")
        spawn.Save()
        Assert.Equal("Spot", spawn.Name)
        Assert.Equal("Spot x='7' y='20' z='30'", spawn.Content)
    End Sub

    <Fact>
    Public Sub LoadNestsTagsBelowObjectsAsVariables()
        ' The upper-case .XML extension is accepted, whereas the .txt file in the next test is
        ' refused.
        Dim file As String = Path.Combine(Path.GetDirectoryName(SamplePackage()), "nested.XML")
        IO.File.WriteAllText(file, "<?xml version='1.0'?><xomArchive><xomObjects>" &
            "<Obj id='A'><Group><Item>v</Item><Pair a='1' b='2'></Pair></Group><Empty></Empty></Obj>" &
            "<Next id='B'/></xomObjects></xomArchive>")
        Dim package As New clsW3DPackage
        Assert.True(package.Load(file))
        Assert.Equal(2, package.Container.Count)
        Dim obj As clsW3DContainer = CType(package.Container("a"), clsW3DContainer)
        ' Nested tags become one flat list of variables: Group, which holds only tags, has no
        ' values, Pair gets one value per attribute, and Empty gets one empty value.
        Assert.Equal({"Group:0", "Item:1", "Pair:2", "Empty:1"}, obj.Vars.Cast(Of aVariable)().Select(Function(v) v.Name & ":" & v.Values.Count).ToArray())
        Assert.Equal("v", obj("Item"))
        Assert.Equal("2", obj("Pair", "b"))
        Assert.Equal("", obj("Empty"))
        Assert.Equal("Next", CType(package.Container("b"), clsW3DContainer).Type)
    End Sub

    <Fact>
    Public Sub LoadRefusesMissingAndNonXmlFiles()
        Dim package As New clsW3DPackage
        Dim missing As String = Path.Combine(Path.GetTempPath(), "no such package.xml")
        Dim result As Boolean = True
        ' A failed load opens a box captioned Error and returns False, and a .txt name is refused
        ' despite its XML content; Filename stays Nothing.
        Assert.Equal("Error", AnswerMsgBox(Sub() result = package.Load(missing), DialogResult.OK))
        Assert.False(result)
        Dim other As String = Path.ChangeExtension(SamplePackage(), "txt")
        IO.File.WriteAllText(other, "<xomArchive></xomArchive>")
        Assert.Equal("Error", AnswerMsgBox(Sub() result = package.Load(other), DialogResult.OK))
        Assert.False(result)
        Assert.Null(package.Filename)
    End Sub

    <Fact>
    Public Sub LoadReportsObjectOutsideXomObjects()
        Dim file As String = SamplePackage()
        ' An object directly under xomArchive, outside xomObjects, is reported and not loaded.
        IO.File.WriteAllText(file, "<?xml version='1.0'?><xomArchive><Stray id='S'/></xomArchive>")
        Dim package As New clsW3DPackage
        Assert.Equal("Error", AnswerMsgBox(Sub() package.Load(file), DialogResult.OK))
        Assert.Equal(0, package.Container.Count)
    End Sub

    <Fact>
    Public Sub HelpersSplitAndEditText()
        Dim tag As String = "Container*Bank*Variable*3*Value*2"
        ' Word positions are 1-based, so word 2 is Bank and word 6 is the final 2, while asking
        ' past the last word gives Nothing.
        Assert.Equal(5, CountChar(tag, "*"))
        Assert.Equal("Bank", GetWordSymbol(tag, 2, "*"))
        Assert.Equal("2", GetWordSymbol(tag, 6, "*"))
        Assert.Null(GetWordSymbol("Container*Bank*Variable*3", 6, "*"))
        Assert.Equal("Health", GetWordSymbol("Health = 100", 1, " ="))
        Assert.Equal(4, GetLast("a.b.c", "."))
        ' The third argument is an end position, not a length, so characters 2 to 4 come back.
        Assert.Equal("bcd", Mid2("abcdef", 2, 4))
        Dim text As String = "x='1' y='1'"
        ' The search starts at 5, so only the 1 at position 10 goes; AddToText then puts 42 at
        ' position 10, before the closing quote.
        DelFromText(text, "1", 5, 1)
        Assert.Equal("x='1' y=''", text)
        AddToText(text, 10, "42")
        Assert.Equal("x='1' y='42'", text)
        Assert.Equal("", Replace("aaaa", "aa", ""))
        ' Replace2's output contains the search text again, yet that text is not replaced a second
        ' time.
        Assert.Equal("a a b", Replace2("a b", "a", "a a"))
        Assert.Equal(CByte(1), SmallerWord("ab", "abc"))
    End Sub

    <Fact>
    Public Sub HelpersSearchBytesAndInvertColours()
        Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes("zebra ab")
        ' Byte offsets are 0-based: z, e, b, r, a and the space put the first ab at 6.
        Assert.Equal(6, FindString2(bytes, 0, "ab"))
        Assert.Equal(-1, FindString(bytes, 0, "abc"))
        ' With True, black turns into white.
        Assert.Equal(Color.White.ToArgb(), Negative(Color.Black, True).ToArgb())
    End Sub

End Class
