''' <summary>
''' Holds program-wide constants, clipboard text helpers and shared state: an unsaved flag, plus a
''' tag and node pair that callers use to find and reveal a selected tree node.
''' </summary>
Module modPackage

    Public Const ProgName As String = "W3D XML Read"
    Public Const ProgVer As String = "1.01"
    Public Const ProgBeta As Boolean = False

    Public ReadOnly Property ProgramName() As String
        Get
            ' Yields, for example, "W3D XML Read 1.01".
            Return ProgName & " " & ProgVer
        End Get
    End Property

    Friend Sub setClipboardText(ByVal Text As String)
        Dim dataObj As New System.Windows.Forms.DataObject
        dataObj.SetData(System.Windows.Forms.DataFormats.Text, Text)
        System.Windows.Forms.Clipboard.SetDataObject(dataObj)
    End Sub

    ''' <summary>
    ''' When the clipboard holds no text, the function result is never assigned, so it returns
    ''' Nothing.
    ''' </summary>
    Friend Function getClipboardText() As String
        'See if the data contains text.
        If System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent( _
            System.Windows.Forms.DataFormats.Text) Then

            'Return the text.
            getClipboardText = System.Windows.Forms.Clipboard.GetDataObject.GetData( _
                System.Windows.Forms.DataFormats.Text)
        Else
        End If
    End Function

    Public Unsaved As Boolean = False
    Public SelTag As String
    Public SelNode As TreeNode

    ''' <summary>
    ''' SelTag must be set before calling this on each node; the last matching node is kept in
    ''' SelNode.
    ''' </summary>
    Sub CheckSel(ByRef theNode As TreeNode)
        If theNode.Tag = SelTag Then SelNode = theNode : theNode.EnsureVisible()
    End Sub

    Public frmMain As Main

End Module
