' Locates one tag in a text, either as the n-th "<" or as the first "<" after a position, and
' reads its name and single-quoted attributes into Name and Vars. StartPos and EndPos hold the "<"
' and the following ">". CStartPos, CEndPos and Content are derived from them and the two flags on
' every access. Load does the work for New, LoadByPos and NextTag, and Save writes the name and
' then the attributes back into the tag's own copy of the text.
Imports WormsPackageReader.modChar
Imports WormsPackageReader.modW3DContainer

Public Class clsW3DTag

    ''' <summary>
    ''' TagNum is the 1-based count of "&lt;" characters up to this tag; every "&lt;" in the text
    ''' counts.
    ''' </summary>
    Public TagNum, StartPos, EndPos As Integer
    Private theText As String
    Public isTerminated, isTerminator As Boolean
    Public isLoaded As Boolean = False

    Private aName As String 'Name des Tags

    Private OldName As String

    Public Vars As New Collection 'Variablen speicher

    ''' <summary>
    ''' Example: for "&lt;a x='1'/&gt;" at position 1, EndPos is 10, CStartPos 2 and CEndPos 8,
    ''' giving "a x='1'". For "&lt;/a&gt;", CStartPos and CEndPos are both 3, giving "a".
    ''' </summary>
    Public ReadOnly Property Content As String 'Tag Inhalt - String
        Get
            Return Mid2(theText, CStartPos, CEndPos)
        End Get
    End Property

    Public Property Name As String
        Set(ByVal Value As String)
            aName = Value
        End Set
        Get
            Return aName
        End Get
    End Property

    Public ReadOnly Property CStartPos As Integer
        Get
            Dim I As Integer = 1
            If isTerminator Then I += 1
            Return StartPos + I
        End Get
    End Property

    Public ReadOnly Property CEndPos As Integer
        Get
            Dim I As Integer = -1
            If isTerminated Then I -= 1
            Return EndPos + I
        End Get
    End Property

    ''' <summary>
    ''' A positive aStartPos gives the first "&lt;" at or after it, and TagNum is ignored. Otherwise
    ''' TagNum "&lt;" characters are counted from the start, and 0 is returned when the text has
    ''' fewer.
    ''' </summary>
    Public ReadOnly Property CalcStartPos(Optional ByVal aStartPos As Integer = -1) As Integer
        Get
            Dim I, C, S As Integer

            If aStartPos > 0 Then
                C = InStr(aStartPos, theText, "<")
            Else
                For I = 1 To TagNum
                    S = C
                    C = InStr(C + 1, theText, "<")
                    If C = 0 Then
                        MsgBox("FileEnd at " & S & "!", MsgBoxStyle.Critical, "Error")
                        Exit For
                    End If
                    If C <= S Then
                        MsgBox("Lower Tag at " & C & "/" & S & "!", MsgBoxStyle.Critical, "Error")
                        Exit For
                    End If
                Next
            End If

            Return C
        End Get
    End Property

    Public ReadOnly Property CalcEndPos(Optional ByVal aStartPos As Integer = -1) As Integer
        Get
            Return InStr(CalcStartPos(aStartPos) + 1, theText, ">")
        End Get
    End Property

    Public Sub RecalcPos(Optional ByVal aStartPos As Integer = -1)
        StartPos = CalcStartPos(aStartPos)
        EndPos = CalcEndPos(aStartPos)
    End Sub

#Region "Vars"

    '=== VARS ===

    Private Function AddVar(ByVal Value As String, ByVal Name As String) As Integer
        ' Vars is keyed by attribute name, so a name repeated within one tag makes Collection.Add
        ' throw.
        Dim o As aValueS

        o.ID = Vars.Count + 1
        o.Name = Name
        o.Value = Value

        Vars.Add(o, Name)
        Return o.ID

    End Function

    ''' <summary>
    ''' Pairs must read name='value' with one space before each name. The first space ends the tag
    ''' name, and only single quotes delimit values. A tag without "=" gets an empty Vars.
    ''' </summary>
    Private Sub LoadVars()
        Dim _Content As String = Content
        Dim _E, _S, _D, _C As Integer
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

            AddVar(VarValue, VarName)

            _E = InStr(_C + 1, _Content, " ")
            _D = InStr(_E + 1, _Content, "=")
        End While

    End Sub

    Private Sub SaveVars()
        Dim _Content As String = Content
        Dim _E, _S, _D, _C As Integer
        _E = InStr(_Content, " ")
        _D = InStr(_E + 1, _Content, "=")

        Dim i As Integer
        Dim VarName As String
        Dim VarValue As String

        While (_E <> 0) And (_D <> 0)
            i += 1
            _S = _D + 1
            _C = InStr(_S + 1, _Content, "'")

            VarName = Mid2(_Content, _E + 1, _D - 1)
            VarValue = Mid2(_Content, _S + 1, _C - 1)

            If Len(VarName) > 0 Then _
            DelFromText(_Content, VarName, _E + 1, 1)
            AddToText(_Content, _E + 1, Vars(i).Name)

            If Len(VarValue) > 0 Then _
            DelFromText(_Content, VarValue, _S + 1, 1)
            AddToText(_Content, _S + 1, Vars(i).Value)
            _C = InStr(_S + 1, _Content, "'") ' the new value may differ in length

            _E = InStr(_C + 1, _Content, " ")
            _D = InStr(_E + 1, _Content, "=")
        End While

        ' Content and CStartPos still reflect the old text, because theText and StartPos change
        ' only from here on.
        DelFromText(theText, Content, CStartPos, 1)
        AddToText(theText, CStartPos, _Content)

        RecalcPos()

    End Sub

#End Region

#Region "NameHandling"

    '=== Namen ===

    Private Sub LoadName()
        ' A space beyond CEndPos lies outside this tag, so the whole content becomes the name, as
        ' for "</a>".
        Dim e As Integer = InStr(CStartPos, theText, " ")
        If e > CEndPos Then e = 0
        If e = 0 Then
            aName = Mid2(theText, CStartPos, CEndPos)
        Else
            aName = Mid2(theText, CStartPos, e - 1)
        End If
        ' OldName records the name as written in the text, which SaveName needs in order to find
        ' and remove it.
        OldName = aName
    End Sub

    Private Sub SaveName()
        DelFromText(theText, OldName, StartPos, 1)
        AddToText(theText, StartPos + 1, aName)
        OldName = aName
        RecalcPos()
    End Sub

#End Region

    Public Sub New(ByRef FileText As String, ByVal aTagNum As Integer, Optional ByVal aStartPos As Integer = -1)
        Load(FileText, aTagNum, aStartPos)
    End Sub

    ''' <summary>
    ''' The flags are set before LoadName and LoadVars because CStartPos and CEndPos depend on them.
    ''' </summary>
    Public Function Load(ByRef FileText As String, ByVal aTagNum As Integer, Optional ByVal aStartPos As Integer = -1) As Boolean
        Clear()
        TagNum = aTagNum
        theText = FileText
        RecalcPos(aStartPos)
        isTerminated = (Mid(theText, EndPos - 1, 1) = "/")
        isTerminator = (Mid(theText, StartPos + 1, 1) = "/")

        If StartPos = 0 Then
            isLoaded = False
            Return False
        Else
            LoadName()
            LoadVars()
            isLoaded = True
            Return True
        End If
    End Function

    ''' <summary>
    ''' Example: in "&lt;a&gt;&lt;b&gt;" with Start 3, the "&lt;" at 1 is counted, the loop stops at
    ''' the "&lt;" at 4, and tag 2 is loaded.
    ''' </summary>
    Public Function LoadByPos(ByRef FileText As String, ByVal Start As Integer) As Boolean
        Dim TagNum As Integer = 0
        Dim S As Integer = 0

        S = InStr(1, FileText, "<")
        While S < Start And S <> 0
            TagNum += 1
            S = InStr(S + 1, FileText, "<")
        End While

        If S = 0 Then
            isLoaded = False
            Return False
        Else
            Return Load(FileText, TagNum + 1) ' the tag at S follows the TagNum counted before it
        End If

    End Function

    Public Sub Save()
        ' SaveName runs first because its RecalcPos refreshes the positions SaveVars reads Content
        ' from.
        SaveName()
        SaveVars()
    End Sub

    Private Sub Clear()
        isLoaded = False
        For i As Integer = 1 To Vars.Count
            Vars.Remove(1)
        Next
    End Sub

    ''' <summary>
    ''' With OverwriteMe, this object is reloaded and its Vars cleared; otherwise a new tag is
    ''' built. The search starts after this tag's "&gt;", and TagNum+1 records the ordinal.
    ''' </summary>
    Public Function NextTag(Optional ByVal OverwriteMe As Boolean = False) As clsW3DTag
        If OverwriteMe Then
            Load(theText, TagNum + 1, EndPos + 1)
            Return Me
        Else
            Return New clsW3DTag(theText, TagNum + 1, EndPos + 1)
        End If
    End Function

End Class
