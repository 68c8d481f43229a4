''' <summary>
''' Pairs a notice text with an optional point; Location may be Nothing.
''' </summary>
Public Class InspectionNotice
    Public Text As String
    Public Location As Point?
End Class
