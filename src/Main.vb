' Hosts a single window for browsing and editing a loaded package: the open dialog loads a file
' into WPack, Redraw rebuilds the tree from its first XDataBank container, and selecting a node
' shows its value for editing. Each node's Tag is a '*'-separated path that ProcessSel stores in
' SelTag and butOK_Click later uses to write the edited text back through SetVar. Redraw raises
' noChange while it rebuilds, so tree events fired by clearing and refilling are ignored, and it
' calls ProcessSel itself when it is done. Edits set Unsaved, which the closing handler checks
' before letting the window go.
Imports System.Xml

Partial Public Class Main

    <STAThread()> Public Shared Sub Main()
        Application.Run(New Main)
    End Sub

    Public Sub New()
        MyBase.New()

        'Hinweis: Die folgende Prozedur ist für den Windows Form Designer erforderlich
        'Das Bearbeiten kann mit dem Windows Form Designer erfolgen.  
        'Der Code kann mit dem Code-Editor NICHT bearbeitet werden.
        If MidLeft(AppPath, 2) = "\\" Then
            MsgBox("It is not possible to run the Application from a Network Resource!", MsgBoxStyle.Critical, "Error")
        Else
            ' When the check above detects a network path, the controls are never built and only
            ' the message appears; Main_Load then closes the form.
            Me.InitializeComponent()
        End If
    End Sub

    ''' <summary>
    ''' Holds the one package shared by loading, saving, drawing and editing.
    ''' </summary>
    Private WPack As New clsW3DPackage
    ''' <summary>
    ''' True while Redraw rebuilds the tree, so AfterSelect does not react to the intermediate
    ''' selection changes.
    ''' </summary>
    Private noChange As Boolean = False

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmMain = Me
        Me.Text = ProgramName
        If MidLeft(AppPath, 2) = "\\" Then
            Me.Close()
        Else
            ' The layout is computed again here, after the form has scaled to its font.
            Me.Main_Resize(Me, EventArgs.Empty)
            ' Without a loaded file, Redraw does nothing, so the tree stays empty at startup.
            Me.Redraw()
        End If
    End Sub

    Public Sub InitDialog()
        If MidLeft(AppPath, 2) = "\\" Then
            MsgBox("It is not possible to run the Application from a Network Resource!", MsgBoxStyle.Critical, "Error")
            Me.Close()
        Else
            Me.dlgOpen.DefaultExt = "xom"
            Me.dlgOpen.Filter = "Worms3D XML Packages|*.xml"
            Me.dlgOpen.Title = "Open Package File"
        End If
    End Sub

#Region " Datei öffnen "

    Private Sub butOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOpen.Click
        If Me.dlgOpen.ShowDialog() = DialogResult.OK Then
            ' The file is loaded before Redraw runs, because Redraw draws nothing while
            ' WPack.Filename is empty.
            WPack.Load(Me.dlgOpen.FileName)
            Me.Text = ProgramName & " [" & getFilename(Me.dlgOpen.FileName, True) & "]"
            Me.lblFile.Text = "Container View [" & getFilename(Me.dlgOpen.FileName, True) & "]"
            Me.Redraw()
        End If
    End Sub

#End Region

#Region " Datei speichern "

    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        WPack.Save()
    End Sub

#End Region

#Region " Redraw "

    Private Sub butRedraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Redraw()
    End Sub

#End Region

    Private Sub treCont_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treCont.AfterSelect
        If Not noChange Then
            ' Nodes without a Tag cannot be edited, so the edit box is disabled for them.
            If treCont.SelectedNode.Tag Is Nothing Then
                Me.DeactivateChange()
            Else
                Me.ProcessSel()
            End If
        End If
    End Sub

#Region " Node verarbeiten "

    Public Sub ProcessSel()
        If Not treCont.SelectedNode Is Nothing Then
            ' Steps counts the parts of the Tag, for example a Tag with three '*' gives 4 and one
            ' with five gives 6. Part 2 names the container, part 4 is the variable index and part
            ' 6 the value index.
            Dim Steps As Integer = (1 + CountChar(CStr(treCont.SelectedNode.Tag), "*"))
            Dim cCont As String = CStr(treCont.SelectedNode.Tag)
            Dim Var As String = GetWordSymbol(cCont, 2, "*")
            Dim V1 As Integer = CInt(GetWordSymbol(cCont, 4, "*"))
            Dim V2 As Integer = CInt(GetWordSymbol(cCont, 6, "*"))
            Dim VarName As String = GetWordSymbol(treCont.SelectedNode.Text, 1, " =")
            ' The Tag is kept in SelTag so that butOK_Click edits the path that was shown, without
            ' reading the tree again.
            modPackage.SelTag = cCont
            ' A 4-part Tag points to a variable's own Value and a 6-part Tag to one entry of its
            ' Values. Any other length leaves the edit box disabled.
            If Steps = 4 Then
                Me.ActivateChange(VarName, WPack.Container(Var).Vars(V1).Value)
            ElseIf Steps = 6 Then
                Me.ActivateChange(VarName, WPack.Container(Var).Vars(V1).Values(V2).Value)
            Else
                Me.DeactivateChange()
            End If
        Else
            Me.DeactivateChange()
        End If
    End Sub

#End Region

#Region " Change Fkt "

    Public Sub ActivateChange(ByVal VarName As String, ByVal VarValue As String)
        Me.grpChange.Text = "Change Value [" & VarName & "]"
        Me.txtEdit.Text = VarValue
        Me.txtEdit.Enabled = True
        Me.butOK.Enabled = True
    End Sub

    Public Sub DeactivateChange()
        Me.grpChange.Text = "Change Value"
        Me.txtEdit.Text = ""
        Me.txtEdit.Enabled = False
        Me.butOK.Enabled = False
    End Sub

#End Region

#Region " Variablenwert ändern "

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Dim Steps As Integer = (1 + CountChar(SelTag, "*"))
        Dim Var As String = GetWordSymbol(SelTag, 2, "*")
        Dim V1 As Integer = CInt(GetWordSymbol(SelTag, 4, "*"))
        Dim V2 As Integer = CInt(GetWordSymbol(SelTag, 6, "*"))
        ' A 4-part path is written with value index 1. Other lengths change nothing but still mark
        ' the data as unsaved and redraw.
        If Steps = 4 Then
            WPack.SetVar(Var, V1, 1, Me.txtEdit.Text)
        ElseIf Steps = 6 Then
            WPack.SetVar(Var, V1, V2, Me.txtEdit.Text)
        End If
        Unsaved = True
        ' Redraw rebuilds the whole tree, so the edited value appears and ProcessSel loads it into
        ' the edit box again.
        Redraw()
    End Sub

#End Region

#Region " Redraw-Funktion "

    Public Sub Redraw()
        noChange = True
        If WPack.Filename = "" Then
        Else
            Me.butSave.Enabled = True
            ' SelNode is cleared before drawing. If it is not Nothing after DrawNodes has run,
            ' that node is selected again and scrolled into view.
            SelNode = Nothing
            Me.treCont.BeginUpdate()
            ' Mono's Nodes.Clear keeps a selected node that sits below another one selected.
            Me.treCont.SelectedNode = Nothing
            Me.treCont.Nodes.Clear()
            Dim Item As clsW3DContainer
            For Each Item In WPack.Container
                ' Only the first container whose Type is "XDataBank" is drawn. The checkbox state
                ' and its negation are passed as the two display flags.
                If Item.Type = "XDataBank" Then Item.DrawNodes(Me.treCont.Nodes, Me.chkComplex.Checked, Not Me.chkComplex.Checked) : Exit For
            Next
            Me.treCont.EndUpdate()
            If Not SelNode Is Nothing Then
                frmMain.treCont.SelectedNode = SelNode
                frmMain.treCont.SelectedNode.EnsureVisible()
                ' ProcessSel runs directly here because noChange suppressed AfterSelect during the
                ' rebuild.
                Me.ProcessSel()
            Else
                Me.ProcessSel()
            End If
            noChange = False
        End If
    End Sub

#End Region

    Private Sub chkComplex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkComplex.CheckedChanged
        Me.Redraw()
    End Sub

    Private Sub Main_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' For example, a 600-pixel client width and a 150-pixel grpOptions give a tree 434 wide,
        ' and grpOptions then starts 4 pixels to the right of the tree.
        Me.treCont.Width = MyBase.ClientSize.Width - Me.grpOptions.Width - 16
        Me.treCont.Height = MyBase.ClientSize.Height - Me.grpChange.Height - 32
        Me.grpOptions.Left = Me.treCont.Left + Me.treCont.Width + 4
        Me.grpChange.Top = Me.treCont.Top + Me.treCont.Height + 4
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        butOpen_Click(sender, e)
    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        butSave_Click(sender, e)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        MsgBox(ProgramName & ZUB() & ZUB() & "by Sample Author (author@mail.example)", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "About")
    End Sub

    Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Unsaved is only set by butOK_Click in this code. Yes saves before closing, No closes
        ' without saving, and Cancel keeps the window open.
        If Unsaved Then
            Select Case MsgBox("Do you want to save your Changes before Exit?", MsgBoxStyle.Information Or MsgBoxStyle.YesNoCancel, "Unsaved Data")
                Case MsgBoxResult.Yes
                    WPack.Save()
                Case MsgBoxResult.No
                    ' Nix machen...
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
    End Sub

End Class
