''' <summary>
''' Declares an empty class named Form1 with no members in its body.
''' </summary>
Public Class Form1


End Class
