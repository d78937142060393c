Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Der vom Windows Form Designer generierte Code "

    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Public WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents butOpen As System.Windows.Forms.Button
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents treCont As System.Windows.Forms.TreeView
    Friend WithEvents txtEdit As System.Windows.Forms.TextBox
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents chkComplex As System.Windows.Forms.CheckBox
    Friend WithEvents grpChange As System.Windows.Forms.GroupBox
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem

    'Erforderlich für den Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    'Die Dispose-Prozedur überschreibt Dispose in der Basisklasse, um die 
    'Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form Designer erforderlich
    'Das Bearbeiten kann mit dem Windows Form Designer erfolgen.  
    'Der Code kann mit dem Code-Editor NICHT bearbeitet werden.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.butOpen = New System.Windows.Forms.Button()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.butSave = New System.Windows.Forms.Button()
        Me.treCont = New System.Windows.Forms.TreeView()
        Me.txtEdit = New System.Windows.Forms.TextBox()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.butOK = New System.Windows.Forms.Button()
        Me.chkComplex = New System.Windows.Forms.CheckBox()
        Me.grpOptions = New System.Windows.Forms.GroupBox()
        Me.grpChange = New System.Windows.Forms.GroupBox()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuOpen = New System.Windows.Forms.MenuItem()
        Me.mnuSave = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.grpOptions.SuspendLayout()
        Me.grpChange.SuspendLayout()
        Me.SuspendLayout()
        '
        'butOpen
        '
        Me.butOpen.Location = New System.Drawing.Point(8, 72)
        Me.butOpen.Name = "butOpen"
        Me.butOpen.Size = New System.Drawing.Size(72, 24)
        Me.butOpen.TabIndex = 7
        Me.butOpen.Text = "Open"
        '
        'dlgOpen
        '
        Me.dlgOpen.DefaultExt = "xom"
        Me.dlgOpen.Filter = "Worms3D XML Packages|*.xml"
        Me.dlgOpen.Title = "Open Package File"
        '
        'butSave
        '
        Me.butSave.Enabled = False
        Me.butSave.Location = New System.Drawing.Point(8, 96)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(72, 24)
        Me.butSave.TabIndex = 8
        Me.butSave.Text = "Save"
        '
        'treCont
        '
        Me.treCont.HideSelection = False
        Me.treCont.ImageIndex = -1
        Me.treCont.Location = New System.Drawing.Point(8, 24)
        Me.treCont.Name = "treCont"
        Me.treCont.SelectedImageIndex = -1
        Me.treCont.Size = New System.Drawing.Size(240, 312)
        Me.treCont.Sorted = True
        Me.treCont.TabIndex = 1
        '
        'txtEdit
        '
        Me.txtEdit.Enabled = False
        Me.txtEdit.Location = New System.Drawing.Point(8, 16)
        Me.txtEdit.Name = "txtEdit"
        Me.txtEdit.Size = New System.Drawing.Size(192, 20)
        Me.txtEdit.TabIndex = 3
        Me.txtEdit.Text = ""
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(8, 8)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(240, 16)
        Me.lblFile.TabIndex = 9
        Me.lblFile.Text = "Container View"
        '
        'butOK
        '
        Me.butOK.Enabled = False
        Me.butOK.Location = New System.Drawing.Point(208, 16)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(64, 24)
        Me.butOK.TabIndex = 4
        Me.butOK.Text = "Submit"
        '
        'chkComplex
        '
        Me.chkComplex.Location = New System.Drawing.Point(8, 16)
        Me.chkComplex.Name = "chkComplex"
        Me.chkComplex.Size = New System.Drawing.Size(72, 16)
        Me.chkComplex.TabIndex = 6
        Me.chkComplex.Text = "Complex"
        '
        'grpOptions
        '
        Me.grpOptions.Controls.AddRange(New System.Windows.Forms.Control() {Me.butSave, Me.chkComplex, Me.butOpen})
        Me.grpOptions.Location = New System.Drawing.Point(256, 8)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(88, 128)
        Me.grpOptions.TabIndex = 5
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'grpChange
        '
        Me.grpChange.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtEdit, Me.butOK})
        Me.grpChange.Location = New System.Drawing.Point(8, 344)
        Me.grpChange.Name = "grpChange"
        Me.grpChange.Size = New System.Drawing.Size(280, 48)
        Me.grpChange.TabIndex = 2
        Me.grpChange.TabStop = False
        Me.grpChange.Text = "Change Value"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpen, Me.mnuSave, Me.mnuExit})
        Me.MenuItem1.Text = "File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 0
        Me.mnuOpen.Text = "Open"
        '
        'mnuSave
        '
        Me.mnuSave.Index = 1
        Me.mnuSave.Text = "Save"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 2
        Me.mnuExit.Text = "Exit"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout})
        Me.MenuItem2.Text = "Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 0
        Me.mnuAbout.Text = "About"
        '
        'Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 398)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpChange, Me.grpOptions, Me.lblFile, Me.treCont})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "Main"
        Me.Text = "Worms 3D Package Reader"
        Me.grpOptions.ResumeLayout(False)
        Me.grpChange.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
