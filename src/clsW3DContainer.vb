' Holds one container of named variables read from a W3D package; each variable keeps one or more
' named values. Values are read or written by variable name through the default property. SetVar
' writes a change back into the parent package's text, either through a tag's variables or by
' replacing the text between the variable's tag and the next tag. DrawNodes renders the container
' into a TreeView, follows "href" values to other containers of the parent, and tags each node
' with a "Container*id*Variable*n" path string.
Option Explicit On

Public Class clsW3DContainer

    Public ID As Integer
    Public WormsID As String

    Public [Type] As String
    ''' <summary>
    ''' This is a 1-based VB Collection; AddVar assigns Count+1 as each ID, so an ID also serves as
    ''' the variable's position.
    ''' </summary>
    Public Vars As New Collection

    Private Parent As clsW3DPackage

    Sub New(ByVal myParent As clsW3DPackage)
        Parent = myParent
    End Sub

    ''' <summary>
    ''' container("Pos") returns the first value of the variable and container("Pos","x") returns
    ''' the value keyed "x"; when names repeat, getVarID picks the first match.
    ''' </summary>
    Default Public Property Variable(ByVal Name As String, Optional ByVal ValueName As String = "") As Object
        Get
            If ValueName = "" Then
                Return Vars(getVarID(Name)).Values(1).Value
            End If
            Return Vars(getVarID(Name)).Values(ValueName).Value
        End Get
        Set(ByVal value As Object)
            If ValueName = "" Then
                Vars(getVarID(Name)).Values(1).Value = value
            Else
                Vars(getVarID(Name)).Values(ValueName).Value = value
            End If
        End Set
    End Property

    Public Function AddVar(ByVal Name As String, ByVal TagID As Integer, Optional ByVal isOneTag As Boolean = False) As Integer
        Dim neuVar As New aVariable

        neuVar.ID = Vars.Count + 1
        neuVar.Name = Name
        neuVar.isOneTag = isOneTag
        neuVar.TagID = TagID
        neuVar.Initialize()

        ' The key joins name and ID, for example "Position3", so two variables may share a name
        ' without a duplicate-key error.
        Vars.Add(neuVar, neuVar.Name & neuVar.ID)

        Return neuVar.ID
    End Function

    Public Function AddValue(ByVal VarID As Integer, ByVal Value As Object, Optional ByVal Name As String = "Default") As Integer
        Dim neuValue As aValueS

        neuValue.ID = CInt(Vars(VarID).Values.Count + 1)
        neuValue.Name = Name
        ' Every value is stored as a string, whatever type is passed in.
        neuValue.Value = CStr(Value)

        ' The value's Name is its key, so adding a second value with the same name, including two
        ' "Default" ones, raises a duplicate-key error.
        Vars(VarID).Values.Add(neuValue, Name)

        Return neuValue.ID
    End Function


    Public Sub SetVar(ByVal VarID As Integer, Optional ByVal ValueID As Integer = 1, Optional ByVal NewValue As String = "")
        Vars(VarID).Values(ValueID).SetValue(NewValue)
        Dim newTag As New clsW3DTag(Parent.Data, CInt(Vars(VarID).TagID), -1)
        If CBool(Vars(VarID).isOneTag) Then
            newTag.Vars(ValueID).SetValue(NewValue)
            Parent.SaveTagVars(newTag)
        Else
            Dim nextTag As clsW3DTag = newTag.NextTag(False)
            ' Everything between this tag's end and the next tag's start is replaced; a tag ending
            ' at 100 followed by one starting at 120 has positions 101 to 119 deleted before the
            ' new value is inserted at 101.
            Dim StartPos As Integer = newTag.EndPos + 1
            Dim EndPos As Integer = nextTag.StartPos - 1
            DelFromText(Parent.Data, Mid2(Parent.Data, StartPos, EndPos), StartPos, 1)
            AddToText(Parent.Data, StartPos, CStr(Vars(VarID).Values(ValueID).Value))
        End If
    End Sub

    Public Sub DrawNodes(ByRef ParentNode As TreeNodeCollection, Optional ByVal Complex As Boolean = False, Optional ByVal DontDrawName As Boolean = False)
        ' In simple mode a ResourceDetails container collapses to a single named entry; Complex
        ' mode shows its full structure.
        If InStr(Type, "ResourceDetails", CompareMethod.Text) > 0 And Complex = False Then
            DrawReferenceNode(ParentNode, Complex)
        Else
            Dim meNode As TreeNode
            If DontDrawName = True Then
                DrawAllNodes(ParentNode, Complex)
            Else
                meNode = ParentNode.Add(Type & " (" & WormsID & ")")
                DrawAllNodes(meNode.Nodes, Complex)
            End If
        End If
    End Sub

    Private Sub DrawAllNodes(ByRef meNode As TreeNodeCollection, Optional ByVal Complex As Boolean = False)
        Dim neuNode As TreeNode

        For Each aVar As aVariable In Vars
            ' A single non-href value becomes a "Name = value" leaf, and a single href value
            ' inlines the referenced container instead. Several values become a parent node with
            ' one child per value. Variables with no values are skipped.
            If aVar.Values.Count = 1 Then
                If aVar.Values(1).Name <> "href" Then
                    neuNode = meNode.Add(aVar.Name & " = " & aVar.Value(1))
                    neuNode.Tag = "Container*" & WormsID & "*Variable*" & CStr(aVar.ID)
                    CheckSel(neuNode)
                Else
                    Dim newC As clsW3DContainer = CType(Parent.Container(aVar.Values(1).Value), clsW3DContainer)
                    newC.DrawNodes(meNode, Complex)
                End If
            ElseIf aVar.Values.Count > 1 Then
                neuNode = meNode.Add(aVar.Name & " (" & CStr(aVar.Values.Count) & ")")

                For Each aValue As aValueS In aVar.Values
                    Dim neuNode2 As TreeNode = neuNode.Nodes.Add(aValue.Name & " = " & aValue.Value)
                    neuNode2.Tag = "Container*" & WormsID & "*Variable*" & CStr(aVar.ID) & "*Value*" & aValue.ID

                    CheckSel(neuNode2)
                Next
            End If
        Next
    End Sub

    Private Sub DrawReferenceNode(ByRef meNode As TreeNodeCollection, Optional ByVal Complex As Boolean = False)
        ' This needs variables named "Value" and "Name" to exist in the container.
        If Vars(getVarID("Value")).Values(1).Name = "href" Then
            Dim neuNode As TreeNode = meNode.Add(Vars(getVarID("Name")).Value)

            Dim SubID As String = CStr(Vars(getVarID("Value")).Values(1).Value)
            Parent.Container(SubID).DrawNodes(neuNode.Nodes, Complex, True)
        ElseIf Vars(getVarID("Value")).Values.Count = 1 Then
            If Vars(getVarID("Value")).Values(1).Name <> "href" Then
                Dim neuNode As TreeNode = meNode.Add(Vars(getVarID("Name")).Value & " = " & Vars(getVarID("Value")).Value)
                neuNode.Tag = "Container*" & WormsID & "*Variable*" & CStr(getVarID("Value"))
                CheckSel(neuNode)
            End If
        ElseIf Vars(getVarID("Value")).Values.Count > 1 Then
            Dim neuNode As TreeNode = meNode.Add(Vars(getVarID("Name")).Value & " (" & Vars(getVarID("Value")).Values.Count & ")")

            Dim Node As TreeNode
            For Each obj As aValueS In Vars(getVarID("Value")).Values
                Node = neuNode.Nodes.Add(obj.Name & " = " & obj.Value)
                Node.Tag = "Container*" & WormsID & "*Variable*" & CStr(getVarID("Value")) & "*Value*" & obj.ID

                CheckSel(Node)
            Next
        End If
    End Sub

    ''' <summary>
    ''' When no name matches, the loop ends and the Integer default 0 is returned, and indexing Vars
    ''' with 0 then raises an error.
    ''' </summary>
    Public Function getVarID(ByVal Name As String) As Integer
        For i As Integer = 1 To Vars.Count
            If Vars(i).Name = Name Then
                Return i
            End If
        Next
    End Function
End Class
