' Stand-in for the COM class Scripting.FileSystemObject, which this system lacks: OpenTextFile and
' the TextStream members that the program calls.
<System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function OpenTextFile(ByVal fileName As String, Optional ByVal iomode As Integer = 1) As TextStream
        Return New TextStream(fileName, iomode)
    End Function

End Class

Public Class TextStream

    Private ReadOnly stream As System.IO.FileStream

    ''' <summary>The line the stream stands on: 1 when opened for reading, and when opened for
    ''' appending (8) one more than the number of line ends in the file.</summary>
    Public ReadOnly Property Line As Integer = 1

    Public Sub New(ByVal fileName As String, ByVal iomode As Integer)
        If iomode = 8 Then
            Line += System.IO.File.ReadAllBytes(fileName).Count(Function(b) b = 10)
            stream = New System.IO.FileStream(fileName, System.IO.FileMode.Append, System.IO.FileAccess.Write)
        Else
            stream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        End If
    End Sub

    Public Sub Close()
        stream.Close()
    End Sub

End Class
