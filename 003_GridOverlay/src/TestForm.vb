''' <summary>
''' Adds no members of its own; AppState holds one instance as TestFormInstance.
''' </summary>
Public Class TestForm

End Class
