' Stand-in for the COM class VBScript.RegExp, which this system lacks: the members that the
' program calls, handed on to System.Text.RegularExpressions.
<System.Runtime.InteropServices.ProgId("VBScript.RegExp")>
Public Class RegExp

    Public Property Pattern As String = ""

    ''' <summary>Without Global only the first match is replaced.</summary>
    Public Property [Global] As Boolean

    Public Function Replace(ByVal sourceString As String, ByVal replaceString As String) As String
        Dim expression As New System.Text.RegularExpressions.Regex(Pattern)
        Return expression.Replace(sourceString, replaceString, If([Global], -1, 1))
    End Function

End Class
