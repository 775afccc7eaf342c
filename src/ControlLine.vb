''' <summary>
''' Declares the ControlLine class; its body here holds no members or logic.
''' </summary>
Public Class ControlLine

End Class
