''' <summary>
''' Declares an empty Form1 class with no fields, methods, or behavior.
''' </summary>
Public Class Form1

End Class
