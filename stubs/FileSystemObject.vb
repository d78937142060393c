' Stand-in for the Scripting.FileSystemObject COM class, which this machine does not have. It holds
' only the members that modFile calls and does their work with System.IO; CreateObject reaches it
' through its ProgId.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function FileExists(ByVal FileSpec As String) As Boolean
        Return File.Exists(FileSpec)
    End Function

    Public Function FolderExists(ByVal FolderSpec As String) As Boolean
        Return Directory.Exists(FolderSpec)
    End Function

    ''' <summary>
    ''' Opens the file for reading (IOMode 1, the only mode the program asks for). The text is read
    ''' as Windows-1252, the single-byte encoding that FilePut writes strings in, so a file saved
    ''' by Text2File reads back unchanged.
    ''' </summary>
    Public Function OpenTextFile(ByVal FileName As String, ByVal IOMode As Integer) As TextStream
        Return New TextStream(New StreamReader(FileName, System.Text.Encoding.GetEncoding(1252), False))
    End Function

End Class

Public Class TextStream

    Private Reader As StreamReader

    Friend Sub New(ByVal aReader As StreamReader)
        Reader = aReader
    End Sub

    Public Function ReadAll() As String
        Return Reader.ReadToEnd()
    End Function

    Public Sub Close()
        Reader.Close()
    End Sub

End Class
