Imports System.Runtime.InteropServices
''' <summary>
''' Holds a whole file as a byte buffer that can be loaded, appended to, edited in place and saved.
''' </summary>
Public Class clsFile

    Private aBytes() As Byte
    ''' <summary>
    ''' While True, the single slot in aBytes is only a placeholder left by Clear and holds no data.
    ''' </summary>
    Private Unloaded As Boolean = True 'is the file unloaded?
    Public Filename As String

    ReadOnly Property Length() As Integer
        Get
            Return If(Unloaded, 0, aBytes.Length) 'get length of file
        End Get
    End Property

    Sub New(ByVal aFilename As String) 'if we want to create then load
        Call Load(aFilename)
    End Sub

    Sub New() 'if we are creating an empty file

    End Sub

    Sub Load(ByVal aFilename As String, Optional ByVal doAdd As Boolean = False) 'load a file in
        Dim FNum As Integer, iLast As Integer, dBytes() As Byte
        ' There is nothing to append to, so an append on an empty buffer becomes a plain load.
        If Unloaded Then doAdd = False
        If Not doAdd Then Clear() 'if we aren't adding then clear out vars
        Filename = aFilename
        FNum = OpenFileForRead(Filename, False)
        If FNum = 0 Then MsgBox("File '" & Filename & "' could not be opened!", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Error") : Exit Sub
        If Not doAdd Then 'we are loading a file, not adding
            ReDim aBytes(LOF(FNum) - 1) : Unloaded = False
            FileGet(FNum, aBytes)
        Else 'if we are adding to a file then this is done here
            iLast = UBound(aBytes) 'get position of last slot
            ReDim dBytes(LOF(FNum) - 1) 'get the file into a temp array
            ' New size is old length plus file length. With 10 bytes held (UBound 9) and a 5-byte
            ' file, the array grows to index 14 and the file lands at 10 to 14.
            ReDim Preserve aBytes(iLast + LOF(FNum))
            FileGet(FNum, dBytes)
            Array.Copy(dBytes, 0, aBytes, iLast + 1, dBytes.Length) 'add to the end of the array
        End If
        FileClose(FNum)
    End Sub

    Sub Save(Optional ByVal aFilename As String = "", Optional ByVal StartOffset As Integer = 0, Optional ByVal aLength As Integer = -1)
        Dim FNum As Integer, tPos As Integer, tName As String
        If aFilename <> "" Then Filename = aFilename 'if this is specified then add it in
        If Filename = "" Then MsgBox("You need to specify a Filename!", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "File Error") : Exit Sub 'no filename
        ' Defaults to everything from StartOffset to the end, e.g. 100 bytes from offset 20 saves
        ' 80.
        If aLength = -1 Then aLength = Length - StartOffset 'if we haven't specified the max length then save all that we can.
        If FileIsPresent(Filename) Then 'if the filename is present, then rename it - prevents unintentional destruction of files!
            tPos = GetLast(Filename, ".") : tPos = Len(Filename) - tPos
            tName = MidLeft(Filename, -tPos) & "old"
            ' Any older backup is removed first because Rename fails when the target already
            ' exists.
            If FileIsPresent(tName) Then Kill(tName)
            Rename(Filename, tName) 'save as old file
        End If
        FNum = OpenFileForWrite(Filename)
        If StartOffset = 0 And aLength = UBound(aBytes) + 1 Then 'if we want to save everything then do it fast
            FilePut(FNum, aBytes)
        Else 'else save only some bytes...
            Dim dBytes() As Byte
            ReDim dBytes(aLength - 1)
            Array.Copy(aBytes, StartOffset, dBytes, 0, aLength)
            FilePut(FNum, dBytes)
        End If
        FileClose(FNum)
    End Sub

    Function AddByte(ByVal Value As Byte, Optional ByVal Position As Integer = -1) As Integer
        Dim iLast As Integer
        ' Position is ignored on an empty buffer, since the placeholder slot is reused as the
        ' first byte.
        If Unloaded Then Position = -1
        If Position > -1 Then
            InsertByte(Position, Value)
        Else
            If Unloaded Then
                Unloaded = False
                iLast = 0 : ReDim aBytes(iLast)
            Else
                iLast = aBytes.Length : ReDim Preserve aBytes(iLast)
            End If
            aBytes(iLast) = Value
            Position = iLast
        End If
        ' Returns the index the byte was written to.
        Return Position
    End Function

    Sub InsertByte(ByVal Position As Integer, Optional ByVal Value As Byte = 0, Optional ByVal Amount As Integer = 1)
        If Unloaded Then Position = 0
        Dim i As Integer, dBytes() As Byte, wasUnloaded As Boolean
        If Position = 0 Then
            wasUnloaded = Unloaded
            If Unloaded Then 'if the array has not been loaded then just add at the start position
                Unloaded = False : ReDim dBytes(Amount - 1)
            Else
                ' dBytes starts as Nothing, so this only allocates length plus Amount slots.
                ReDim Preserve dBytes(UBound(aBytes) + Amount) 'else if the array array then amend the array and add in at the start
            End If
            For i = 0 To Amount - 1 : dBytes(Position + i) = Value : Next
            If Not wasUnloaded Then Array.Copy(aBytes, 0, dBytes, Amount, aBytes.Length) 'unchanged array, unmoved
            aBytes = dBytes
        ElseIf Position <= UBound(aBytes) Then 'at or below top of array
            ReDim dBytes(UBound(aBytes) + Amount)
            Array.Copy(aBytes, 0, dBytes, 0, Position) 'uncahnged array, unmoved
            For i = 0 To Amount - 1 : dBytes(Position + i) = Value : Next
            ' Copies Length - Position bytes. With 10 bytes, Position 4 and Amount 2, old bytes 4
            ' to 9 move to 6 to 11.
            Array.Copy(aBytes, Position, dBytes, Position + Amount, UBound(aBytes) - (Position - 1)) ' from current position to end, added Amount
            aBytes = dBytes
        Else 'else we are adding to the end so create a loop...
            ' A Position past the end leaves no gap; the bytes are appended.
            For i = 1 To Amount : AddByte(Value) : Next
        End If
    End Sub

    Sub DelByte(ByVal Position As Integer, Optional ByVal Amount As Integer = 1)
        Dim dBytes() As Byte
        ReDim dBytes(UBound(aBytes) - Amount)
        Array.Copy(aBytes, 0, dBytes, 0, Position)
        ' Position + Amount must not exceed the length. Deleting 3 at 2 from 10 bytes moves 5 to 9
        ' down to 2 to 6.
        Array.Copy(aBytes, Position + Amount, dBytes, Position, UBound(aBytes) - (Position - 1) - Amount)
        aBytes = dBytes
    End Sub

    Default Public Property Bytes(ByVal Position As Integer) As Byte
        Get
            Return aBytes(Position)
        End Get
        Set(ByVal Value As Byte)
            aBytes(Position) = Value
        End Set
    End Property

    Sub Clear()
        ' One slot is kept rather than Nothing so UBound still works on an empty buffer.
        Unloaded = True : ReDim aBytes(0)
    End Sub

    Function getBytes() As Byte()
        ' This is the live buffer, not a copy, and insert or delete replace it, so a held
        ' reference goes stale.
        Return aBytes
    End Function

End Class
