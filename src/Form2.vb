''' <summary>
''' Declares a form class with no fields, methods or behaviour.
''' </summary>
Public Class Form2

End Class
