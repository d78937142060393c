Imports System.IO
Imports System.Reflection

''' <summary>
''' Shared steps for the tests: a fresh copy of the sample package, the real Main form as Sub Main
''' makes it, and an answer to the message box that a call opens.
''' </summary>
Friend Module Helpers

    Function SamplePackage() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, "sample.xml")
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "sample.xml"), file)
        Return file
    End Function

    Function ShowMain() As Main
        Dim form As New Main
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Function PackageOf(ByVal form As Main) As clsW3DPackage
        Return CType(GetType(Main).GetField("WPack", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), clsW3DPackage)
    End Function

    ''' <summary>Opens the sample package in a shown Main form, as the Open button does.</summary>
    Function OpenSample(Optional ByVal complex As Boolean = False) As Main
        Dim form As Main = ShowMain()
        form.chkComplex.Checked = complex
        PackageOf(form).Load(SamplePackage())
        form.Redraw()
        Return form
    End Function

    Sub CloseSaved(ByVal form As Main)
        Unsaved = False
        form.Close()
        form.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the action and answers the first modal box it opens with the given result. Returns the
    ''' box's caption, or Nothing when none opened.
    ''' </summary>
    Function AnswerMsgBox(ByVal action As Action, ByVal result As DialogResult) As String
        Dim caption As String = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    If box.Modal Then caption = box.Text : box.DialogResult = result : timer.Stop() : Exit For
                Next
            End Sub
        timer.Start()
        action()
        timer.Stop()
        timer.Dispose()
        Return caption
    End Function

    Function NodeTexts(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    Function FindNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found As TreeNode = FindNode(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Module
