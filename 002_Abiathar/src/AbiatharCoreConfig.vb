Imports Abiathar.Interop

Public Class AbiatharCoreConfig
    Inherits BriberiaConfig

    Public Sub AdaptVersion()
        'modify this code accordingly when the save format changes.

    End Sub

    ''' <summary>
    ''' A newly created config holds the running version's name until something assigns this
    ''' field.
    ''' </summary>
    Public LastSavedVersion As String = Versioning.CurrentVersionName

    Public Class ColorConfig
        Inherits BriberiaConfig
        ''' <summary>
        ''' Hex literals with the top bit set are negative Integer values in Visual Basic, so
        ''' these constants fit Integer without an overflow error.
        ''' </summary>
        Public Grid As Integer = &HFF800080
        Public Links As Integer = &HFFFFA500
        Public TileCrosshair As Integer = &H8000FF00
        ''' <summary>
        ''' The sum is &amp;H808000FF; adding the positive &amp;H800000 to this negative value
        ''' stays inside Integer range.
        ''' </summary>
        Public TileCrosshair2 As Integer = &H800000FF + &H800000
        Public PropsSide As Integer = &HC8AB0023
        Public PropsTop As Integer = &HC9991234
        Public PropsBottom As Integer = &HC8AB1234
        Public PropsExtra As Integer = &HC9991777
        Public Selection As Integer = &HAA880088
    End Class
    Public Colors As New ColorConfig

    Public Class AdvSettingConfig
        Inherits BriberiaConfig
        Public HighlightCurrentTile As Boolean = False
        Public DowngradeLocked As Boolean = False
        Public CacheAll As Boolean = False
        Public BetaTester As Boolean = False
    End Class

    Public ShowAdvancedMenuOptions As New AdvSettingConfig

    Public Class HexDispConfig
        Inherits BriberiaConfig
        Public SelectedTile As Boolean = True
        Public MouseOverCoordinate As Boolean = False
        Public MouseOverTile As Boolean = True
    End Class

    Public UseHexadecimalDisplay As New HexDispConfig

    Public OpaquePastePreview As Boolean = False

    Public Class PreviewConfig
        Inherits BriberiaConfig
        Public SingleTileBrush As Boolean = False
        Public CopyToolMousePosition As Boolean = False
    End Class

    Public KeenNextNostalgia As New PreviewConfig

    Public Class DefaultViewConfig
        Inherits BriberiaConfig
        Public AutoToolCancel As Boolean = False
        Public HighSpeedMode As Boolean = False
        Public Zoom As Integer = 32
        Public ShowGrid As Boolean = False
        Public ShowLinks As Boolean = False
        Public ShowTileProps As Boolean = False
        Public LoneEditing As Boolean = False
        Public AssimilateInfoplane As Boolean = False
        Public SimultaneousTileset As Boolean = False
    End Class

    Public DefaultView As New DefaultViewConfig

    Public DisplayBriberiaLogo As Boolean = True
    Public ExtendedTileinfo As Boolean = False
    Public ChangePaneFocusOnMouseover As Boolean = True
    Public FreeScroll As Boolean = True
    Public DefaultLevelToolID As Integer = 0
    Public DefaultTilesetToolID As Integer = 0

End Class
