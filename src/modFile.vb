' Provides the program's low-level binary I/O. It reads and writes single bytes, multi-byte
' unsigned integers and zero-terminated ANSI strings at 0-based offsets, either in a file opened
' by number or in a Byte array. It also searches arrays for strings, looks up INI values, splits
' paths and moves, copies or deletes files. The file and array overloads mirror each other:
' GetBytes and SetBytes treat the byte at StartOffset as most significant, and the 2-suffixed
' wrappers turn a start and length into that offset pair, swapping it when Flipped for
' little-endian fields. File numbers come from OpenFileForRead or OpenFileForWrite, and the caller
' must release them with CloseOpenFile. Several routines swallow errors and return a default,
' while the move, copy and delete helpers report failures in message boxes.
Imports VB = Microsoft.VisualBasic
Module modFile
    ' basic file functions
    ' Last Change: 21.08.2005

    ' Get file's lenght
    Friend Function GetLOF(ByRef Path As String) As Integer
        ' Any failure to open or size the file leaves the result at 0, so 0 means either an empty
        ' file or one that could not be read.
        On Error GoTo errHandler
        Dim tFile As Short
        tFile = FreeFile()
        FileOpen(tFile, Path, OpenMode.Binary, OpenAccess.Read)
        GetLOF = LOF(tFile)
        FileClose(tFile)
        Exit Function
errHandler:
        Exit Function
    End Function

#Region "Get... (file)"
    ' Get functions for files

    Friend Function GetByte(ByRef FileNum As Integer, ByRef Offset As Integer) As Byte
        On Error GoTo errHandler
        ' Offset is 0-based while VB file positions start at 1, hence the +1; on error the result
        ' stays 0.
        FileGet(FileNum, GetByte, Offset + 1)
        Exit Function
errHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' Combines the bytes from StartOffset to EndOffset into an unsigned number in which the byte
    ''' at EndOffset weighs 1 and each step toward StartOffset multiplies the weight by 256, so
    ''' StartOffset holds the most significant byte whichever order the offsets are given in.
    ''' </summary>
    Friend Function GetBytes(ByRef FileNum As Integer, ByRef StartOffset As Integer, ByRef EndOffset As Integer) As Long
        On Error GoTo errHandler
        Dim aBAPointer As Integer
        Dim aDesignator As Byte
        Dim aLastValue As Long
        Dim aCounterValue As Short
        If StartOffset < EndOffset Then aCounterValue = -1 Else aCounterValue = 1
        ' Walking from EndOffset back to StartOffset lets aDesignator count the exponent up from
        ' 0; e.g. bytes 12h,34h at offsets 10 and 11 with Start 10, End 11 give 34h*1 + 12h*256 =
        ' 1234h, and equal offsets read a single byte.
        For aBAPointer = EndOffset To StartOffset Step aCounterValue
            aLastValue = GetByte(FileNum, aBAPointer)
            aLastValue = aLastValue * 256 ^ aDesignator
            GetBytes = GetBytes + aLastValue
            aDesignator += 1
        Next aBAPointer
        Exit Function
errHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' Not flipped, the field is big-endian (first byte most significant); Flipped swaps start and
    ''' end so the first byte is least significant, e.g. bytes 34h,12h read with Flipped give 1234h.
    ''' </summary>
    Friend Function GetBytes2(ByRef FileNum As Integer, ByRef StartOffset As Integer, ByRef Length As Integer, Optional ByVal Flipped As Boolean = False) As Long
        If Flipped Then
            Return GetBytes(FileNum, StartOffset + Length - 1, StartOffset)
        Else
            Return GetBytes(FileNum, StartOffset, StartOffset + Length - 1)
        End If
    End Function

    ''' <summary>
    ''' Characters are single bytes converted with Chr; a positive Length caps the read and still
    ''' stops at an embedded zero, while Length 0 reads until a zero byte. If no character is read
    ''' the result stays Nothing.
    ''' </summary>
    Friend Function GetString(ByRef FileNum As Integer, ByVal Offset As Integer, Optional ByVal Length As Integer = 0) As String
        On Error GoTo errHandler
        Dim aPointer As Integer = 0
        Dim ChrValue As Byte
        If Length > 0 Then
            For aPointer = 0 To Length - 1
                ChrValue = GetByte(FileNum, Offset + aPointer)
                If ChrValue = 0 Then Exit For
                GetString = GetString & VB.Chr(ChrValue)
            Next aPointer
        Else
            Do
                ChrValue = GetByte(FileNum, Offset + aPointer)
                ' The terminating zero is not added to the string.
                If ChrValue > 0 Then GetString = GetString & VB.Chr(ChrValue)
                aPointer += 1
            Loop Until ChrValue = 0
        End If
