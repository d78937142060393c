' Reads an XML package into Data as one string, walks its tags in order with one reused clsW3DTag,
' and turns each tag at the fourth nesting level into a clsW3DContainer whose deeper tags become
' its variables and values. Load must run first, because SetVar, SaveTagVars and Save all work on
' the Data and Container it fills. SaveTagVars splices a tag's rewritten attributes back into
' Data. Save writes Data out after moving any existing file to a backup name.
Option Explicit On

Imports WormsPackageReader.modChar
Imports WormsPackageReader.modFile
Imports WormsPackageReader.modPackage
Imports WormsPackageReader.modW3DContainer

Public Class clsW3DPackage

    ''' <summary>
    ''' The whole file text; the CStartPos of a tag handed to SaveTagVars is used as an offset into
    ''' it.
    ''' </summary>
    Public Data As String

    ''' <summary>
    ''' Keyed by lowercased WormsID. Items are only appended until Clear empties the collection, so
    ''' each container's numeric ID equals its index.
    ''' </summary>
    Public Container As New Collection

    Private aFilename As String

    Public Property Filename() As String
        Get
            Return aFilename
        End Get
        Set(ByVal Value As String)
            aFilename = Value
        End Set
    End Property

    Public ReadOnly Property OldFilename As String
        Get
            Dim Pos As Integer = GetLast(aFilename, ".")
            ' Keeps the first Pos characters and appends "old". If GetLast gives the last dot's
            ' position, "pkg.xml" becomes "pkg.old".
            Return Mid(aFilename, 1, Pos) & "old"
        End Get
    End Property

#Region "Container"

    ''' <summary>
    ''' The numeric ID is the next index, so a container is reachable by number or by its lowercased
    ''' WormsID. A WormsID already present makes Collection.Add throw.
    ''' </summary>
    Public Function AddContainer(ByVal TypeName As String, ByVal ID As String) As Integer
        Dim h As New clsW3DContainer(Me)
        h.ID = Container.Count + 1
        h.WormsID = ID
        h.Type = TypeName
        Container.Add(h, LCase(ID))

        Return h.ID
    End Function

#End Region

#Region "Template Setter"

    Public Function SetVar(ByVal ContID As String, ByVal VarID As Integer, Optional ByVal ValueID As Integer = 1, Optional ByVal NewValue As String = "")
        ' ContID is a String, so Container is indexed by key, and SetVar is resolved on the stored
        ' object at run time.
        With Container(ContID)
            .SetVar(VarID, ValueID, NewValue)
        End With
    End Function

