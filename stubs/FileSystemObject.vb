' Stand-in for the Windows scripting component "Scripting.FileSystemObject", which CreateObject
' finds by its ProgId. Only what the report calls: CreateTextFile and the text stream's
' WriteLine and Close, written through System.IO.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        ''' <summary>
        ''' Creates the file (or fails when it exists and overwrite is False, or when its folder
        ''' does not exist). Unicode writes UTF-16 with a byte order mark, otherwise UTF-8 without one.
        ''' </summary>
        Public Function CreateTextFile(FileName As String, Optional Overwrite As Boolean = True, Optional Unicode As Boolean = False) As TextStream
            Dim mode As FileMode = If(Overwrite, FileMode.Create, FileMode.CreateNew)
            Dim encoding As Encoding = If(Unicode, New UnicodeEncoding(False, True), New UTF8Encoding(False))
            Return New TextStream(New StreamWriter(New FileStream(FileName, mode, FileAccess.Write), encoding))
        End Function
    End Class

    Public Class TextStream
        Private ReadOnly mWriter As StreamWriter

        Friend Sub New(writer As StreamWriter)
            mWriter = writer
            mWriter.NewLine = vbCrLf
        End Sub

        Public Sub WriteLine(Optional Text As String = "")
            mWriter.WriteLine(Text)
        End Sub

        Public Sub Close()
            mWriter.Close()
        End Sub
    End Class

End Namespace