' Normal completion also falls through this label and returns the collected text.
errHandler:
        Exit Function
    End Function
#End Region

#Region "Set... (file)"
    ' Set byte in file
    Friend Sub SetByte(ByRef FileNum As Integer, ByRef Offset As Integer, ByRef aWert As Byte)
        ' The +1 converts the 0-based offset to VB's 1-based file position.
        FilePut(FileNum, aWert, Offset + 1)
    End Sub

    ' Write bytes into file
    Friend Sub SetBytes(ByRef FileNum As Integer, ByRef StartOffset As Integer, ByRef EndOffset As Integer, ByRef aWert As Integer)
        ' A failing write is skipped and the remaining bytes are still attempted.
        On Error Resume Next
        Dim aBAPointer, aValue As Integer
        Dim aDesignator As Byte
        Dim aLastValue, aCounterValue As Short
        ' aDesignator starts as the field width minus one, the exponent of the most significant
        ' byte, which is written at StartOffset.
        If StartOffset < EndOffset Then
            aCounterValue = 1
            aDesignator = EndOffset - StartOffset
        Else
            aCounterValue = -1
            aDesignator = StartOffset - EndOffset
        End If
        ' A value that does not fit the field (at least 256 to the power of its width) is
        ' saturated to bytes of 255 instead of being truncated.
        If aWert < 256 ^ (aDesignator + 1) Then
            aValue = aWert
            For aBAPointer = StartOffset To EndOffset Step aCounterValue
                aLastValue = 0
                If aDesignator > 0 Then
                    ' Each byte's value is found by repeatedly subtracting 256^aDesignator; e.g.
                    ' 4660 in two bytes gives 18 (12h) with remainder 52 (34h) left for the last
                    ' byte.
                    Do Until aValue < 256 ^ aDesignator
                        aLastValue += 1
                        aValue -= 256 ^ aDesignator
                    Loop
                Else
                    ' At the last byte the exponent is 0, so the remainder is written as it is.
                    aLastValue = aValue
                End If
                SetByte(FileNum, aBAPointer, aLastValue)
                If aDesignator > 0 Then aDesignator -= 1
            Next aBAPointer
        Else
            For aBAPointer = StartOffset To EndOffset Step aCounterValue
                SetByte(FileNum, aBAPointer, 255)
            Next aBAPointer
        End If
    End Sub

    ''' <summary>
    ''' Uses the same layout as GetBytes2, big-endian by default and little-endian when Flipped, so
    ''' a value written and read back with the same flag and length round-trips.
    ''' </summary>
    Friend Sub SetBytes2(ByRef FileNum As Integer, ByRef StartOffset As Integer, ByRef Length As Integer, ByRef aWert As Integer, Optional ByVal Flipped As Boolean = False)
        If Flipped Then
            SetBytes(FileNum, StartOffset + Length - 1, StartOffset, aWert)
        Else
            SetBytes(FileNum, StartOffset, StartOffset + Length - 1, aWert)
        End If
    End Sub

    ' Write String into file
    Friend Sub SetString(ByRef FileNum As Integer, ByRef Offset As Integer, ByRef aWert As String, ByRef aNULL As Boolean)
        Const Write0 As Boolean = True
        FilePut(FileNum, aWert, Offset + 1, False)
        ' When aNULL is True a zero byte is placed Len(aWert) positions after the text's start, so
        ' GetString with Length 0 stops there.
        If aNULL = Write0 Then FilePut(FileNum, CByte(0), Offset + 1 + VB.Len(aWert))
    End Sub
#End Region

