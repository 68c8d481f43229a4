''' <summary>
''' The flood filler's planes: which bound the fill and which are filled. Callers read the controls directly.
''' </summary>
Public Class FloodInfo

End Class
