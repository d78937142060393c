Option Explicit On

''' <summary>
''' All positions in this module are 1-based, as in the VB string functions it wraps.
''' </summary>
Friend Module modChar

    'modified braces function for new version
    'x contains (somewhere) : StartSymbol sContent EndSymbol
    'the function returns the sContent (which can be "" )
    ' Number is for the Number of braces
    ' StartPos defines the startposition for search
    Friend Function GetContent(ByVal pString As String, ByVal StartSymbol As String, ByVal EndSymbol As String, Optional ByVal Number As Short = 1, Optional ByVal StartPos As Long = 1) As Object
        Dim i As Integer
        Dim Pos1 As Integer
        Dim Pos2 As Integer
        Dim CharPos As Integer
        Dim StartInside As Integer
        Dim EndInside As Integer

        If pString = "" Then
            GetContent = "" : Exit Function
        End If

        CharPos = StartPos

        ' Each round searches after the previous end symbol, so Number 2 on "(a)(b)" yields "b".
        ' Only the last pair found is used.
        For i = 1 To Number
            Pos1 = InStr(CharPos, pString, StartSymbol)
            ' The end symbol is searched after the whole start symbol, so the two cannot overlap.
            Pos2 = InStr(Pos1 + Len(StartSymbol), pString, EndSymbol)
            ' neuer suchbeginn
            CharPos = Pos2 + Len(EndSymbol)
        Next

        ' A start or end symbol missing in the last round gives "". Adjacent symbols such as "()"
        ' also give "", through Mid2 with an end before the start.
        If Pos2 = 0 Or Pos1 = 0 Then
            GetContent = "" : Exit Function
        End If

        StartInside = Pos1 + Len(StartSymbol)
        EndInside = Pos2 - 1
        ' For "a(bc)d" with "(" and ")", StartInside is 3 and EndInside is 4, giving "bc".
        GetContent = Mid2(pString, StartInside, EndInside)
    End Function

    'get the word number WordNum of a string (words are separated by spaces)
    'Start is the position in the string where the search begins
    'returns "" if there is no such word
    Friend Function GetWord(ByRef Start As Short, ByVal pString As String, ByRef WordNum As Short) As Object
        Dim i As Short, NextSpace As Short, WordLen As Short
        Dim CurWord As Short

        On Error GoTo ErrorCatch

        GetWord = ""

        i = Start
        CurWord = 1

        Dim ThisChar As String
        Do
            ThisChar = Mid(pString, i, 1)

            ' Runs of spaces are skipped, so "a  b" still has "b" as word 2.
            If ThisChar = " " Then
                i = i + 1
            ElseIf ThisChar = "" Then
                Exit Function
            Else
                'gehe durch die woerter
                NextSpace = InStr(i, pString, " ")

                If NextSpace <= 0 Then
                    WordLen = Len(pString) - i + 1
                    If WordLen <= 0 Then WordLen = 1
                Else
                    WordLen = (NextSpace - i)
                End If

                If CurWord = WordNum Then
                    GetWord = Mid(pString, i, WordLen)
                    Exit Function
                End If
                CurWord = CurWord + 1
                ' When no space follows, NextSpace is 0, so the next Mid call gets start 0 and
                ' raises an error. ErrorCatch then ends the function with the "" set above, which
                ' is how a WordNum past the last word returns.
                i = NextSpace
            End If
        Loop

ErrorCatch:
    End Function

    'get the position of the word number WordNum of a string
    'returns 0 if there is no such word
    Friend Function GetWordPos(ByRef Start As Short, ByVal pString As String, ByRef WordNum As Short)
        Dim i As Short, NextSpace As Short, WordLen As Short
        Dim CurWord As Short

        On Error GoTo ErrorCatch

        GetWordPos = 0

        i = Start
        CurWord = 1

        Dim ThisChar As String
        Do
            ThisChar = Mid(pString, i, 1)

            If ThisChar = " " Then
                i = i + 1
            ElseIf ThisChar = "" Then
                Exit Function
            Else
                'gehe durch die woerter
                NextSpace = InStr(i, pString, " ")

                If NextSpace <= 0 Then
                    WordLen = Len(pString) - i
                    If WordLen <= 0 Then WordLen = 1
                Else
                    WordLen = (NextSpace - i)
                End If

                If CurWord = WordNum Then
                    GetWordPos = i
                    Exit Function
                End If
                CurWord = CurWord + 1
                ' As in GetWord, NextSpace 0 makes the next Mid call fail, and ErrorCatch turns
                ' that into the result 0.
                i = NextSpace
            End If
        Loop

ErrorCatch:
        GetWordPos = 0
    End Function

    'get the next word in a string which starts with a symbol.
    'if a substring is uses a double quote sign, it will neglet contained symbols.
    'sSymbol is the symbol to search.
    Friend Function GetWordSymbol(ByVal sInput As String, ByRef WordNum As Short, ByRef sSymbol As String, Optional ByRef dontCutStrings As Boolean = False) As String
        Dim result As String
        Dim resultpos As Integer
        Dim quote1 As Short, quote2 As Short
        Dim symbolpos As Short
        Dim startpos As Integer
        Dim endpos As Short
        Dim i As Short

        ' endpos is still 0 here, so the first search starts at character 1.
        symbolpos = InStr(endpos + 1, sInput, sSymbol)

        Do
            i = i + 1

            ' Fields are counted from 1. If WordNum is out of range, the result stays Nothing.
            If i = WordNum Then
                If symbolpos > 0 Then
                    startpos = endpos + 1
                    resultpos = symbolpos - 1
                    result = Mid2(sInput, startpos, resultpos)
                Else
                    ' The last field runs to the end of sInput, so "a;b;c" with ";" and WordNum 3
                    ' gives "c".
                    result = Mid(sInput, endpos + 1)
                End If
            End If

            'naechster schritt
            endpos = symbolpos
            'solange kein "gueltiges" symboll gefunden wird, suche weiter
            symbolpos = InStr(endpos + 1, sInput, sSymbol)

            quote1 = InStr(endpos + 1, sInput, Chr(34))
            quote2 = InStr(quote1 + 1, sInput, Chr(34))
            If quote1 > 0 And quote2 > 0 Then
                ' Only the first quote pair after the previous symbol is tested. A symbol between
                ' those quotes is passed over by jumping to the first symbol after the closing
                ' quote.
                If quote1 < symbolpos And quote2 > symbolpos Then
                    symbolpos = InStr(quote2 + 1, sInput, sSymbol)
                End If
            End If
        Loop Until endpos = 0

        GetWordSymbol = result
    End Function

    'is space, !.:,;"()? or a line break (or empty)
    Friend Function IsSpace(ByRef pString As String) As Object
        ' The empty string counts as a separator so that Replace2 accepts a word ending at the end
        ' of the string.
        If pString = "" Or pString = " " Or pString = "!" Or pString = "." Or pString = ":" Or pString = "," Or pString = ";" Or pString = Chr(34) Or pString = "(" Or pString = ")" Or pString = "?" Or pString = vbLf Or pString = vbCr Then
            IsSpace = True
        Else
            IsSpace = False
        End If

    End Function

    'replace all string pString2 in string pString1 with string pString3
    Friend Function Replace(ByVal pString1 As String, ByVal pString2 As String, ByVal pString3 As String) As Object
        Dim cPos As Short
        cPos = 1
        Dim tmp As String
        Dim tmp1 As String
        Dim tmp2 As String

        tmp = pString1
        Do
            ' Positions are kept in a Short, so a match beyond 32767 raises an overflow error.
            cPos = InStr(cPos, tmp, pString2)

            If cPos = 0 Then Replace = tmp : Exit Function

            tmp1 = Mid(tmp, 1, cPos - 1)
            tmp2 = Mid(tmp, cPos + Len(pString2))
            tmp = tmp1 + pString3 + tmp2

            cPos = cPos + Len(pString3)
        Loop
    End Function

    'replace all string pString2 in string pString1 with string pString3
    'if a string is between an interval ([start , ]end]] (sorry for the \) we call it Word2
    'example:  you replace "a" by "b" and you get "Gateway" you get "Gbtewby" without Replace2
    'with Replace2 you get "Gateway" cause there is no word "a" but there is a letter "a"
    Friend Function Replace2(ByVal pString1 As String, ByVal pString2 As String, ByVal pString3 As String) As Object
        'entfernt die zeichenreihe 3 aber nur wenn sie für sich allen steht
        Dim cPos As Short
        cPos = 1
        Dim tmp As String
        Dim tmp1 As String
        Dim tmp2 As String

        tmp = pString1
        Do
            ' CompareMethod.Text makes the match case-insensitive, so "A" also matches "a".
            cPos = InStr(cPos, tmp, pString2, CompareMethod.Text)

            If cPos = 0 Then Replace2 = tmp : Exit Function

            'ein leerzeichen jeweils am anfang und
            'am ende stellen loesung
            If (cPos) = 1 Then
                'ok1
            Else
                If IsSpace(Mid(tmp, cPos - 1, 1)) = True Then
                    'ok 1
                Else
                    GoTo NextItem
                End If
            End If

            ' Past the end Mid returns "", which IsSpace accepts, so a match at the end of the
            ' string counts as a whole word.
            If IsSpace(Mid(tmp, cPos + Len(pString2), 1)) = True Then
                'ok
            Else
                GoTo NextItem
            End If

            tmp1 = Mid(tmp, 1, cPos - 1)
            tmp2 = Mid(tmp, cPos + Len(pString2))
            tmp = tmp1 + pString3 + tmp2
            cPos = cPos + Len(pString3) - 1 ' go on after the inserted text

NextItem:
            ' Moving on by one character lets the next InStr find a later occurrence after a
            ' rejected or replaced one.
            cPos = cPos + 1
        Loop
    End Function

    'return the first entry of a symbol in a String
    'not bound to the first char in string
    '(the symbol could be anywhere in the string)
    'return 0 if none is found
    Friend Function GetFirst(ByVal pString1 As String, ByVal pString2 As String) As Integer
        GetFirst = InStr(1, pString1, pString2)
    End Function

    'return the last entry of a symbol in a String
    'return 0 if none is found
    Friend Function GetLast(ByVal pString1 As String, ByVal pString2 As String) As Integer
        Dim cPos As Short
        Dim tmp As Short
        Dim foundPos As Short
        cPos = 1

        Do
            tmp = foundPos
            foundPos = InStr(cPos, pString1, pString2)
            ' tmp still holds 0 when there was no match at all, so 0 is returned.
            If foundPos = 0 Then GetLast = tmp : Exit Do
            ' Restarting one character after the match takes overlapping matches into account, so
            ' "aa" in "aaa" gives 2.
            cPos = foundPos + 1
        Loop
    End Function

    'return the position of the first letter of a string in the alphabet (a = 1 ... z = 26)
    'returns 0 if it is no letter
    Friend Function LetterNum(ByRef pString As String) As Byte
        Dim sChar As Byte

        ' pString is ByRef, so the caller's variable is cut down to its lowercased first
        ' character.
        pString = LCase(Left(pString, 1))

        If pString = "a" Then sChar = 1
        If pString = "b" Then sChar = 2
        If pString = "c" Then sChar = 3
        If pString = "d" Then sChar = 4
        If pString = "e" Then sChar = 5
        If pString = "f" Then sChar = 6
        If pString = "g" Then sChar = 7
        If pString = "h" Then sChar = 8
        If pString = "i" Then sChar = 9
        If pString = "j" Then sChar = 10
        If pString = "k" Then sChar = 11
        If pString = "l" Then sChar = 12
        If pString = "m" Then sChar = 13
        If pString = "n" Then sChar = 14
        If pString = "o" Then sChar = 15
        If pString = "p" Then sChar = 16
        If pString = "q" Then sChar = 17
        If pString = "r" Then sChar = 18
        If pString = "s" Then sChar = 19
        If pString = "t" Then sChar = 20
        If pString = "u" Then sChar = 21
        If pString = "v" Then sChar = 22
        If pString = "w" Then sChar = 23
        If pString = "x" Then sChar = 24
        If pString = "y" Then sChar = 25
        If pString = "z" Then sChar = 26

        LetterNum = sChar
    End Function

    'takes two strings and returns alphabet order via abc
    'returns 1 if pString1 < pString2
    'returns 2 if pString1 > pString2
    'returns 0 if pString1 = pString2
    Friend Function SmallerWord(ByRef pString1 As String, ByRef pString2 As String) As Byte
        'diese funktion vergleicht 2 worte liegen diese gleich , so wird 0 zurückgeliefert
        'liegt die betreffende stelle in der alphabetischen abfolge vor
        'so wird 1 zurückgegeben
        'liegt sie hinter so wird 2 zurückgegeben
        Dim cPos As Short, tmpC As String

        If Len(pString1) = Len(pString2) Then cPos = Len(pString1)
        If Len(pString1) < Len(pString2) Then cPos = Len(pString1)
        If Len(pString1) > Len(pString2) Then cPos = Len(pString2)

        ' The upper bound is read once before the loop starts, so reusing cPos as the counter
        ' still runs to the shorter length.
        For cPos = 1 To cPos
            tmpC = Mid(pString1, cPos, 1)
            'wenn kleiner so ist der chr wert auch kleiner
            If LetterNum(tmpC) < LetterNum(Mid(pString2, cPos, 1)) Then SmallerWord = 1 : Exit Function
            'wenn größer
            If LetterNum(Mid(pString1, cPos, 1)) > LetterNum(Mid(pString2, cPos, 1)) Then SmallerWord = 2 : Exit Function
        Next

        If Len(pString1) = Len(pString2) Then SmallerWord = 0
        ' When the words match up to the shorter length, the shorter word sorts first, so "ab"
        ' against "abc" gives 1.
        If Len(pString1) < Len(pString2) Then SmallerWord = 1
        If Len(pString1) > Len(pString2) Then SmallerWord = 2
    End Function

    'add or take off characters from string
    'Target is the length which should be received
    'FillWith is the symbol filled to the string if its to short.
    'PasteCutAtEnd decides where to fill/take off (the first or last n signs).
    Friend Function MakeLength(ByVal pString As String, ByVal Target As Integer, ByVal FillWith As String, ByVal PasteCutAtEnd As Boolean) As String
        Dim strLen As Integer

        ' A Target of zero or less gives "" whatever pString is.
        If Target <= 0 Then MakeLength = "" : Exit Function

        strLen = Len(pString)

        'pString will eventually be included in every of these cases

        'wie stehens
        If strLen = Target Then MakeLength = pString : Exit Function

        'length too long, has to be shortened
        If strLen > Target Then
            'add or remove at the end
            If PasteCutAtEnd = True Then
                pString = Mid(pString, 1, Target)
            Else
                ' "abcdef" cut to 4 keeps "abcd" when PasteCutAtEnd is True and "cdef" when False.
                pString = Mid(pString, strLen - Target + 1)
            End If

            MakeLength = pString : Exit Function
        End If

        'length too short, has to be filled
        If strLen < Target Then

            'pastecutatend means put on the end of String (well, I guess...)
            If PasteCutAtEnd = True Then
                ' A FillWith longer than one character overshoots and is cut back, so "ab" to 4
                ' with "xy" gives "abxy". An empty FillWith leaves the string shorter than Target.
                For i As Integer = 1 To Target - strLen
                    pString = (pString + FillWith)
                Next

                'nur 1 zeichen darf eingebaut werden
                If Len(pString) > Target Then pString = Mid(pString, 1, Target)
            Else
                ' "7" filled to 3 with "0" gives "007".
                For i As Integer = 1 To Target - strLen
                    pString = (FillWith + pString)
                Next

                'nur 1 zeichen darf eingebaut werden
                If Len(pString) > Target Then pString = Mid(pString, Len(pString) - Target + 1)
            End If

            MakeLength = pString : Exit Function
        End If

    End Function

    'return the first symbol (non-space character) of a string
    'returns "" if a string consists of nothing but spaces
    Friend Function GetFirstSymbol(ByRef pString As String) As Object
        Dim iChar As String
        Dim cPos As Short

        cPos = 1
Recheck:
        iChar = Mid(pString, cPos, 1)

        ' Only the space character is skipped; tabs and line breaks count as symbols.
        If iChar = " " Then
            cPos = cPos + 1 : GoTo Recheck
        ElseIf iChar = "" Then
            GetFirstSymbol = "" : Exit Function
        Else
            'hier wird iChar als Symbol interpretiert
            GetFirstSymbol = iChar : Exit Function
        End If
    End Function

    'return the last symbol (non-space character) of a string
    'returns Nothing if a string consists of nothing but spaces
    Friend Function GetLastSymbol(ByRef pString As String) As Object

        Dim cPos As Short
        Dim tmp As String
        Dim iChar As String
        cPos = 1


Recheck:

        iChar = Mid(pString, cPos, 1)

        'wenn es ein Leerzeichen ist, überlesen wir es und suchen erneut
        If iChar = " " Then
            cPos = cPos + 1 : GoTo Recheck
        ElseIf iChar = "" Then
            GetLastSymbol = tmp : Exit Function
        Else
            'wenn es etwas anderes ist, so wird es gegebenenfalls als neuer Char interpretiert
            tmp = iChar
            cPos = cPos + 1 : GoTo Recheck
        End If

    End Function

    Friend Function GetNextChar(ByRef pString As String, ByRef Start As Short) As Object
        Dim i As Short
        Dim iChar As String
Recheck:
        iChar = Mid(pString, Start + i, 1)

        ' IsSpace is used, so punctuation and line breaks are skipped as well as spaces.
        If IsSpace(iChar) = True Then
            i = i + 1
            'Sicherheit
            If Start + i > Len(pString) Then Exit Function
            GoTo Recheck
        End If
        GetNextChar = Mid(pString, Start + i, 1)

    End Function

    'normalize the case of the given string .
    'OnlyFirstChar is a switch if only the first char shall transformed
    Friend Function NormCase(ByRef pString As String, Optional ByVal OnlyFirstChar As Boolean = False) As String
        Dim tmp As String
        tmp = UCase(Mid(pString, 1, 1))
        'false is standard cause it is longer ;)
        Select Case OnlyFirstChar
            Case True
                tmp = tmp & Mid$(pString, 2)
            Case Else
                ' By default the rest is lowercased, so "hELLO" gives "Hello", and with
                ' OnlyFirstChar it gives "HELLO".
                tmp = tmp & (LCase(Mid(pString, 2)))
        End Select

        NormCase = tmp
    End Function

    Friend Function GetIP(ByVal stringIP As String, ByRef arrayIP() As Byte) As Object
        'this function devides the ip (011.222.333.4) to the arraIP which could be used  with ipconnect

        Dim i(3) As Short

        i(1) = InStr(1, stringIP, ".")
        i(2) = InStr(i(1) + 1, stringIP, ".")
        i(3) = InStr(i(2) + 1, stringIP, ".")

        arrayIP(0) = CByte(Mid(stringIP, 1, i(1) - 1))
        arrayIP(1) = CByte(Mid(stringIP, i(1) + 1, i(2) - i(1) - 1))
        arrayIP(2) = CByte(Mid(stringIP, i(2) + 1, i(3) - i(2) - 1))
        arrayIP(3) = CByte(Mid(stringIP, i(3) + 1))
    End Function

    'count the symbol entrys in a string
    'returns 0 if none is found
    Friend Function CountChar(ByVal pString As String, ByVal seekStr As String) As Integer
        'counts "out" number of search entries out of 1 string
        Dim srcPos As Integer, Counter As Integer

Recheck:
        ' srcPos starts at 0, so the first search begins at character 1. Overlapping matches
        ' count, so "aa" in "aaa" gives 2.
        srcPos = InStr(srcPos + 1, pString, seekStr)

        If srcPos > 0 Then
            Counter = Counter + 1
            GoTo Recheck
        End If

        CountChar = Counter
    End Function

#Region "Aliases"
    'same as Mid(aString, StartPos, EndPos - StartPos + 1 )
    Friend Function Mid2(ByRef aString As String, ByRef StartPos As Integer, ByRef EndPos As Integer) As String
        ' EndPos is inclusive: Mid2("abcdef", 2, 4) gives "bcd", and EndPos = StartPos - 1 gives
        ' "".
        Mid2 = Mid(aString, StartPos, EndPos - StartPos + 1)
    End Function

    'if the number is negative it will cut off from the end
    Friend Function MidLeft(ByVal pString As String, ByVal NumberOfChars As Integer) As String
        If NumberOfChars > 0 Then
            MidLeft = Mid(pString, 1, NumberOfChars)
        ElseIf NumberOfChars < 0 Then
            ' "abcdef" with -2 gives "abcd". A negative count longer than the string makes Mid
            ' raise an error.
            MidLeft = Mid(pString, 1, Len(pString) + NumberOfChars)
        Else
            Return ""
        End If
    End Function

    'this is an alias for Mid(pString,Len(pString) - NumberOfChars + 1, ...))
    'if the number is negative it will cut off in the other direction
    Friend Function MidRight(ByVal pString As String, ByVal NumberOfChars As Integer) As String
        If NumberOfChars > 0 Then
            ' "abcdef" with 2 gives "ef" and with -2 gives "cdef". A positive count longer than
            ' the string makes Mid raise an error.
            MidRight = Mid(pString, Len(pString) - NumberOfChars + 1)
        ElseIf NumberOfChars < 0 Then
            MidRight = Mid(pString, 0 - NumberOfChars + 1)
        Else
            Return ""
        End If
    End Function
#End Region

#Region "Text"
    Friend Function ZUB() As String
        ' getTextLine searches for vbCrLf itself, so this separator has to stay vbCrLf for
        ' AddTextLine, countTextLines and getTextLine to agree.
        ZUB = vbCrLf
    End Function

    'add plustext to the end (or the start) of referencetext
    Public Sub AddText(ByRef refText As String, ByRef plusText As String, Optional ByRef pasteBefore As Boolean = False)
        If pasteBefore = True Then
            refText = plusText & refText
        Else
            refText = refText & plusText
        End If
    End Sub

    'if referencetext is blank it will fill plustext into it,
    'else it will add ZUB + plustext
    Public Sub AddTextLine(ByRef refText As String, ByRef plusText As String, Optional ByRef pasteBefore As Boolean = False)
        ' An empty refText takes plusText alone, so no leading separator appears.
        If refText = "" Then
            refText = plusText
        Else
            If pasteBefore = True Then
                refText = plusText & ZUB() & refText
            Else
                refText = refText & ZUB() & plusText
            End If
        End If
    End Sub

    Friend Function getTextLine(ByVal sInput As String, ByRef LineNum As Short) As String
        Dim StartPos As Short, EndPos As Short, LineEnd As Short
        Dim Counter As Short, TmpS As String

        StartPos = 1
        Do
            Counter = Counter + 1

            EndPos = InStr(StartPos, sInput, vbCrLf)

            ' EndPos equal to StartPos means an empty line, which the Else branch handles.
            If EndPos > StartPos Then
                LineEnd = EndPos - 1
                TmpS = Mid(sInput, StartPos, LineEnd - StartPos + 1)
            ElseIf EndPos = 0 Then
                LineEnd = Len(sInput)
                TmpS = Mid(sInput, StartPos, LineEnd - StartPos + 1)
            Else
                LineEnd = StartPos - 1
                TmpS = ""
            End If

            StartPos = LineEnd + 3

            'vorsicht meist steht der Base64Code alleine zwischen benen
            'diese muss mit dieser Funktion herausgesucht werden

            If Counter = LineNum Then
                ' A LineNum larger than the line count leaves the result Nothing.
                getTextLine = TmpS : Exit Function
            End If

        Loop Until EndPos = 0
    End Function

    Friend Function countTextLines(ByVal theText As String) As Short
        Dim Count As Short, TmpPos As Integer

Recheck:
        TmpPos = InStr(TmpPos + 1, theText, ZUB())

        If TmpPos > 0 Then
            Count = Count + 1
            GoTo Recheck
        End If

        ' The count is separators plus one, so "" gives 1 and a trailing vbCrLf adds an empty last
        ' line.
        countTextLines = Count + 1
    End Function

    Friend Function getTextLineS(ByVal sInput As String, ByRef Symbol As String, ByRef LineNum As Short) As String

        Dim Counter As Short
        Dim StartPos As Short
        Dim EndPos As Short
        Dim LineEnd As Short
        Dim TmpS As String

        StartPos = 1
        Do
            Counter = Counter + 1

            EndPos = InStr(StartPos, sInput, Symbol)

            If EndPos > StartPos Then
                LineEnd = EndPos - 1
                TmpS = Mid(sInput, StartPos, LineEnd - StartPos + 1)
            ElseIf EndPos = 0 Then
                LineEnd = Len(sInput)
                TmpS = Mid(sInput, StartPos, LineEnd - StartPos + 1)
            Else
                LineEnd = StartPos - 1
                TmpS = ""
            End If

            StartPos = LineEnd + 1 + Len(Symbol)

            'vorsicht meist steht der Base64Code alleine zwischen benen
            'diese muss mit dieser Funktion herausgesucht werden

            If Counter = LineNum Then
                getTextLineS = TmpS : Exit Function
            End If

        Loop Until EndPos = 0
    End Function

    Friend Function countTextLinesS(ByVal theText As String, ByRef Symbol As String) As Short
        Dim Count As Short, TmpPos As Integer

Recheck:
        TmpPos = InStr(TmpPos + 1, theText, Symbol)

        If TmpPos > 0 Then
            Count = Count + 1
            GoTo Recheck
        End If

        countTextLinesS = Count + 1
    End Function

    Friend Function SwapChars(ByVal theStr As String, ByRef Char1 As Integer, ByRef Char2 As Integer) As String
        Dim i As Integer
        Dim myArray(3) As String

        ' Char1 and Char2 are ByRef, so after this swap the caller's variables are in ascending
        ' order.
        If Char2 < Char1 Then
            i = Char1
            Char1 = Char2
            Char2 = i
        End If

        If Char1 < Char2 Then
            myArray(1) = Mid2(theStr, 1, Char1 - 1)
            myArray(2) = Mid2(theStr, Char1 + 1, Char2 - 1)
            myArray(3) = Mid2(theStr, Char2 + 1, Len(theStr))
            Dim FirstChar As String
            Dim SecondChar As String
            FirstChar = Mid(theStr, Char1, 1)
            SecondChar = Mid(theStr, Char2, 1)
            ' For example, "abcde" with 1 and 4 gives "dbcae". Equal positions leave the string
            ' unchanged.
            SwapChars = myArray(1) + SecondChar + myArray(2) + FirstChar + myArray(3)
        Else
            SwapChars = theStr
        End If
    End Function

    Friend Function SwapRandomChars(ByVal theStr As String, ByRef NumSwaps As Short) As String
        Dim Char1 As Integer
        Dim Char2 As Integer
        Dim Count As Short

        For Count = 1 To NumSwaps
            ' MyZufall returns 1 to Len inclusive. An empty string yields 1 for both, and
            ' SwapChars then returns it unchanged.
            Char1 = CInt(MyZufall(1, Len(theStr)))
            Char2 = CInt(MyZufall(1, Len(theStr)))

            theStr = SwapChars(theStr, Char1, Char2)
        Next

        SwapRandomChars = theStr
    End Function

    'returns a random number between Min and Max
    Public Function MyZufall(ByRef Min, ByRef Max)
        ' Rnd lies in [0, 1), so Int keeps the result within Min..Max. With 1 and 5, Rnd 0.99
        ' gives Int(5.95) = 5.
        MyZufall = Int((Max - Min + 1) * Rnd() + Min)
    End Function
#End Region

    'Deletes a string in the Text
    'Start is the position where the search begins, MaxDelNum limits the deletions (-1 = no limit)

    Friend Function DelFromText(ByRef SrcText As String, ByRef DelText As String, Optional ByVal Start As Integer = 1, Optional ByVal MaxDelNum As Integer = -1) As String
        Dim srcPos As Integer
        Dim startPart As String, endPart As String, tmpText As String
        Dim DelNum As Integer

        DelNum = 0
        srcPos = Start
        tmpText = SrcText

ReCheck:
        ' After a deletion the search restarts at the same position, so text joined around a cut
        ' is checked again: deleting "ab" from "aabb" leaves "".
        srcPos = InStr(srcPos, tmpText, DelText)

        ' SrcText is ByRef and receives the same text as the return value on every exit.
        If srcPos = 0 Then SrcText = tmpText : DelFromText = tmpText : Exit Function

        ' MaxDelNum 0 deletes nothing, and any negative value deletes every match from Start on.
        If MaxDelNum >= 0 And DelNum = MaxDelNum Then
            SrcText = tmpText
            DelFromText = tmpText
            Exit Function
        Else
            DelNum = DelNum + 1
        End If

        startPart = Mid(tmpText, 1, srcPos - 1)
        endPart = Mid(tmpText, srcPos + Len(DelText))
        tmpText = startPart + endPart

        GoTo ReCheck
    End Function

    Friend Sub AddToText(ByRef SrcText As String, ByVal Position As Integer, ByVal NewText As String)
        Dim startpart As String, endPart As String

        ' Position 1 inserts at the front and Len + 1 appends, so "abef" at 3 with "cd" gives
        ' "abcdef".
        startpart = Mid(SrcText, 1, Position - 1)
        endPart = Mid(SrcText, Position)

        SrcText = startpart + NewText + endPart
    End Sub

End Module
