''' <summary>
''' Declares the progress form class, adding no members of its own.
''' </summary>
Public Class frmProgress
End Class
