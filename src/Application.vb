''' <summary>
''' Adds no members of its own; the class body is empty.
''' </summary>
Public Class Application
End Class
