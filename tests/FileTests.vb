Imports System.IO

Public Class FileTests

    <Fact>
    Public Sub FileEditsBytesAndKeepsOld()
        Dim folder As String = Path.GetDirectoryName(SamplePackage())
        Dim name As String = Path.Combine(folder, "data.bin")
        Dim extra As String = Path.Combine(folder, "extra.bin")
        File.WriteAllBytes(name, {0, 1, 2, 3, 4, 5})
        File.WriteAllBytes(extra, {8, 9})
        Dim buffer As New clsFile(name)
        ' DelByte(4, 2) below removes the second 200 and the original 2, so the expected bytes
        ' keep one 200, start with 100 and end with 7 and extra's 8, 9, which Load with True
        ' appends.
        buffer.InsertByte(2, 200, 2)
        buffer.InsertByte(0, 100)
        buffer.DelByte(4, 2)
        buffer.AddByte(7)
        buffer.Load(extra, True)
        Assert.Equal(New Byte() {100, 0, 1, 200, 3, 4, 5, 7, 8, 9}, buffer.getBytes())
        Assert.Equal(10, buffer.Length)
        ' Save with no arguments writes to extra, the file last loaded, and keeps its previous
        ' bytes in extra.old.
        buffer.Save()
        Assert.Equal(buffer.getBytes(), File.ReadAllBytes(extra))
        Assert.Equal(New Byte() {8, 9}, File.ReadAllBytes(Path.Combine(folder, "extra.old")))
        ' Index 3 and count 2 take 200 and 3 out of the ten bytes.
        buffer.Save(name, 3, 2)
        Assert.Equal(New Byte() {200, 3}, File.ReadAllBytes(name))
        ' A missing file is reported and the program goes on.
        Assert.Equal("Error", AnswerMsgBox(Sub() buffer.Load(Path.Combine(folder, "missing.bin")), DialogResult.OK))
    End Sub

End Class