#End Region

    ''' <summary>
    ''' Walks the tag's name='value' pairs left to right and overwrites the i-th name and value with
    ''' theTag.Vars(i), so Vars needs at least as many entries as the text has pairs.
    ''' </summary>
    Public Sub SaveTagVars(ByVal theTag As clsW3DTag)
        Dim _Content As String = theTag.Content
        Dim _E, _S, _D, _C As Integer
        ' Example: in "T a='1'", _E=2, _D=4, _S=5 and _C=7, so the name is the span 3..3, "a", and
        ' the value is the span 6..6, "1".
        _E = InStr(_Content, " ")
        _D = InStr(_E + 1, _Content, "=")

        Dim i As Integer
        Dim VarName As String
        Dim VarValue As String

        While _E <> 0 And _D <> 0
            i += 1
            _S = _D + 1
            _C = InStr(_S + 1, _Content, "'")

            VarName = Mid2(_Content, _E + 1, _D - 1)
            VarValue = Mid2(_Content, _S + 1, _C - 1)

            If Len(VarName) > 0 Then _
            DelFromText(_Content, VarName, _E + 1, 1)
            AddToText(_Content, _E + 1, theTag.Vars(i).Name)

            If Len(VarValue) > 0 Then _
            DelFromText(_Content, VarValue, _S + 1, 1)
            AddToText(_Content, _S + 1, theTag.Vars(i).Value)
            _C = InStr(_S + 1, _Content, "'") ' the new value may differ in length

            ' The search resumes after the closing quote, so spaces inside a value are not taken
            ' as separators.
            _E = InStr(_C + 1, _Content, " ")
            _D = InStr(_E + 1, _Content, "=")
        End While

        ' theTag.Content still returns the tag's unchanged text; that text is removed from Data
        ' and the rewritten text is inserted at the same CStartPos.
        DelFromText(Data, theTag.Content, theTag.CStartPos, 1)
        AddToText(Data, theTag.CStartPos, _Content)

        theTag.RecalcPos()
    End Sub

    Public Function Load(ByVal newFilename As String) As Boolean
        Dim W3DT As clsW3DTag
        Dim LastOrd As Integer
        Dim MoreTags As Boolean = True
        Dim XOMContainer As clsW3DContainer

        If Not FileIsPresent(newFilename) Then
            MsgBox("File '" & newFilename & "' not found!", MsgBoxStyle.Critical, "Error")
            Return False
        End If

        ' Only the last four characters are compared, case-insensitively.
        If LCase(Mid(newFilename, Len(newFilename) - 3, 4)) <> ".xml" Then
            MsgBox("File '" & newFilename & "' is no XML File", MsgBoxStyle.Critical, "Error")
            Return False
        End If

        Filename = newFilename
        ' Emptying Container here makes container IDs restart at 1.
        Clear()

        Data = File2Text(aFilename)
        W3DT = New clsW3DTag(Data, 1) ' prepare "?XML"


        While MoreTags
            ' LastOrd is the nesting depth. It rises on every tag that is not a closing tag, and
            ' it falls after closing and self-closed tags are handled. The declaration counts as 1
            ' because "?>" is not "/>", so xomarchive is 2, xomobjects 3 and each container 4.
            If Not W3DT.isTerminator Then LastOrd += 1
            Select Case LCase(W3DT.Name)
                Case "?xml"

                Case "xomarchive"
                    ' The closing xomarchive tag ends the walk even if more text follows.
                    If W3DT.isTerminator Then Exit While
                Case "xomobjects"
                Case Else
                    If LastOrd = 4 Then
                        If Not W3DT.isTerminator Then
                            ' The first attribute's value becomes the WormsID, so a depth-4 tag
                            ' needs at least one attribute.
                            Dim x As Integer = AddContainer(W3DT.Name, CStr(W3DT.Vars(1).Value))
                            XOMContainer = CType(Container(x), clsW3DContainer)
                        End If

                    ElseIf LastOrd > 4 Then
                        If Not W3DT.isTerminator Then
                            ' XOMContainer keeps the last depth-4 container, and every deeper
                            ' opening tag is added to it.
                            Dim i As Integer = XOMContainer.AddVar(W3DT.Name, W3DT.TagNum, W3DT.isTerminated)


                            If W3DT.Vars.Count > 0 Then

                                For L As Integer = 1 To W3DT.Vars.Count
                                    XOMContainer.AddValue(i, W3DT.Vars(L).Value, CStr(W3DT.Vars(L).Name))
                                Next
                            Else
                                If Not W3DT.isTerminated Then
                                    ' Without True, NextTag returns a separate tag and leaves W3DT
                                    ' in place. Text between an attribute-less tag and its
                                    ' matching closing tag becomes the value "Default".
                                    Dim b As clsW3DTag = W3DT.NextTag
                                    If b.isTerminator And b.Name = W3DT.Name Then XOMContainer.AddValue(i, Mid2(Data, W3DT.EndPos + 1, b.StartPos - 1), "Default")
                                End If
                            End If

                        End If


                    Else
                        ' Other tag names above depth 4 are reported, but the walk continues.
                        MsgBox("Unallowed Section (" & LastOrd & ") in Container '" & W3DT.Name & "'!", MsgBoxStyle.Critical, "Error")
                    End If
            End Select

            If W3DT.isTerminator Then LastOrd -= 1
            If W3DT.isTerminated Then LastOrd -= 1

            ' Reloads W3DT at the next "<" after its ">". isLoaded turns False when none remains,
            ' which ends the loop.
            W3DT.NextTag(True)
            MoreTags = W3DT.isLoaded
        End While


        Return True
    End Function

    Public Function Save() As Boolean
        ' Any earlier backup is deleted first so that Rename can move the current file to
        ' OldFilename before the new write.
        If FileIsPresent(Filename) Then
            If FileIsPresent(OldFilename) Then Kill(OldFilename)
            Rename(Filename, OldFilename)
        End If
        Text2File(Data, Filename)

        Unsaved = False

        Return True
    End Function

    Public Sub New()
    End Sub

    Private Sub Clear()
        Unsaved = False

        Data = ""
        ' The bound is read once, so removing item 1 that many times empties the collection.
        For i As Integer = 1 To Container.Count
            Container.Remove(1)
        Next
    End Sub

End Class
