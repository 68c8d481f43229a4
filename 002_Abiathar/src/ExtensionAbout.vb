''' <summary>
''' Declares a class that defines no members or behavior of its own.
''' </summary>
Public Class ExtensionAbout
End Class
