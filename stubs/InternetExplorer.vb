' Stand-in for the COM class InternetExplorer.Application, which this system lacks: path, the
' member that the program calls, names the folder of the stand-in browser's iexplore.exe, which the
' build lays beside the program.
<System.Runtime.InteropServices.ProgId("InternetExplorer.Application")>
Public Class InternetExplorer

    Public ReadOnly Property Path As String
        Get
            Return System.IO.Path.GetDirectoryName(GetType(InternetExplorer).Assembly.Location) & System.IO.Path.DirectorySeparatorChar
        End Get
    End Property

End Class
