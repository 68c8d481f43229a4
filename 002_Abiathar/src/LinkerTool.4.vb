''' <summary>
''' Sets up the linker tool: on activation it runs only the base setup and shows help text. The text
''' says a click sets the link's source, where the infoplane changes, and a right-click copies the
''' infoplane value linking to that spot into the selected tile bay. The tool handles no keys and is
''' bound to K.
''' </summary>
Public Class LinkerTool : Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolLinker
        End Get
    End Property

    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        ' Returning False passes every key on to other handlers.
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Linker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.K, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "K"
        End Get
    End Property

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        Response.ViewState.SetContextHelpText("Click to set the link's source, which is where the infoplane will be modified." + vbNewLine + vbNewLine + _
                                              "Right-click to copy the infoplane value that will link to the spot to the selected tile bay.", False)
    End Sub
End Class
