''' <summary>
''' Declares an empty Splash class with no members of its own.
''' </summary>
Public Class Splash

End Class
