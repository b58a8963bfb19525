''' <summary>
''' Declares the LoginFailures class; this body adds no members of its own.
''' </summary>
Public Class LoginFailures

End Class