#Region "Get... (Byte array)"
    ' Read functions for Byte arrays
    Friend Function GetByte(ByRef ByteArray() As Byte, ByRef Offset As Integer) As Byte
        ' Array indexes are already 0-based, so there is no +1; an offset outside the array raises
        ' an exception because the array overloads have no error handler.
        Return ByteArray(Offset)
    End Function

    ''' <summary>
    ''' Same byte order as the file overload: the byte at StartOffset is most significant, the byte
    ''' at EndOffset least.
    ''' </summary>
    Friend Function GetBytes(ByRef ByteArray() As Byte, ByRef StartOffset As Integer, ByRef EndOffset As Integer) As Long
        Dim aBAPointer As Integer
        Dim aDesignator As Byte
        Dim aLastValue As Long
        Dim aCounterValue As Short
        If StartOffset < EndOffset Then aCounterValue = -1 Else aCounterValue = 1
        For aBAPointer = EndOffset To StartOffset Step aCounterValue
            aLastValue = GetByte(ByteArray, aBAPointer)
            aLastValue = aLastValue * 256 ^ aDesignator
            GetBytes = GetBytes + aLastValue
            aDesignator += 1
        Next aBAPointer
    End Function

    Friend Function GetBytes2(ByRef ByteArray() As Byte, ByRef StartOffset As Integer, ByRef Length As Integer, Optional ByVal Flipped As Boolean = False) As Long
        If Flipped Then
            Return GetBytes(ByteArray, StartOffset + Length - 1, StartOffset)
        Else
            Return GetBytes(ByteArray, StartOffset, StartOffset + Length - 1)
        End If
    End Function

    ''' <summary>
    ''' Unlike the file overload, the fixed-length form stops at the array end, while the
    ''' zero-terminated form (Length 0) needs a zero byte at or after Offset inside the array.
    ''' </summary>
    Friend Function GetString(ByRef ByteArray() As Byte, ByVal Offset As Integer, Optional ByVal Length As Integer = 0) As String
        Dim aPointer As Integer = 0
        Dim ChrValue As Byte
        If Length > 0 Then
            For aPointer = 0 To Length - 1
                If Offset + aPointer > UBound(ByteArray) Then Exit For
                ChrValue = GetByte(ByteArray, Offset + aPointer)
                If ChrValue = 0 Then Exit For
                GetString = GetString & VB.Chr(ChrValue)
            Next aPointer
        Else
            Do
                ChrValue = GetByte(ByteArray, Offset + aPointer)
                If ChrValue > 0 Then GetString = GetString & VB.Chr(ChrValue)
                aPointer += 1
            Loop Until ChrValue = 0
        End If
    End Function
#End Region

#Region "Set... (Byte array)"
    ' Set functions for Byte array
    Friend Sub SetByte(ByRef ByteArray() As Byte, ByRef Offset As Integer, ByRef aWert As Byte)
        ByteArray(Offset) = aWert
    End Sub

    ' Write Integer into Byte array
    Friend Sub SetBytes(ByRef ByteArray() As Byte, ByRef StartOffset As Integer, ByRef EndOffset As Integer, ByRef aWert As Integer)
        Dim aBAPointer, aValue As Integer
        Dim aDesignator As Byte
        Dim aLastValue As Byte, aCounterValue As Short
        ' Same encoding as the file SetBytes: most significant byte at StartOffset, and bytes of
        ' 255 when the value does not fit.
        If StartOffset < EndOffset Then
            aCounterValue = 1
            aDesignator = EndOffset - StartOffset
        Else
            aCounterValue = -1
            aDesignator = StartOffset - EndOffset
        End If
        If aWert < 256 ^ (aDesignator + 1) Then
            aValue = aWert
            For aBAPointer = StartOffset To EndOffset Step aCounterValue
                aLastValue = 0
                If aDesignator > 0 Then
                    Do Until aValue < 256 ^ aDesignator
                        aLastValue += 1
                        aValue -= 256 ^ aDesignator
                    Loop
                Else
                    aLastValue = aValue
                End If
                SetByte(ByteArray, aBAPointer, aLastValue)
                If aDesignator > 0 Then aDesignator -= 1
            Next aBAPointer
        Else
            For aBAPointer = StartOffset To EndOffset Step aCounterValue
                SetByte(ByteArray, aBAPointer, 255)
            Next aBAPointer
        End If
    End Sub

    Friend Sub SetBytes2(ByRef ByteArray() As Byte, ByRef StartOffset As Integer, ByRef Length As Integer, ByRef aWert As Integer, Optional ByVal Flipped As Boolean = False)
        If Flipped Then
            SetBytes(ByteArray, StartOffset + Length - 1, StartOffset, aWert)
        Else
            SetBytes(ByteArray, StartOffset, StartOffset + Length - 1, aWert)
        End If
    End Sub

    ' Write String into Byte array
    Friend Sub SetString(ByRef ByteArray() As Byte, ByRef Offset As Integer, ByRef aWert As String, ByRef aNULL As Boolean)
        Const Write0 As Boolean = True
        Dim aPointer As Integer
        ' Each character is stored as its Asc code, one byte per character; the array needs room
        ' for Len(aWert) bytes, plus one when aNULL is True.
        For aPointer = 0 To Len(aWert) - 1
            ByteArray(Offset + aPointer) = Asc(Mid$(aWert, aPointer + 1, 1))
        Next aPointer
        If aNULL = Write0 Then ByteArray(Offset + Len(aWert)) = 0
    End Sub
