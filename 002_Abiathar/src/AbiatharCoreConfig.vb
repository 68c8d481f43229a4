' Holds the editor's persisted settings as public fields with default values, grouped into nested
' classes that also inherit BriberiaConfig. Each group is created inline as a field of the outer
' class, so a newly constructed config already has every group and every default in place.
' LastSavedVersion stores a version name alongside the settings.
Imports Abiathar.Interop

Public Class AbiatharCoreConfig
    Inherits BriberiaConfig

    Public Sub AdaptVersion()
        'modify this code accordingly when the save format changes.

    End Sub

    ''' <summary>
    ''' Initialized from Versioning.CurrentVersionName, so a new config starts out stamped with the
    ''' running version rather than an empty string.
    ''' </summary>
    Public LastSavedVersion As String = Versioning.CurrentVersionName

    ''' <summary>
    ''' Colour values are stored as plain Integers; an eight-digit hex literal whose first digit is
    ''' 8 or above has its high bit set, so VB reads it as a negative Integer, e.g. &amp;HFF800080
    ''' is -8388480.
    ''' </summary>
    Public Class ColorConfig
        Inherits BriberiaConfig
        Public Grid As Integer = &HFF800080
        Public Links As Integer = &HFFFFA500
        Public TileCrosshair As Integer = &H8000FF00
        ''' <summary>
        ''' The sum is evaluated as Integer: &amp;H800000FF (-2147483393) plus &amp;H800000
        ''' (8388608) gives -2139094785, which is &amp;H808000FF, so it stays within range.
        ''' </summary>
        Public TileCrosshair2 As Integer = &H800000FF + &H800000
        Public PropsSide As Integer = &HC8AB0023
        Public PropsTop As Integer = &HC9991234
        Public PropsBottom As Integer = &HC8AB1234
        Public PropsExtra As Integer = &HC9991777
        Public Selection As Integer = &HAA880088
        Public PropsForeground As Integer = &HC8FF00FF
        Public Find As Integer = &H80FFFF00
        Public MouseoverTileHighlight As Integer = &H60FFFFFF
        Public ActiveBackground As Integer = &HFF00C000
        Public ActiveForeground As Integer = &HFF0080FF
        Public ActiveInfoplane As Integer = &HFFFF8000
        Public ActiveStatus As Integer = &HFF000000
        Public Background As Integer = &HFF808080
    End Class
    ''' <summary>
    ''' Created here so Colors is never Nothing on a new config; each group field below follows the
    ''' same pattern.
    ''' </summary>
    Public Colors As New ColorConfig

    Public Class AdvSettingConfig
        Inherits BriberiaConfig
        Public HighlightCurrentTile As Boolean = False
        Public DowngradeLocked As Boolean = False
        Public CacheAll As Boolean = False
        Public BetaTester As Boolean = False
        Public DebugCrash As Boolean = False
    End Class

    ''' <summary>
    ''' All five flags in this group default to False.
    ''' </summary>
    Public ShowAdvancedMenuOptions As New AdvSettingConfig

    Public Class HexDispConfig
        Inherits BriberiaConfig
        Public SelectedTile As Boolean = True
        Public MouseOverCoordinate As Boolean = False
        Public MouseOverTile As Boolean = True
    End Class

    ''' <summary>
    ''' Only MouseOverCoordinate starts False in this group; the other two flags start True.
    ''' </summary>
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
        Public ContextualHelp As Boolean = True
    End Class

    Public DefaultView As New DefaultViewConfig

    Public DisplayBriberiaLogo As Boolean = True
    Public ExtendedTileinfo As Boolean = False
    Public ChangePaneFocusOnMouseover As Boolean = True
    Public FreeScroll As Boolean = True
    Public DefaultLevelToolID As Integer = 0
    Public DefaultTilesetToolID As Integer = 0

    ''' <summary>
    ''' Drags become clicks as each tool asks
    ''' </summary>
    Public UseDrag As Boolean = True
    ''' <summary>
    ''' Plane keys work as in TED5
    ''' </summary>
    Public NostalgicPlaneControl As Boolean = False
    Public ShowDidYouKnow As Boolean = True
    Public ShowPlaneNameLabels As Boolean = True
    Public SnapToSelTiles As Boolean = True
    ''' <summary>
    ''' Declared as Byte, so these two settings can only hold 0 through 255.
    ''' </summary>
    Public ArrowScrollMul As Byte = 1
    Public MouseScrollDetScale As Byte = 1
    Public FindHighlightTranslucent As Boolean = True
    Public CheckNonzeroAnimOffset As Boolean = True
    Public AdvancedSideTileinfo As Boolean = False
    Public SimpleFloodFill As Boolean = False
    Public PathPlotterPreview As Boolean = True
    Public CountItemInstancesByType As Boolean = False
    Public AlwaysShowTlsCrosshairs As Boolean = False
    Public QueryImfType As Boolean = False
    Public VeriMapsCertPath As String = ""

    Public Class BitmapExportConfig
        Inherits BriberiaConfig
        Public ClipLevelBorders As Boolean = False
        Public PreserveZoomLevel As Boolean = False
        Public SuppressConfirm As Boolean = False
        ''' <summary>
        ''' The file name to export to without asking (%l level name, %n level number, %p editor folder, %d project folder, %f project file name); empty to ask
        ''' </summary>
        Public AutoFilename As String = ""
    End Class

    ''' <summary>
    ''' Created inline like the other groups, so its four settings can be read as
    ''' BitmapExporter.ClipLevelBorders and so on without a Nothing check.
    ''' </summary>
    Public BitmapExporter As New BitmapExportConfig

End Class
