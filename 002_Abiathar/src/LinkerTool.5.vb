''' <summary>
''' Level tool registered as Linker under the K shortcut with its own icon. It overrides no
''' activation or click handling, so while active it behaves as StandardAbiatharLevelTool does with
''' the flags passed by the constructor.
''' </summary>
Public Class LinkerTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolLinker
        End Get
    End Property

    ''' <summary>
    ''' Returns False for every key.
    ''' </summary>
    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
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
End Class