#End Region

    ''' <summary>
    ''' Scans forward one byte at a time, and only where the first character matches does it read
    ''' Len(FindValue) bytes with GetString; because that read stops at a zero byte or the array
    ''' end, a match cut short by either is rejected.
    ''' </summary>
    Friend Function FindString(ByRef ByteArray() As Byte, ByRef StartOffset As Integer, ByVal FindValue As String) As Integer
        ' find given string in given Byte array (returns 0-based offset, or -1 if not found)
        Dim aSuccess As Boolean = False
        Dim anOff As Integer
        For anOff = StartOffset To UBound(ByteArray)
            If ByteArray(anOff) = Asc(Mid(FindValue, 1, 1)) Then
                If GetString(ByteArray, anOff, Len(FindValue)) = FindValue Then
                    aSuccess = True
                    Exit For
                End If
            End If
        Next anOff
        If aSuccess Then
            ' anOff keeps its value on Exit For, so it is the match position.
            Return anOff
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Gives the same result as FindString, but Array.IndexOf jumps straight to the next occurrence
    ''' of the first character instead of testing every byte.
    ''' </summary>
    Friend Function FindString2(ByRef ByteArray() As Byte, ByRef StartOffset As Integer, ByVal FindValue As String) As Integer
        ' find given string in given Byte array (returns 0-based offset, or -1 if not found)
        Dim anOff As Integer = StartOffset
        Dim retVal As Integer = -1
        Do
            ' find 1st letter of string
            anOff = Array.IndexOf(ByteArray, CByte(Asc(VB.Mid(FindValue, 1, 1))), anOff)
            If anOff >= 0 Then
                ' 1st letter found, compare whole string
                If GetString(ByteArray, anOff, VB.Len(FindValue)) = FindValue Then
                    retVal = anOff
                Else
                    ' keep looking
                    anOff += 1
                End If
            Else
                retVal = -1
                Exit Do
            End If
        Loop Until retVal >= 0
        Return retVal
    End Function

    ' file (io) functions
    Friend Function FileIsPresent(ByVal FilePath As String) As Boolean
        ' Uses the late-bound Scripting.FileSystemObject COM object, created anew on each call.
        Return CreateObject("Scripting.FilesystemObject").FileExists(FilePath)
    End Function

    Friend Function DirIsPresent(ByVal DirPath As String) As Boolean
        Return CreateObject("Scripting.FilesystemObject").FolderExists(DirPath)
    End Function

    ''' <summary>
    ''' Returns a file number opened for shared binary reading, or 0 when the file does not exist,
    ''' so callers must check for 0 before using it; ErrMsg adds a message box in that case.
    ''' </summary>
    Friend Function OpenFileForRead(ByRef Path As String, Optional ByRef ErrMsg As Boolean = False) As Integer
        Dim tFile As Integer
        If FileIsPresent(Path) Then
            tFile = FreeFile()
            FileOpen(tFile, Path, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Return tFile
        Else
            If ErrMsg Then MsgBox("File not found: '" & Path & "'", MsgBoxStyle.Critical, "File not found")
        End If
    End Function

    Friend Function OpenFileForWrite(ByRef Path As String) As Integer
        Dim tFile As Integer = FreeFile()
        ' Binary write mode creates a missing file but does not shorten an existing one, so old
        ' bytes past the last write remain.
        FileOpen(tFile, Path, OpenMode.Binary, OpenAccess.Write)
        Return tFile
    End Function

    Friend Sub CloseOpenFile(ByRef FileNum As Integer)
        FileClose(FileNum)
    End Sub

    Friend Function getLine(ByRef FileNum As Integer) As String
        ' A failed read, such as one past the end of the file, is ignored and leaves the result
        ' Nothing.
        On Error Resume Next
        getLine = LineInput(FileNum)
    End Function

    Friend Function File2Text(ByRef Path As String) As String
        On Error GoTo errHandler

        Dim tFile As Object
        ' Mode 1 is the FileSystemObject ForReading mode, and ReadAll returns the whole content as
        ' one string.
        tFile = CreateObject("Scripting.FilesystemObject").OpenTextFile(Path, 1)
        File2Text = tFile.ReadAll
        tFile.Close()
        Exit Function
errHandler:
        ' On failure the result stays Nothing after the message box.
        If tFile IsNot Nothing Then tFile.Close()
        MsgBox("Error opening '" & Path & "' for read.", MsgBoxStyle.Critical, "Error")
    End Function

    Friend Function Text2File(ByRef theText As String, ByRef Path As String)
        ' overwrite file with (string) parameter text
        If Dir(Path) <> "" Then Kill(Path)
        ' The existing file is deleted first because the binary write mode would otherwise leave
        ' its old tail bytes after the new text.
        Dim tFile As Short = OpenFileForWrite(Path)
        FilePut(tFile, theText)
        FileClose(tFile)
    End Function

    ' file&string manipulation functions
    Friend Function GetINIVar(ByRef INIPath As String, ByRef Block As String, ByRef Attrib As String) As String
        ' find attribute value in given INI file
        If Not FileIsPresent(INIPath) Then Exit Function
        ' Reads line by line, tracking the current section; only lines in the requested section
        ' that do not start with // are examined, and the first matching Attrib wins. Without a
        ' match, or without the file, the result is Nothing.
        Dim aFile, Key As Short
        Dim aLine, aName, aBlock As String
        aFile = OpenFileForRead(INIPath)
        ' Until the first header aBlock is Nothing, which VB compares equal to an empty string, so
        ' keys above any header belong to an empty Block name.
        Do While Not EOF(aFile)
            aLine = getLine(aFile)
            ' A line counts as a section header when GetContent finds non-empty text between [ and
            ' ].
            If GetContent(aLine, "[", "]", 1, 1) <> "" Then
                ' block
                aBlock = GetContent(aLine, "[", "]", 1, 1)
            ElseIf aBlock = Block And Mid(aLine, 1, 2) <> "//" Then
                ' value
                Key = InStr(1, aLine, "=")
                ' Requires an = that is not the last character; e.g. Width=640 gives Key 6, name
                ' Width and value 640. Names and values are not trimmed, so spaces around = become
                ' part of them.
                If Key > 0 And Key < Len(aLine) Then
                    aName = Mid(aLine, 1, Key - 1)
                    If aName = Attrib Then
                        GetINIVar = Mid(aLine, Key + 1)
                        Exit Do
                    End If
                End If
            End If
        Loop
        CloseOpenFile(aFile)
    End Function

    ' Returns path of executable file of application (no file or trailing "\")
    Friend Function AppPath() As String
        Return System.Windows.Forms.Application.StartupPath
    End Function

    Friend Function getFilename(ByVal Filepath As String, Optional ByVal includeExtension As Boolean = True) As String
        ' Returns filename from given path string (no trailing "\")
        Dim Laenge As Integer
        ' GetLast's result serves as the position of the last backslash, 0 when there is none, so
        ' Mid from the next character yields the bare name.
        Dim lastSeperator As Integer = GetLast(Filepath, "\")
        If includeExtension Then
            Return Mid(Filepath, lastSeperator + 1)
        Else
            Laenge = GetLast(Filepath, ".")
            Return Mid2(Filepath, lastSeperator + 1, Laenge - 1)
        End If
    End Function

    Friend Function getFileExtension(ByVal Filepath As String, Optional ByVal includeDot As Boolean = False) As String
        ' gets file extension from given path string
        Dim aPos As Integer = GetLast(Filepath, ".")
        ' Stepping back one position keeps the dot, e.g. a.txt gives txt, or .txt with includeDot.
        If includeDot Then aPos -= 1
        Return Mid(Filepath, aPos + 1)
    End Function

    Friend Function getPathname(ByVal Filepath As String, Optional ByVal includeLastSeperator As Boolean = False) As String
        ' Returns path from given path of file/value (no trailing "\" by default)
        Dim aPos As Integer = GetLast(Filepath, "\")
        ' No backslash means there is no directory part.
        If aPos = 0 Then Return ""
        If Not includeLastSeperator Then aPos -= 1
        ' E.g. C:\dir\f.txt, with its last backslash at 7, gives C:\dir, or C:\dir\ with
        ' includeLastSeperator.
        Return Mid(Filepath, 1, aPos)
    End Function

    ' file (io) functions
    Friend Sub myMove(ByRef srcPath As String, ByRef trgPath As String)
        ' Move file
        On Error GoTo errHandler
        ' A missing source is silently ignored; an existing target is first renamed to .old by
        ' makeOld, so Rename does not fail on it and the previous version is kept.
        If FileIsPresent(srcPath) Then
            makeOld(trgPath)
            Rename(srcPath, trgPath)
        End If
        Exit Sub
errHandler:
        MsgBox("Error moving '" & srcPath & "' to '" & trgPath & "'!", MsgBoxStyle.Critical, "Move Error")
    End Sub

    Friend Sub myCopy(ByRef srcPath As String, ByRef trgPath As String)
        ' Copy file
        On Error GoTo errHandler
        If FileIsPresent(srcPath) Then
            makeOld(trgPath)
            ' FileCopy runs after makeOld has moved any existing target aside.
            FileCopy(srcPath, trgPath)
        End If
        Exit Sub
errHandler:
        MsgBox("Error copying '" & srcPath & "' to '" & trgPath & "'!", MsgBoxStyle.Critical, "Copy Error")
    End Sub

    Friend Sub myDelete(ByRef Path As String)
        ' Delete file
        On Error GoTo errHandler
        If FileIsPresent(Path) Then Kill(Path)
        Exit Sub
errHandler:
        MsgBox("Error deleting '" & Path & "'!", MsgBoxStyle.Critical, "Delete Error")
    End Sub

    ''' <summary>
    ''' Path and addParam are joined without a separator, so addParam must start with a space;
    ''' nothing runs if the file is missing.
    ''' </summary>
    Friend Sub myExec(ByRef Path As String, Optional ByRef addParam As String = "")
        ' executes .exe file from given path
        If FileIsPresent(Path) Then Shell(Path & addParam, AppWinStyle.NormalFocus)
    End Sub

    Friend Sub makeOld(ByRef Path As String)
        ' Appends suffix ".old" (killing on file of that name) on given file's name
        On Error GoTo errHandler
        If FileIsPresent(Path) Then
            Dim lastDot As Short
            Dim oName As String
            ' The extension is cut at the last dot unless that dot is the first character, e.g.
            ' C:\data\log.txt becomes C:\data\log.old, and an existing .old file is deleted first
            ' so Rename can succeed.
            lastDot = InStrRev(Path, ".")
            oName = Path
            If lastDot > 1 Then oName = Mid(oName, 1, lastDot - 1)
            oName &= ".old"
            myDelete(oName)
            Rename(Path, oName)
        End If
        Exit Sub
errHandler:
        MsgBox("Error oldening '" & Path & "'!", MsgBoxStyle.Critical, "Oldening Error")
    End Sub
End Module
